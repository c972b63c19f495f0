' Lets the user edit the laboratory settings held in the shared Laboratory object (country,
' laboratory name and code, and human or veterinary type), and opens modal editors for
' antibiotics, data fields, locations and expert rules. Load records the current configuration
' file name, creates a temporary Access file, reads the configuration file if one is named, then
' fills the country list and shows the values. Leaving the country list or the code box rebuilds
' the configuration file name and may ask whether to switch to, or create, another file. Save
' checks the three required values, copies the controls into Laboratory and writes the
' configuration file. Closing asks to save when DataIsModified is set, and on a real close deletes
' the temporary session files. Changing the laboratory type adds or removes location and origin
' fields in the shared g_LabDataFields array.
Option Compare Binary
Option Explicit On

Imports ADODB
Imports System.IO
Imports Microsoft.Office.Interop

Namespace CALNEVIO
Friend Class frmLaboratoryConfiguration
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Passed to errMsg so that error reports from this form carry its name.
	''' </summary>
	Const MODULE_NAME As String = "frmLaboratoryConfiguration"
	''' <summary>
	''' isValidNHSNOID requires exactly this many dot-separated parts.
	''' </summary>
	Const NUM_OID_PARTS As Integer = 12

	''' <summary>
	''' Set by the child-editor buttons and by typing in the name or code box. Cleared only at the
	''' end of Load and after a successful save. FormClosing asks about saving only while it is
	''' True.
	''' </summary>
	Dim DataIsModified As Boolean
	''' <summary>
	''' Empty when the laboratory had no configuration file at load. While it is empty,
	''' GetConfigFileName never prompts or resets and only updates the label.
	''' </summary>
	Dim m_OriginalConfigurationFile As String
	''' <summary>
	''' Not changed after Load. FormClosing puts it back into Laboratory when the user declines to
	''' save.
	''' </summary>
	Dim m_LoadedConfigurationFile As String
	''' <summary>
	''' Raised while DisplayConfiguration sets the radio buttons, so that CheckedChanged does not
	''' add or remove data fields for a change the user did not make.
	''' </summary>
	Dim m_IgnoreLaboratoryTypeClick As Boolean

    ''' <summary>
    ''' Copies Laboratory into the controls. Setting the text boxes raises their TextChanged events,
    ''' which mark the data as modified; Load therefore clears DataIsModified after calling this.
    ''' </summary>
    Private Sub DisplayConfiguration()
        Me.Cursor = Cursors.WaitCursor
		With Laboratory
			SetCountryCodeDisplay(.CountryCode, cmbCountryName)
            lblCountryCode.Text = .CountryCode
            txtLaboratoryName.Text = .LaboratoryName
            txtLaboratoryCode.Text = .LaboratoryCode
            lblConfigurationFile.Text = ivDictTranslate("Configuration file") + ": " + .ConfigurationFile.ToUpperInvariant
            m_IgnoreLaboratoryTypeClick = True
            optLaboratoryType(0).Checked = .HumanLab
            optLaboratoryType(1).Checked = .VeterinaryLab
            m_IgnoreLaboratoryTypeClick = False
        End With
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' setValues runs first so that lblCountryCode already holds the newly chosen code when
    ''' GetConfigFileName reads it.
    ''' </summary>
    Private Sub cmbCountryName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbCountryName.Leave
		setValues()
		GetConfigFileName()
	End Sub

	''' <summary>
	''' Updates the country code label from the combo selection. When nothing is selected
	''' (SelectedIndex -1) the label and its visibility stay as they were.
	''' </summary>
	Private Sub setValues()
        Dim CountryCode As String

        Me.Cursor = Cursors.WaitCursor
		With cmbCountryName
			' Returns code (a string) corresponding to active selection in combobox
            If .SelectedIndex >= 0 Then
                ' The selected item's ItemData is an index into g_CountryCodes. For example,
                ' ItemData 5 gives g_CountryCodes(5).
                CountryCode = g_CountryCodes(Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cmbCountryName, cmbCountryName.SelectedIndex))
                lblCountryCode.Text = CountryCode
                If Not String.IsNullOrEmpty(lblCountryCode.Text) Then
                    lblCountryCode.Visible = True
                Else
                    lblCountryCode.Visible = False
                End If
            End If
        End With
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Closing runs FormClosing, which still asks about unsaved changes, so Cancel does not discard
    ''' edits without a prompt.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo ErrHandler
        Me.Cursor = Cursors.WaitCursor

        Me.Close()
		Exit Sub
		
ErrHandler: 
        Me.Cursor = Cursors.Arrow
        Call errMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)
	End Sub

    Private Sub cmdConfigureAntibiotics_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConfigureAntibiotics.Click
        ' The Static flag persists across calls and acts as a re-entrancy guard: a second click
        ' that arrives while this handler is still running exits at once. The other editor buttons
        ' and Load use the same pattern.
        Static bAlreadyHere As Boolean

        If bAlreadyHere Then
            Exit Sub
        End If

        bAlreadyHere = True

        On Error GoTo ErrHandler
        Dim TextMsg As String

        Using TheForm As New frmAbxList
            FormHelper.ShowModalChild(Me, TheForm)
        End Using

        ' Runs only after the modal antibiotic list has closed, so it sees whatever that editor
        ' changed.
        Call DefineAntibioticFields()

' Reached on success and, through Resume, after an error. The data is therefore marked modified
' even when the editor failed or nothing was changed, and the guard is always released.
ExitHere:
        DataIsModified = True
        bAlreadyHere = False
        Exit Sub

ErrHandler:
        TextMsg = Err.Description
        Call errMsg(Err, "cmdConfigureAntibiotics_Click", MODULE_NAME, False, False)
        Resume ExitHere
    End Sub

    Private Sub cmdConfigureModules_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConfigureModules.Click
        Static bAlreadyHere As Boolean

        If bAlreadyHere Then
            Exit Sub
        End If

        bAlreadyHere = True
        On Error GoTo ErrHandler

        Using TheForm As New frmConfigFieldsList
            FormHelper.ShowModalChild(Me, TheForm)
        End Using

ExitHere:
        DataIsModified = True
        bAlreadyHere = False

        Exit Sub

ErrHandler:
        Call errMsg(Err, "cmdConfigureModules_Click", MODULE_NAME, False, False)
        Resume ExitHere
    End Sub

    Private Sub cmdConfigureLocations_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConfigureLocations.Click
        Static bAlreadyHere As Boolean

        If bAlreadyHere Then
            Exit Sub
        End If

        bAlreadyHere = True
        On Error GoTo ErrHandler

        ' When Institutions holds only index 0 and both name and code are filled, it is seeded
        ' with the laboratory itself at 1 and "oth" at 2, so the location editor opens with those
        ' entries. Index 0 is not filled.
        If UBound(Institutions) = 0 And Trim(txtLaboratoryCode.Text) <> "" And Trim(txtLaboratoryName.Text) <> "" And UBound(Institutions) = 0 Then
            ReDim Institutions(2)
            Institutions(1).Code = Trim(txtLaboratoryCode.Text)
            Institutions(1).Text = Trim(txtLaboratoryName.Text)
            Institutions(2).Code = "oth"
            Institutions(2).Text = ivDictTranslate("Other")
        End If

        Using TheForm As New frmLocationList
            FormHelper.ShowModalChild(Me, TheForm)
        End Using
ExitHere:
        DataIsModified = True
        bAlreadyHere = False

        Exit Sub

ErrHandler:
        Call errMsg(Err, "cmdConfigureLocations_Click", MODULE_NAME, False, False)
        Resume ExitHere
        Resume

    End Sub

    Private Sub cmdExpertRules_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExpertRules.Click
        Static bAlreadyHere As Boolean

        If bAlreadyHere Then
            Exit Sub
        End If

        bAlreadyHere = True

        On Error GoTo ErrHandler
        Me.Cursor = Cursors.WaitCursor

        ' The predefined rules are read before the list form is built and LoadForm is called, so
        ' that the list can show them.
        Call ReadPredefinedExpertRules()

        Using TheForm As New frmExpertRulesList
            TheForm.LoadForm()
            FormHelper.ShowModalChild(Me, TheForm)
        End Using

ExitHere:
        DataIsModified = True
        bAlreadyHere = False
        Exit Sub

ErrHandler:
        Me.Cursor = Cursors.Arrow
        Call errMsg(Err, "cmdExpertRules_Click", MODULE_NAME, False, False)
        Resume ExitHere
    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        On Error GoTo ErrHandler

        ' DataIsModified is cleared before Close, so FormClosing closes without asking to save a
        ' second time. A failed validation leaves the form open.
        If SaveLaboratory() Then
            DataIsModified = False

            MDICalnevio.SetMenuVisibility(True)
            Me.Close()
        End If
        Exit Sub

ErrHandler:
        Call errMsg(Err, "cmdSave_Click", MODULE_NAME, False, False)
    End Sub

    Private Sub frmLaboratoryConfiguration_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Static bAlreadyHere As Boolean

        If bAlreadyHere Then
            Exit Sub
        End If

        bAlreadyHere = True

        Me.Cursor = Cursors.WaitCursor
        On Error GoTo ErrHandler

        ' Cleared again in FormClosing, but only when the close actually goes ahead.
        g_CalnevioSection = "LABORATORY CONFIGURATION"

        Me.WindowState = FormWindowState.Normal

        ' Kept so GetConfigFileName can detect a change of file.
        m_OriginalConfigurationFile = Laboratory.ConfigurationFile
        ' Kept apart from the name above, which a new file name accepted in GetConfigFileName
        ' replaces, so that No on close rereads the file the form opened with.
        m_LoadedConfigurationFile = Laboratory.ConfigurationFile

        'create temp database to hold laboratory data
        If Not CreateAccessFile(g_TemporaryFilesPath, g_TempFileCalnevioSession, False) Then
            Exit Sub
        End If

        ' With no file name, Laboratory keeps whatever values it already holds.
        If Laboratory.ConfigurationFile <> "" Then
            Call ReadConfigurationFile()
        End If

        ' The country list must be filled before DisplayConfiguration, so that
        ' SetCountryCodeDisplay can select the laboratory's country in it.
        FillCountryLists(cmbCountryName)
        DisplayConfiguration()
        ' Resets the flag that the TextChanged events raised while the values were being
        ' displayed.
        DataIsModified = False

        If Not String.IsNullOrEmpty(lblCountryCode.Text) Then
            lblCountryCode.Visible = True
        End If

        Me.Cursor = Cursors.Arrow
ExitHere:
        bAlreadyHere = False
        Exit Sub
ErrHandler:
        Call errMsg(Err, "Form_Load", MODULE_NAME, False, False)
        Resume ExitHere
    End Sub

    Private Function SaveLaboratory() As Boolean
        ' Errors are not handled here. They reach the caller: cmdSave_Click reports them, and
        ' FormClosing reports them and keeps the form open.
        On Error GoTo 0
        ' The checks run in the order country code, name, code. The first empty value gets a
        ' warning and the focus, and the function returns False. For example, with a country and a
        ' name but a blank code, the user sees only the code warning.
        Me.Cursor = Cursors.WaitCursor

        SaveLaboratory = False

        Dim Msg As String
        'check that data have been entered for everything that is required...
        If (Trim(lblCountryCode.Text) = "") Then
            Msg = ivDictTranslate("You must enter a country code.")
            Call warningMsg(Msg)
            cmbCountryName.Focus()

        ElseIf (Trim(txtLaboratoryName.Text) = "") Then
            Msg = ivDictTranslate("You must enter a laboratory name.")
            Call warningMsg(Msg)
            txtLaboratoryName.Focus()

        ElseIf (Trim(txtLaboratoryCode.Text) = "") Then
            Msg = ivDictTranslate("You must enter a laboratory code.")
			Call warningMsg(Msg)
			txtLaboratoryCode.Focus()
		Else
			
			' Laboratory must hold the edited values and the derived file name before
			' SaveConfigurationFile writes them.
			Call ReadConfigurationDisplay()
			
			Call SaveConfigurationFile()
			
			SaveLaboratory = True
		End If
        Me.Cursor = Cursors.Arrow

    End Function

    ''' <summary>
    ''' Copies the trimmed control values into Laboratory and derives the configuration file name
    ''' from them.
    ''' </summary>
    Private Sub ReadConfigurationDisplay()
		
		On Error GoTo ErrHandler
        Me.Cursor = Cursors.WaitCursor

        With Laboratory
            .CountryName = Trim(cmbCountryName.Text)
            .CountryCode = Trim(lblCountryCode.Text)
            .LaboratoryCode = Trim(txtLaboratoryCode.Text)
            .LaboratoryName = Trim(txtLaboratoryName.Text)
            If .CountryCode <> String.Empty And Laboratory.LaboratoryCode <> String.Empty Then
                ' Country "FR" with laboratory code "X1" gives "LABFR.X1". If either value is
                ' empty the file name becomes empty.
                .ConfigurationFile = "LAB" & Laboratory.CountryCode & "." & Laboratory.LaboratoryCode
            Else
                .ConfigurationFile = String.Empty
            End If
            ' The type flags come straight from the two radio buttons.
            .HumanLab = optLaboratoryType(0).Checked
            .VeterinaryLab = optLaboratoryType(1).Checked
        End With
ExitHere:
        Me.Cursor = Cursors.Arrow
        Exit Sub

ErrHandler:
        Me.Cursor = Cursors.Arrow
        MsgBox("Error")
        Resume ExitHere

    End Sub

    Private Sub frmLaboratoryConfiguration_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' eventArgs.Cancel is worked on in a local copy and written back just before the handler
        ' exits.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        ' Form QueryUnload event used to ensure data have been saved or that deliberate data loss is okay

        On Error Resume Next
        ' Resume Next lets an error raised inside SaveLaboratory fall through to the Err.Number
        ' check below instead of leaving the handler.
        Me.Cursor = Cursors.WaitCursor

        Dim SaveCancelled As Boolean

        If DataIsModified = True Then
            Dim int1 As Integer

            ' The form caption is passed to querySave, and its result is matched against Yes, No
            ' and Cancel.
            int1 = querySave(Me.Text)
            Select Case int1
                Case MsgBoxResult.Yes
                    If SaveLaboratory() Then
                        MDICalnevio.SetMenuVisibility(True)
                    Else
                        ' Save may have failed.  Give option still to bail out...
                        SaveCancelled = True
                    End If
                    ' An error in the save resumes inside the If above; it is reported and the
                    ' form stays open, so the edits are not lost.
                    If Err.Number <> 0 Then
                        Call errMsg(Err, "Form_QueryUnload", MODULE_NAME, False, False)
                        SaveCancelled = True
                    End If
                Case MsgBoxResult.No
                    ' Undoes the in-memory edits by restoring the file name held at load and
                    ' rereading it. This also covers a new file name accepted earlier in
                    ' GetConfigFileName.
                    Laboratory.ConfigurationFile = m_LoadedConfigurationFile
                    If Laboratory.ConfigurationFile <> String.Empty Then
                        ReadConfigurationFile()
                    End If
                    MDICalnevio.SetMenuVisibility(True)
                Case MsgBoxResult.Cancel
                    SaveCancelled = True
            End Select

        End If

        ' Don't clean up unless we really mean it...
        If SaveCancelled Then
            Cancel = True
        Else
            ' Get rid of temporary database
            If FileExists(g_TemporaryFilesPath, g_TempFileCalnevioSession, True, False) Then
                ' The file name is appended directly to g_TemporaryFilesPath, with no separator
                ' added.
                System.IO.File.Delete(g_TemporaryFilesPath & g_TempFileCalnevioSession)
            End If
            ' Get rid of temporary valid entries database
            If FileExists(g_TemporaryFilesPath, g_TempFileValidEntriesSession, True, False) Then
                System.IO.File.Delete(g_TemporaryFilesPath & g_TempFileValidEntriesSession)
            End If
            g_CalnevioSection = String.Empty
        End If
        Me.Cursor = Cursors.Arrow
        eventArgs.Cancel = Cancel
        Exit Sub
    End Sub

	Private Sub optLaboratoryType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optLaboratoryType.CheckedChanged
		' Both radio buttons raise CheckedChanged. Only the one that becomes checked does the
		' work: index 0 is human, 1 is veterinary.
		If eventSender.Checked Then
            Dim index As Integer = optLaboratoryType.GetIndex(eventSender)
			On Error GoTo ErrHandler
            Me.Cursor = Cursors.WaitCursor

			If m_IgnoreLaboratoryTypeClick Then
				Exit Sub
			End If
			
			Dim AddCity As Boolean
			Dim AddCounty As Boolean
			Dim AddState As Boolean
			Dim AddSpecies As Boolean
			Dim AddAnimType As Boolean
			Dim AddFoodType As Boolean
            Dim AddFood As Boolean
            Dim AddMarketCat As Boolean
            Dim AddBrand As Boolean
            Dim TheFieldName As String

            ' Scans g_LabDataFields from index 1 and sets a flag for each of the nine location and
            ' origin fields found. Despite their names, the Add flags record which fields are
            ' present.
            Dim index2 As Integer = 1
            Do While index2 <= UBound(g_LabDataFields)
                'see what fields need to be added or removed...for speed
                Select Case g_LabDataFields(index2).dbName
                    Case "CITY"
                        AddCity = True
                    Case "COUNTY"
                        AddCounty = True
                    Case "STATE"
                        AddState = True
                    Case "SPECIES"
                        AddSpecies = True
                    Case "ANIM_TYPE"
                        AddAnimType = True
                    Case "FOOD_TYPE"
                        AddFoodType = True
                    Case "FOOD"
                        AddFood = True
                    Case "MARKET_CAT"
                        AddMarketCat = True
                    Case "BRAND"
                        AddBrand = True
                End Select
                index2 += 1
            Loop

            'remove and add fields as needed
            If index = 0 Then 'human
                If AddCity = True Then
                    TheFieldName = "CITY"
                    Call AddRemoveField(True, TheFieldName)
                End If
                If AddCounty = True Then
                    TheFieldName = "COUNTY"
                    Call AddRemoveField(True, TheFieldName)
                End If
                If AddState = True Then
                    TheFieldName = "STATE"
                    Call AddRemoveField(True, TheFieldName)
                End If
                If AddSpecies = True Then
                    TheFieldName = "SPECIES"
                    Call AddRemoveField(True, TheFieldName)
                End If
                If AddAnimType = True Then
                    TheFieldName = "ANIM_TYPE"
                    Call AddRemoveField(True, TheFieldName)
                End If
                If AddFoodType = True Then
                    TheFieldName = "FOOD_TYPE"
                    Call AddRemoveField(True, TheFieldName)
                End If
                If AddFood = True Then
                    TheFieldName = "FOOD"
                    Call AddRemoveField(True, TheFieldName)
                End If
                If AddMarketCat = True Then
                    TheFieldName = "MARKET_CAT"
                    Call AddRemoveField(True, TheFieldName)
                End If
                If AddBrand = True Then
                    TheFieldName = "BRAND"
                    Call AddRemoveField(True, TheFieldName)
                End If
            Else 'veterinary
                If AddCity = False Then
                    TheFieldName = "CITY"
                    Call AddRemoveField(False, TheFieldName)
                End If
                If AddCounty = False Then
                    TheFieldName = "COUNTY"
                    Call AddRemoveField(False, TheFieldName)
                End If

                If AddState = False Then
                    TheFieldName = "STATE"
                    Call AddRemoveField(False, TheFieldName)
                End If
                If AddSpecies = False Then
                    TheFieldName = "SPECIES"
                    Call AddRemoveField(False, TheFieldName)
                End If
                If AddAnimType = False Then
                    TheFieldName = "ANIM_TYPE"
                    Call AddRemoveField(False, TheFieldName)
                End If
                If AddFoodType = False Then
                    TheFieldName = "FOOD_TYPE"
                    Call AddRemoveField(False, TheFieldName)
                End If
                If AddFood = False Then
                    TheFieldName = "FOOD"
                    Call AddRemoveField(False, TheFieldName)
                End If
                If AddMarketCat = False Then
                    TheFieldName = "MARKET_CAT"
                    Call AddRemoveField(False, TheFieldName)
                End If
                If AddBrand = False Then
                    TheFieldName = "BRAND"
                    Call AddRemoveField(False, TheFieldName)
                End If
            End If

            If index <> 0 Then 'veterinary, add antibiotics
                Call DefineAntibioticFields()
            End If
        End If
        Exit Sub

ErrHandler:
        Me.Cursor = Cursors.Arrow
        Call errMsg(Err, "optLaboratoryType_Click", MODULE_NAME, False, False)

    End Sub

    Private Sub txtLaboratoryCode_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLaboratoryCode.TextChanged
        Call SetModifStatus(True)
    End Sub

    ''' <summary>
    ''' True removes the first field named TheFieldName: every element after it moves down one and
    ''' the array shrinks. With fields 1 to 5 and a match at 3, 4 goes to 3, 5 goes to 4, and the
    ''' upper bound becomes 4. With no match nothing changes. False adds a field.
    ''' </summary>
    Private Sub AddRemoveField(ByVal IfRemoveField As Boolean, ByVal TheFieldName As String)
        Me.Cursor = Cursors.WaitCursor

        If IfRemoveField = True Then
            'Remove a non-sequential field from patient table
            Dim index As Integer
            Dim foundCity As Boolean
            foundCity = False
            For index = 1 To UBound(g_LabDataFields)
                If g_LabDataFields(index).dbName = TheFieldName Then
                    foundCity = True
                End If
                ' Once the match is found, every later slot except the last is overwritten by its
                ' successor. Only one occurrence is removed per call.
                If foundCity AndAlso index <> UBound(g_LabDataFields) Then
                    g_LabDataFields(index) = g_LabDataFields(index + 1)
                End If
            Next index
            If foundCity Then
                g_NumLabDataFields_WithoutAbx = g_NumLabDataFields_WithoutAbx - 1
                ReDim Preserve g_LabDataFields(UBound(g_LabDataFields) - 1)
            End If
        Else 'adding
            ' The count is incremented before the array grows and is used as the slot for
            ' DefineDataField. That slot is the newly added last element only while the count
            ' equals the array's upper bound.
            g_NumLabDataFields_WithoutAbx = g_NumLabDataFields_WithoutAbx + 1
            ReDim Preserve g_LabDataFields(UBound(g_LabDataFields) + 1)
            Select Case TheFieldName
                Case "CITY"
                    DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, "CITY", 10, FieldTypes.Text, "City", "LOCATION", "", "", "", "", "", False, True, True, False)
                Case "COUNTY"
                    DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, "COUNTY", 10, FieldTypes.Text, "County", "LOCATION", "", "", "", "", "", False, True, True, False)
                Case "STATE"
                    DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, "STATE", 10, FieldTypes.Text, "State", "LOCATION", "", "", "", "", "", False, True, True, False)
                Case "SPECIES"
                    DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, "SPECIES", 10, FieldTypes.Text, "Species", "ORIGIN", "", "", "", "", "", False, True, True, False)
                Case "ANIM_TYPE"
                    DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, "ANIM_TYPE", 10, FieldTypes.Text, "Animal type", "ORIGIN", "", "", "", "", "", False, True, False, False)
                Case "FOOD_TYPE"
                    DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, "FOOD_TYPE", 10, FieldTypes.Text, "Food type", "ORIGIN", "FILE", g_ApplicationCodePath, "FOOD.DBF", "CODEX_CODE", "CODEX_DESC", False, False, True, False)
                Case "FOOD"
                    DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, "FOOD", 15, FieldTypes.Text, "Food", "ORIGIN", "", "", "", "", "", False, False, True, False)
                Case "MARKET_CAT"
                    DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, "MARKET_CAT", 3, FieldTypes.Text, "Market category", "ORIGIN", "", "", "", "", "", False, True, True, False)
                Case "BRAND"
                    DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, "BRAND", 30, FieldTypes.Text, "Brand", "ORIGIN", "", "", "", "", "", False, False, True, False)
            End Select
        End If
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Builds a candidate file name from the country code label and the trimmed laboratory code. It
    ''' acts only when the original and candidate names are both non-empty and differ.
    ''' </summary>
    Private Sub GetConfigFileName()
		Me.Cursor = Cursors.WaitCursor
		
		Dim ConfigurationFileTempName As String
		Dim CountryCode As String
		Dim LabCode As String
		
		CountryCode = lblCountryCode.Text
		LabCode = Trim(txtLaboratoryCode.Text)
		If (CountryCode <> "") And (LabCode <> "") Then
			ConfigurationFileTempName = MakeConfigFileName(CountryCode, LabCode)
		Else
			ConfigurationFileTempName = ""
		End If
		
        Dim CheckCancelled As Boolean
		If Len(m_OriginalConfigurationFile) > 0 And Len(ConfigurationFileTempName) > 0 Then
			' The comparison ignores case, so "labfr.x1" and "LABFR.X1" count as the same file and
			' nothing is asked.
			If UCase(m_OriginalConfigurationFile) <> UCase(ConfigurationFileTempName) Then
				If FileExists(g_ApplicationConfigPath, ConfigurationFileTempName, True, CheckCancelled) Then
					' An existing file that ReplaceFile does not accept puts the previous country
					' and code back.
					If Not ReplaceFile(g_ApplicationConfigPath, ConfigurationFileTempName, True) Then
						ResetConfig(ConfigurationFileTempName)
					End If
                ElseIf CheckCancelled Then
                    ResetConfig(ConfigurationFileTempName)
				Else
					'datahandler.configurationFile not exist. Do you want to create new one?
					Dim msg As String
					msg = ivDictTranslate("Do you want to create a new configuration file?")
					msg = msg & vbCrLf & m_OriginalConfigurationFile & " --> " & ConfigurationFileTempName
                    Dim BoxStyle As MsgBoxStyle

                    BoxStyle = MsgBoxStyle.Question
                    BoxStyle = BoxStyle Or MsgBoxStyle.OkCancel
                    BoxStyle = BoxStyle Or MsgBoxStyle.Question
                    Select Case MsgBox(msg, BoxStyle)
                        Case MsgBoxResult.Ok
                            Laboratory.CountryCode = CountryCode
                            Laboratory.LaboratoryCode = LabCode
                            ' Later leaves compare against the accepted name, so the same change
                            ' does not prompt again.
                            m_OriginalConfigurationFile = ConfigurationFileTempName
                        Case MsgBoxResult.Cancel
                            'reset
                            ResetConfig(ConfigurationFileTempName)
                    End Select
                End If

            End If
        End If
        ' ResetConfig rewrites ConfigurationFileTempName by reference, so after a reset this shows
        ' the restored name.
        lblConfigurationFile.Text = ivDictTranslate("Configuration file") + ": " + ConfigurationFileTempName.ToUpperInvariant
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Restores the country and code controls from Laboratory and returns the matching file name
    ''' through the ByRef argument. Setting the code box raises TextChanged, which marks the data as
    ''' modified.
    ''' </summary>
    Private Sub ResetConfig(ByRef TheConfigurationFileTempName As String)
		Me.Cursor = Cursors.WaitCursor
		
		With Laboratory
			SetCountryCodeDisplay(.CountryCode, cmbCountryName)
		End With
		txtLaboratoryCode.Text = Laboratory.LaboratoryCode
		TheConfigurationFileTempName = MakeConfigFileName(Laboratory.CountryCode, Laboratory.LaboratoryCode)
        lblConfigurationFile.Text = ivDictTranslate("Configuration file") + ": " + TheConfigurationFileTempName.ToUpperInvariant
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub txtLaboratoryCode_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtLaboratoryCode.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		' Disallows certain punctuation from being typed into address fields, unless it is permissible

        If InStr(".,*?;/\|<>+=", Chr(KeyAscii)) <> 0 Then
            MsgBox(ivDictTranslate("You have entered an invalid character.") & vbCrLf & Chr(KeyAscii))
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub txtLaboratoryCode_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLaboratoryCode.Leave
        ' GetConfigFileName must run before the new code is copied into Laboratory, because a
        ' reset restores the previous code from Laboratory. The copies below are not trimmed.
        GetConfigFileName()
        Laboratory.LaboratoryName = txtLaboratoryName.Text
        Laboratory.LaboratoryCode = txtLaboratoryCode.Text
        ' Only an empty Institutions list gets two entries: the laboratory itself and "oth". A
        ' list already configured in the locations editor is kept.
        If Institutions IsNot Nothing AndAlso UBound(Institutions) > 0 Then Exit Sub
        ReDim Institutions(2)
        Institutions(1).Code = Trim(txtLaboratoryCode.Text)
        Institutions(1).Text = Trim(txtLaboratoryName.Text)
        Institutions(2).Code = "oth"
        Institutions(2).Text = ivDictTranslate("Other")
    End Sub

    Private Sub txtLaboratoryName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLaboratoryName.TextChanged
        Call SetModifStatus(True)
    End Sub

    ''' <summary>
    ''' Acts as a one-way latch: once DataIsModified is True, calls with False leave it set, and
    ''' only a direct assignment clears it.
    ''' </summary>
    Public Sub SetModifStatus(ByVal DataIsModifiedNewValue As Boolean)
        If DataIsModified = False Then 'avoid that other functions, after capitalizing, unmodify
            DataIsModified = DataIsModifiedNewValue
        End If
    End Sub

    ''' <summary>
    ''' Same as leaving the code box, but without GetConfigFileName, since the laboratory name does
    ''' not form part of the file name.
    ''' </summary>
    Private Sub txtLaboratoryName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLaboratoryName.Leave
        Laboratory.LaboratoryName = txtLaboratoryName.Text
        Laboratory.LaboratoryCode = txtLaboratoryCode.Text
        If Institutions IsNot Nothing AndAlso UBound(Institutions) > 0 Then Exit Sub
        ReDim Institutions(2)
        Institutions(1).Code = Trim(txtLaboratoryCode.Text)
        Institutions(1).Text = Trim(txtLaboratoryName.Text)
        Institutions(2).Code = "oth"
        Institutions(2).Text = ivDictTranslate("Other")
    End Sub


    ''' <summary>
    ''' Returns True only when the text splits into exactly NUM_OID_PARTS parts that are all
    ''' numeric; otherwise errText, passed ByRef, holds the reason. An empty oid returns False with
    ''' errText empty. "1.2.3" fails the count, "1..2" gives an empty part that is not numeric, and
    ''' "1.2.3.4.5.6.7.8.9.10.11.12" passes.
    ''' </summary>
    Private Function isValidNHSNOID(ByRef oid As String, ByRef errText As String) As Boolean
		On Error GoTo ErrHandler
		isValidNHSNOID = False
		errText = ""
		'This function validates an OID.
		'Currently only the numerical part of the OID is validated.
		'Not the meaninig of the numbers.
		
		If oid = "" Then
			Exit Function
		End If
		
		Dim tmp() As String
		tmp = Split(oid, ".")
		Dim dimen As Integer
		dimen = UBound(tmp) + 1
		
		If dimen <> NUM_OID_PARTS Then
			errText = "OID must contain " & NUM_OID_PARTS & " numeric parts"
			Exit Function
		End If
		
		Dim ii As Integer
		For ii = 0 To dimen - 1
			If Not IsNumeric(tmp(ii)) Then
				errText = "Only numbers and '.' allowed"
				Exit Function
			End If
		Next 
		
		isValidNHSNOID = True
		Exit Function
ErrHandler: 
        MsgBox(errText)
        Exit Function

    End Function
    Private Sub cmbCountryName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCountryName.SelectedIndexChanged
        ' The code label changes as soon as the selection changes. The file name check waits until
        ' the combo loses focus.
        setValues()
    End Sub

End Class
End Namespace
