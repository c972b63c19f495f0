' Loads the antibiotic import settings from BaclinkConfig and its ImportFile into the form's check
' boxes, option buttons and text boxes, and writes them back when OK is clicked.
' AdjustAntibioticMethodsDisplay is the shared routine that works out, from the three method check
' boxes, which code boxes and frames are visible. Load calls it once at the end, and the check box
' and method-line handlers call it afterwards. FormInitialized stays False until Load finishes, so
' option handlers that change other options stay inactive while Load sets the starting values. OK
' also resizes ImportFileDrugs and decides whether the test-method field is displayed, based on
' how many methods are ticked.
Imports TorroTec
Namespace BacLink
Friend Class frmConfigAntibiotics
    Inherits TorroTec.FormTemplate
    Const MODULE_NAME$ = "frmConfigAntibiotics"
    Public FileFormatDisplay As String
    ''' <summary>
    ''' Guards the cascading option handlers, which act only after Load has reached its last step.
    ''' </summary>
    Private Property FormInitialized As Boolean = False
	Private Sub AdjustAntibioticMethodsDisplay()

		' Sums the CheckState values, so each box in the Checked state adds 1 (CheckState.Checked
		' is 1). For example, Disk and MIC ticked gives 2.
		Dim MethodsUsed As Integer

		'Require at least one antibiotic test

		MethodsUsed = 0

		MethodsUsed = MethodsUsed + _chkUsedMethod_0.CheckState
		' Each code box is shown only while its own method is ticked.
		_txtTestMethodCodes_0.Visible = _chkUsedMethod_0.CheckState = 1

		MethodsUsed = MethodsUsed + _chkUsedMethod_1.CheckState
		_txtTestMethodCodes_1.Visible = _chkUsedMethod_1.CheckState = 1

		MethodsUsed = MethodsUsed + _chkUsedMethod_2.CheckState
		_txtTestMethodCodes_2.Visible = _chkUsedMethod_2.CheckState = 1

		' The question of how many methods appear in one row is only asked when two or more
		' methods are ticked.
		fraMultipleTestMethods.Visible = MethodsUsed > 1

		' The code boxes are shown only for two or more methods combined with option _0, the
		' one-method-per-row caption. For example, two ticked methods with option _1 selected hide
		' them.
		If (MethodsUsed > 1 And _optMultipleMethodLine_0.Checked) Then
			fraTestMethodCodes.Visible = True
			lblTestCodesLabel.Visible = True
		Else
			fraTestMethodCodes.Visible = False
			lblTestCodesLabel.Visible = False
		End If

		' Both method-line options are re-enabled on every call, whatever the method count.
		_optMultipleMethodLine_0.Enabled = True
		_optMultipleMethodLine_1.Enabled = True

	End Sub
	Private Sub frmConfigAntibiotics_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '**************************************************************************************
		'frmAntibioticbConfig
		'
		'This form contains the dialog box that controls the argument by which baclink
		'determines how many different test methods are used within the file to be transformed.  The test
		'method in turn controls the manner in which baclink transforms guideline interpretation codes for
		'susceptibitlity, Intermediate and Resistant.
On Error GoTo frmConfigAntibiotics_Load_Error
'create a tool tip to hold examples for user
ToolTip1.SetToolTip(_optSingleRows_0, TorroTec_Resources.Resources.AllAntibioticsAreSavedInOneRow)
ToolTip1.SetToolTip(_optSingleRows_1, TorroTec_Resources.Resources.IsolatesRequireMoreThanOneRowOfData)

ToolTip1.SetToolTip(_optAntibioticSequence_0, TorroTec_Resources.Resources.Example & "   Pen Oxa Van")
ToolTip1.SetToolTip(_optAntibioticSequence_1, TorroTec_Resources.Resources.Example & "   Abx1 Abx2 Abx3")
ToolTip1.SetToolTip(_optMultipleMethodLine_0, TorroTec_Resources.Resources.Example & "   " & "Disk Disk Disk Disk")
ToolTip1.SetToolTip(_optMultipleMethodLine_1, TorroTec_Resources.Resources.Example & "   " & "Disk Disk Mic Mic")

' The method code and ignored-method text boxes come straight from BaclinkConfig, not from
' ImportFile.
With BaclinkConfig
_txtTestMethodCodes_0.Text = .DiskCodes
_txtTestMethodCodes_1.Text = .MicCodes
_txtTestMethodCodes_2.Text = .ETestCodes
IgnoredTestMethodsTextBox.Text = .IgnoredTestMethods
End With

With BaclinkConfig.ImportFile

lblFileFormat.Text = .FileFormat

'Set form values to default for configure import file parameters

If (.VariableSequence) Then
	_optAntibioticSequence_1.Checked = True
Else
	_optAntibioticSequence_0.Checked = True
End If

' A config with no MethodTested array is initialized, and entries 0 to 2 are set False, because
' the three check boxes below read exactly those indices.
If IsNothing(.MethodTested) Then
	.Initialize()
	.MethodTested(0) = CBool(False)
	.MethodTested(1) = CBool(False)
	.MethodTested(2) = CBool(False)
End If

If (.MethodTested(0)) Then
	_chkUsedMethod_0.CheckState = System.Windows.Forms.CheckState.Checked
Else
	_chkUsedMethod_0.CheckState = System.Windows.Forms.CheckState.Unchecked
End If

If (.MethodTested(1)) Then
	_chkUsedMethod_1.CheckState = System.Windows.Forms.CheckState.Checked
Else
	_chkUsedMethod_1.CheckState = System.Windows.Forms.CheckState.Unchecked
End If

If (.MethodTested(2)) Then
	_chkUsedMethod_2.CheckState = System.Windows.Forms.CheckState.Checked
Else
	_chkUsedMethod_2.CheckState = System.Windows.Forms.CheckState.Unchecked
End If

' True maps to option _1 (several methods in a fixed sequence), and False maps to option _0 (one
' method).
If (.MultipleMethodsPerLine) Then
	_optMultipleMethodLine_1.Checked = True
Else
	_optMultipleMethodLine_0.Checked = True
End If

LoadGuidelines(cmbGuidelines)

' Proprietary forces the Yes answer and disables both options, so the user cannot change it.
_optAntibioticResults_0.Checked = .HasAntibioticResults Or .Proprietary
_optAntibioticResults_1.Checked = Not .HasAntibioticResults And Not .Proprietary

_optAntibioticResults_0.Enabled = Not .Proprietary
_optAntibioticResults_1.Enabled = Not .Proprietary

' These lines run after the Checked assignments above, whose CheckedChanged handlers have already
' set the frames. Their result is what is kept: frame 1 is shown for results or Proprietary, and
' frames 2 and 3 only for results that are not Proprietary. For example, Proprietary without
' results shows frame 1 alone.
_fraFrame_1.Visible = .HasAntibioticResults Or .Proprietary
_fraFrame_2.Visible = .HasAntibioticResults
_fraFrame_3.Visible = .HasAntibioticResults

If .HasAntibioticResults Then
	_fraFrame_2.Visible = Not .Proprietary
	_fraFrame_3.Visible = Not .Proprietary
End If

_optSingleRows_0.Enabled = True
_optSingleRows_1.Enabled = True

' A stored False (0) selects the more-than-one-row option, and any other value selects one row.
If (.SingleRows) = 0 Then
	_optSingleRows_1.Checked = True
Else
	_optSingleRows_0.Checked = True
End If
End With

'Modify the accessibility of the test codes based on whether multiple test methods appear for each antibiotic

AdjustAntibioticMethodsDisplay()

' Set only after every control has its loaded value, so the single-row and method-line handlers
' start acting from here on.
FormInitialized = True

Exit Sub
frmConfigAntibiotics_Load_Error: 
	' Any error jumps here, skipping the remaining setup, so FormInitialized stays False and the
	' cascading handlers remain inactive.
	SystemErrorHandler((Err.Number), Err.Description, "Form_Load", MODULE_NAME, False, False)
End Sub
''' <summary>
''' Each method check box change recomputes the display, including the changes Load makes.
''' </summary>
Private Sub _chkUsedMethod_0_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chkUsedMethod_0.CheckStateChanged
	AdjustAntibioticMethodsDisplay()
End Sub
Private Sub _chkUsedMethod_1_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chkUsedMethod_1.CheckStateChanged
	AdjustAntibioticMethodsDisplay()
End Sub
Private Sub _chkUsedMethod_2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _chkUsedMethod_2.CheckStateChanged
	AdjustAntibioticMethodsDisplay()
End Sub
Private Sub _optAntibioticResults_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optAntibioticResults_0.CheckedChanged
	' This also fires during Load, before Load applies its own frame visibility.
	If (_optAntibioticResults_0.Checked) Then

		'OptAntibioticResults(0) is set to True when the form loads if current setting is Yes
		'This can happen if the user opens the form, changes the config settings
		'then opens the form again)
		_fraFrame_1.Visible = True
		_fraFrame_2.Visible = True
		_fraFrame_3.Visible = True
	End If
End Sub
Private Sub _optAntibioticResults_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optAntibioticResults_1.CheckedChanged
	' Answering No hides all three frames, and they are hidden again if Yes is chosen later.
	If (_optAntibioticResults_1.Checked) Then

		_fraFrame_1.Visible = False
		_fraFrame_2.Visible = False
		_fraFrame_3.Visible = False

	End If
End Sub
Private Sub _cmdAction_0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmdAction_0.Click
	'User clicked OK button to update configuration of import value

	Dim methodCount As Integer
	With BaclinkConfig

		.ImportFile.TestGuidelines = cmbGuidelines.Text

        ' For a Proprietary file only the guideline is saved. The row, method, code, drug array
        ' and test-method field updates below are all skipped.
        If .ImportFile.Proprietary Then
            'Proprietary settings are already made in the config file

            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

            Exit Sub
        End If


        ' Stored as a Boolean, and Load reads it back with the = 0 test.
        .ImportFile.SingleRows = _optSingleRows_0.Checked
        .ImportFile.HasAntibioticResults = _optAntibioticResults_0.Checked
        .ImportFile.VariableSequence = _optAntibioticSequence_1.Checked
        .ImportFile.MultipleMethodsPerLine = _optMultipleMethodLine_1.Checked

        .ImportFile.MethodTested(0) = _chkUsedMethod_0.CheckState = 1
        ' CInt(True) is -1 in Visual Basic, so Math.Abs makes each ticked method add 1 to
        ' methodCount, which starts at 0.
        methodCount += Math.Abs(CInt(BaclinkConfig.ImportFile.MethodTested(0)))

        .ImportFile.MethodTested(1) = _chkUsedMethod_1.CheckState = 1
        methodCount += Math.Abs(CInt(BaclinkConfig.ImportFile.MethodTested(1)))

        .ImportFile.MethodTested(2) = _chkUsedMethod_2.CheckState = 1
        methodCount += Math.Abs(CInt(BaclinkConfig.ImportFile.MethodTested(2)))

        ' InStr returning 1 means the current name starts with this prefix, ignoring case. Such
        ' names are rebuilt as prefix_guideline_laboratory code.txt, using the guideline just
        ' saved.
        If InStr(UCase(BaclinkConfig.AntibioticDictionary.DictFileName), UCase("CodeDict_Antibiotic_CALNEVIO")) = 1 Then
			BaclinkConfig.AntibioticDictionary.DictFileName = "CodeDict_Antibiotic_CALNEVIO_" & BaclinkConfig.ImportFile.TestGuidelines & "_" & BaclinkConfig.LaboratoryCode & ".txt"
		End If

		.DiskCodes = _txtTestMethodCodes_0.Text
		.MicCodes = _txtTestMethodCodes_1.Text
		.ETestCodes = _txtTestMethodCodes_2.Text
		.IgnoredTestMethods = IgnoredTestMethodsTextBox.Text

    End With

    ' Importing results with a single-element drug array grows it to two elements and marks
    ' element 1 with DrugTestMethod -1. A larger array is left as is. ReDim without Preserve
    ' replaces the array, so element 0 is reset as well.
    If BaclinkConfig.ImportFile.HasAntibioticResults Then
        'Drugs are imported. Drug array should have at least two members, Resistance Intermediate and Susceptible Breakpoints

        If UBound(ImportFileDrugs) = 0 Then
            ReDim ImportFileDrugs(1)
            ImportFileDrugs(1).DrugTestMethod = -1
        End If
    Else
        'Can't have more than one method if there are no antibiotic result imports

        ReDim ImportFileDrugs(0)
    End If

    ' The test-method field is displayed only when two or more methods are ticked and option _0
    ' (one method per row) is selected. For example, methodCount 2 with option _1 hides it.
    If methodCount > 1 And Not BaclinkConfig.ImportFile.MultipleMethodsPerLine Then
        'Set include in display as multiple antibiotic testing methods appear in the file

        BacLinkFields(FieldNumber.TestMethod).ImportField.IncludeInDisplay = True
    Else
        'Drop test method from field import list

        BacLinkFields(FieldNumber.TestMethod).ImportField.IncludeInDisplay = False
    End If
	DialogResult = System.Windows.Forms.DialogResult.OK
	Me.Close()

End Sub
''' <summary>
''' Cancel closes without writing anything back to BaclinkConfig.
''' </summary>
Private Sub _cmdAction_1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _cmdAction_1.Click
	Me.Close()
End Sub
''' <summary>
''' Choosing one row forces the one-method-per-row option, but only after Load has finished.
''' </summary>
Private Sub _optSingleRows_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optSingleRows_0.CheckedChanged
	If _optSingleRows_0.Checked Then
		If FormInitialized Then
			_optMultipleMethodLine_0.Checked = True
		End If
	End If
End Sub
''' <summary>
''' Choosing more than one row forces both one method per row and a variable antibiotic sequence.
''' </summary>
Private Sub _optSingleRows_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optSingleRows_1.CheckedChanged
	If _optSingleRows_1.Checked Then
		If FormInitialized Then
			_optMultipleMethodLine_0.Checked = True
			_optAntibioticSequence_1.Checked = True
		End If
	End If
End Sub
''' <summary>
''' Only the option that becomes checked recomputes the display, so one toggle between the pair runs
''' AdjustAntibioticMethodsDisplay once, not twice.
''' </summary>
Private Sub _optMultipleMethodLine_0_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optMultipleMethodLine_0.CheckedChanged
    If (FormInitialized And _optMultipleMethodLine_0.Checked) Then
        AdjustAntibioticMethodsDisplay()
    End If
End Sub
Private Sub _optMultipleMethodLine_1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optMultipleMethodLine_1.CheckedChanged
    If (FormInitialized And _optMultipleMethodLine_1.Checked) Then
        AdjustAntibioticMethodsDisplay()
    End If
End Sub

''' <summary>
''' Sets every caption from the resource strings, overriding the template's hook, so the form's
''' labels follow the current language.
''' </summary>
Protected Overrides Sub ApplyTranslations()
    _Label16_1.Text = TorroTec_Resources.Resources.DiskDiffusion
    _Label17_1.Text = TorroTec_Resources.Resources.MIC
    _Label18_1.Text = TorroTec_Resources.Resources.Etest
    _Label18_0.Text = TorroTec_Resources.Resources.Etest
    _Label17_0.Text = TorroTec_Resources.Resources.MIC
    _Label16_0.Text = TorroTec_Resources.Resources.DiskDiffusion
    IgnoredTestMethodsLabel.text = TorroTec_Resources.Resources.Ignored
    _optAntibioticResults_0.Text = TorroTec_Resources.Resources.Yes
    _optAntibioticResults_1.Text = TorroTec_Resources.Resources.No
    _optMultipleMethodLine_1.Text = TorroTec_Resources.Resources.MoreThanOneMethodFixedTestMethodSequence
    _optMultipleMethodLine_0.Text = TorroTec_Resources.Resources.OneMethod
    lblMultipleMethodLine.Text = TorroTec_Resources.Resources.HowManyDifferentTestMethodsAppearInOneRowOfData
    lblTestCodesLabel.Text = TorroTec_Resources.Resources.WhatCodesAreUsedForEachTestMethod
    _Label1_0.Text = TorroTec_Resources.Resources.TheDataFileIncludesWhatTestMethods
    _optSingleRows_0.Text = TorroTec_Resources.Resources.OneRow
    _optSingleRows_1.Text = TorroTec_Resources.Resources.MoreThanOneRow
    _optAntibioticSequence_0.Text = TorroTec_Resources.Resources.FixedAntibioticSequence
    _optAntibioticSequence_1.Text = TorroTec_Resources.Resources.VariableAntibioticSequence
    lblAntibioticSequence.Text = TorroTec_Resources.Resources.InWhatSequenceDoTheAntibioticsAppear
    Label3.Text = TorroTec_Resources.Resources.TheAntibioticsOfOneIsolateRequireHowManyRowsOfData
    _Label2_0.Text = TorroTec_Resources.Resources.Guidelines
    _Label2_1.Text = TorroTec_Resources.Resources.FileFormat
    _Label1_1.Text = TorroTec_Resources.Resources.DoesYourFileIncludeAntibioticsResults_
    _cmdAction_0.Text = TorroTec_Resources.Resources.OK1
    _cmdAction_1.Text = TorroTec_Resources.Resources.Cancel1
    Me.Text = TorroTec_Resources.Resources.ConfigureAntibiotics
End Sub

End Class
End Namespace
