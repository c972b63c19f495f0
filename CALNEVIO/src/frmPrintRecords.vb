' Runs a print-options dialog. The caller sets the public field positions, calls LoadForm with the
' current options and field descriptions, shows the form, then calls RetrieveFormOptions to read
' back the choices. LoadForm fills a combo with the key fields that have a position, and
' m_DataFieldListFieldNumber maps each combo entry back to its field number. The selection
' criteria live in the shared s_criteria array, where element 1 holds the active criterion. Cancel
' sets m_CancelPrintout, while Print closes the form with the flag left False.
Option Strict Off
Option Explicit On
Namespace CALNEVIO
Partial Friend Class frmPrintRecords
	Inherits System.Windows.Forms.Form
	Private Const MODULE_NAME As String = "frmPrintRecords"
	''' <summary>
	''' True while LoadForm runs, so that cmbDataField_SelectedIndexChanged keeps the existing
	''' s_criteria for non-date fields.
	''' </summary>
	Private m_LoadingForm As Boolean
	
	Private m_DataEntryFields() As DataField
	Private m_DataFileFieldNumber As New CoreFieldPositions
	''' <summary>
	''' Element 0 is unused and element k holds the field number of combo item k-1. For example, if
	''' only PatientNumber=3 and LastName=5 are above zero, the array becomes (0,3,5), and combo
	''' index 1 maps to element 2, which is 5.
	''' </summary>
	Private m_DataFieldListFieldNumber() As Integer
	Private m_SelectedFieldNumber As Integer
	''' <summary>
	''' Each of these holds the index of the checked option button in its group.
	''' </summary>
	Private m_PrintFormatOption As Integer
	Private m_PrintIsolatesOption As Integer
	Private m_SelectiveAntibioticReporting As Boolean
	''' <summary>
	''' Only cmdCancel_Click sets this to True, and LoadForm resets it to False.
	''' </summary>
	Private m_CancelPrintout As Boolean
	'string constants to store the positions of various fields
	'in the new record array
	Public p_DateOfDataEntryPosition As Integer
	''' <summary>
	''' The caller must set these positions before LoadForm, and a position of zero or less leaves
	''' that field out of the combo.
	''' </summary>
	Public p_SpecimenDatePosition As Integer
	Public p_IdentificationNumberPosition As Integer
	Public p_SpecimenNumberPosition As Integer
	Public p_FirstNamePosition As Integer
	Public p_LastNamePosition As Integer
	Public p_FullNamePosition As Integer
	Public p_LocationPosition As Integer
	Public p_DepartmentPosition As Integer
	Public p_SpecimenType As Integer
	Public p_SpecimenTypeNumber As Integer
    Public p_OrganismPosition As Integer
    ''' <summary>
    ''' Grows the map by one, stores the field number at the new top, and adds the translated
    ''' description. Every call passes m_DataFieldListFieldNumber itself, so the bounds read from
    ''' the field match the ByRef argument after the ReDim.
    ''' </summary>
    Private Sub AddComboBoxField(ByRef TheDataFieldListFieldNumber() As Integer, ByVal TheFieldNumber As Integer)
        ReDim Preserve TheDataFieldListFieldNumber(UBound(m_DataFieldListFieldNumber) + 1)
        TheDataFieldListFieldNumber(UBound(m_DataFieldListFieldNumber)) = TheFieldNumber
        With cmbDataField
            .Items.Add(ivDictTranslate(m_DataEntryFields(TheFieldNumber).Description))
            If TheFieldNumber = m_SelectedFieldNumber Then
                ' Setting SelectedIndex raises cmbDataField_SelectedIndexChanged at once, and the
                ' new map entry already exists, so its +1 lookup succeeds.
                cmbDataField.SelectedIndex = .Items.Count - 1
            End If
        End With
    End Sub
    Private Sub chkSelectiveAntibioticReporting_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSelectiveAntibioticReporting.CheckStateChanged
        ' Under Option Strict Off the CheckState converts implicitly: Unchecked (0) becomes False
        ' and any other state becomes True.
        m_SelectiveAntibioticReporting = chkSelectiveAntibioticReporting.CheckState
    End Sub
    Private Sub cmbDataField_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDataField.SelectedIndexChanged
        ' Every change of field discards the drug criteria.
        ReDim s_drugCriteriaAbridged(0)
        ReDim s_drugCriteria(0)
        ' The offset of one skips the unused element 0 of the map.
        m_SelectedFieldNumber = m_DataFieldListFieldNumber(cmbDataField.SelectedIndex + 1)
        If m_DataEntryFields(m_SelectedFieldNumber).dbType = FieldTypes.Date_ Then
            'if the selected field is of date type
            Dim TheStartDate, TheEndDate As Date
            ' Existing dates are reused only when s_criteria holds exactly one criterion.
            If UBound(s_criteria) = 1 Then
                TheStartDate = s_criteria(1).StartDate
                TheEndDate = s_criteria(1).EndDate
            End If
            'use the top parameters from the selection form as defaults
            If TheStartDate.Year = 1899 OrElse TheStartDate = Date.MinValue Then
                TheStartDate = System.DateTime.Now.Date
            End If
            If TheEndDate.Year = 1899 OrElse TheEndDate = Date.MinValue Then
                TheEndDate = System.DateTime.Now.Date
            End If
            ' A date field always replaces s_criteria with a single range criterion, even while
            ' the form is loading.
            ReDim s_criteria(1)
            With s_criteria(1)
                .VariableFieldNumber = m_SelectedFieldNumber
                .StartDate = TheStartDate
                .EndDate = TheEndDate
                ' The text shows the day without a leading zero, the abbreviated month and a
                ' four-digit year, with the two dates joined by " -- ".
                .DisplayText = .StartDate.ToString("d-MMM-yyyy") & " -- " & .EndDate.ToString("d-MMM-yyyy")
                .DisplayTextEnglish = .DisplayText
                lblFieldValues.Text = .DisplayText
            End With
        Else
            'the selected field is not of date type
            If Not m_LoadingForm Then
                ' Outside loading, switching to a non-date field drops earlier criteria, but
                ' during LoadForm the caller's criteria are kept.
                ReDim s_criteria(0)
            End If
            ' Shows the top element, which after ReDim s_criteria(0) is element 0.
            lblFieldValues.Text = s_criteria(UBound(s_criteria)).DisplayText
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error GoTo ErrorHandler
        ' The caller reads this back through RetrieveFormOptions.
        m_CancelPrintout = True
        Me.Close()
        Exit Sub
ErrorHandler:
        errMsg(Err, "cmdCancel_Click", MODULE_NAME, False, False)
    End Sub
    Private Sub cmdModifyClinicalReportFormat_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModifyClinicalReportFormat.Click
        ' The Using block disposes the child form once its modal display returns.
        Using This As New frmDataEntryReportFormat
            FormHelper.ShowModalChild(Me, This)
        End Using
    End Sub
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
        ' cmdPrint is a control array, where index 0 prints and index 1 does nothing here.
        Dim Index As Integer = cmdPrint.GetIndex(eventSender)
        On Error GoTo ErrorHandler
        Select Case Index
            Case 0 'print
                ' Selected-isolates mode requires at least one criterion above element 0.
                If m_PrintIsolatesOption = nPRINT_SELECTED_ISOLATES And UBound(s_criteria) = 0 Then
                    MsgBox(ivDictTranslate("You have not selected any isolates to print."))
                    Exit Sub
                End If
                Application.DoEvents()
                ' Closing here leaves m_CancelPrintout False, which tells the caller to print.
                Me.Close()
            Case 1 'printer set up
        End Select
        Exit Sub
ErrorHandler:
        errMsg(Err, "cmdPrint_Click", MODULE_NAME, False, False)
    End Sub
    Private Sub cmdSelectIsolates_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectIsolates.Click
        Dim CancelSelection As Boolean
        ' These arrays start empty, with an upper bound of -1, and PutDataFieldInfoInArrays fills
        ' them.
        Dim TheFieldNames(-1) As String
        Dim theFieldTypes(-1) As String
        Dim TheFieldLengths(-1) As Integer
        Dim TheFieldDescriptions(-1) As String
        PutDataFieldInfoInArrays(m_DataEntryFields, TheFieldNames, theFieldTypes, TheFieldLengths, TheFieldDescriptions)
        Using This As New frmCriteriaDefinition
            ' The criteria form opens on the field currently chosen in this form.
            This.LoadForm(TheFieldNames, theFieldTypes, TheFieldLengths, TheFieldDescriptions, m_SelectedFieldNumber, 0, CancelSelection, False)
            FormHelper.ShowModalChild(Me, This)
            ' This is read after the modal display returns but before disposal, while the child's
            ' state still exists.
            This.RetrieveFormOptions(CancelSelection)
        End Using
        ' A cancelled selection clears every criterion.
        If CancelSelection Then
            ReDim s_criteria(0)
        End If
        If UBound(s_criteria) > 0 Then
            lblFieldValues.Text = s_criteria(1).DisplayText
        Else
            lblFieldValues.Text = String.Empty
        End If
    End Sub
    Private Sub frmPrintRecords_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        
    End Sub
    Private Sub optIsolateSelection_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optIsolateSelection.CheckedChanged
        ' The handler fires for both the button being unchecked and the one being checked, so only
        ' the newly checked button acts. Checked is resolved late-bound on the Object sender.
        If eventSender.Checked Then
            Dim Index As Integer = optIsolateSelection.GetIndex(eventSender)
            m_PrintIsolatesOption = Index
            ' The combo and the select button are usable only for option 1, and option 0 greys the
            ' combo.
            cmbDataField.Enabled = Index = 1
            Select Case Index
                Case 0
                    cmbDataField.BackColor = System.Drawing.SystemColors.Control
                Case 1
                    cmbDataField.BackColor = System.Drawing.SystemColors.Window
            End Select
            ' The select button also needs at least one field in the combo.
            cmdSelectIsolates.Enabled = (Index = 1) And (cmbDataField.Items.Count > 0)
        End If
    End Sub
    Private Sub optPrintOptions_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPrintOptions.CheckedChanged
        If eventSender.Checked Then
            Dim Index As Integer = optPrintOptions.GetIndex(eventSender)
            m_PrintFormatOption = Index
            Select Case Index
                Case 0
                    optIsolateSelection(0).Enabled = True
                    chkSelectiveAntibioticReporting.Enabled = True
                Case 1 'listing
                    ' The listing format forces selected-isolates mode, which fires
                    ' optIsolateSelection_CheckedChanged, and it disables option 0 and selective
                    ' reporting.
                    optIsolateSelection(1).Checked = True
                    optIsolateSelection(0).Enabled = False
                    chkSelectiveAntibioticReporting.Enabled = False
            End Select
        End If
    End Sub
    Public Sub LoadForm( _
ByRef CancelPrintout As Boolean, _
ByRef PrintFormatOption As Integer, _
ByRef PrintIsolatesOption As Integer, _
ByRef TheSelectedFieldNumber As Integer, _
ByRef TheFieldNames() As String, _
ByRef TheFieldTypes() As String, _
ByRef TheFieldLengths() As Integer, _
ByRef TheFieldDescriptions() As String, _
ByRef IfSelectiveAntibioticReporting As Boolean)
        ' The Static flag makes a nested call return at once, and ExitSub clears it even after an
        ' error.
        Static AlreadyInLoadForm As Boolean
        If AlreadyInLoadForm Then Exit Sub
        AlreadyInLoadForm = True
        On Error GoTo ErrorHandler
        ' Keeps combo selection events from clearing s_criteria while the list is filled.
        m_LoadingForm = True
        ' Builds m_DataEntryFields from the parallel arrays, which is then indexed by field number
        ' throughout the form.
        PutDataFieldInfoInVariable(m_DataEntryFields, TheFieldNames, TheFieldTypes, TheFieldLengths, TheFieldDescriptions)
        m_DataFileFieldNumber.DateDataEntry = p_DateOfDataEntryPosition
        m_DataFileFieldNumber.SpecimenDate = p_SpecimenDatePosition
        m_DataFileFieldNumber.PatientNumber = p_IdentificationNumberPosition
        m_DataFileFieldNumber.SpecimenNumber = p_SpecimenNumberPosition
        m_DataFileFieldNumber.FirstName = p_FirstNamePosition
        m_DataFileFieldNumber.LastName = p_LastNamePosition
        m_DataFileFieldNumber.FullName = p_FullNamePosition
        m_DataFileFieldNumber.Location = p_LocationPosition
        m_DataFileFieldNumber.Department = p_DepartmentPosition
        m_DataFileFieldNumber.Organism = p_OrganismPosition
        m_DataFileFieldNumber.SpecimenType = p_SpecimenType
        m_DataFileFieldNumber.SpecimenTypeNumber = p_SpecimenTypeNumber
        m_CancelPrintout = False
        m_PrintFormatOption = PrintFormatOption
        m_PrintIsolatesOption = PrintIsolatesOption
        m_SelectedFieldNumber = TheSelectedFieldNumber
        ' When the caller passes no field, the date-of-entry field becomes the default if its
        ' position is known.
        If m_SelectedFieldNumber = 0 And m_DataFileFieldNumber.DateDataEntry > 0 Then m_SelectedFieldNumber = m_DataFileFieldNumber.DateDataEntry
        m_SelectiveAntibioticReporting = IfSelectiveAntibioticReporting
        ' Resets the map to just its unused element 0, matching the now-empty combo.
        ReDim m_DataFieldListFieldNumber(0)
        cmbDataField.Items.Clear()
        lblFieldValues.Text = String.Empty
        ' The order of these lines fixes the order of the combo entries.
        With m_DataFileFieldNumber
            If .PatientNumber > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .PatientNumber)
            If .LastName > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .LastName)
            If .FirstName > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .FirstName)
            If .FullName > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .FullName)
            If .Location > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .Location)
            If .Department > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .Department)
            If .SpecimenNumber > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .SpecimenNumber)
            If .SpecimenDate > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .SpecimenDate)
            If .Organism > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .Organism)
            If .DateDataEntry > 0 Then AddComboBoxField(m_DataFieldListFieldNumber, .DateDataEntry)
        End With
        ' Checking a button fires its handler, which can change state. If the format is 1, the
        ' handler checks isolate option 1 and sets m_PrintIsolatesOption to 1, so the next line
        ' checks option 1 whatever the caller passed.
        optPrintOptions(m_PrintFormatOption).Checked = True
        optIsolateSelection(m_PrintIsolatesOption).Checked = True
        ' CInt(True) is -1, so Abs gives 1, which is Checked, while False gives 0, which is
        ' Unchecked.
        chkSelectiveAntibioticReporting.CheckState = System.Math.Abs(CInt(m_SelectiveAntibioticReporting))
        m_LoadingForm = False
ExitSub:
        AlreadyInLoadForm = False
        Exit Sub
ErrorHandler:
        ' Reports the error, then resumes at ExitSub so the re-entry guard is cleared.
        errMsg(Err, "LoadForm", MODULE_NAME, False, False)
        Resume ExitSub
    End Sub
    Public Sub RetrieveFormOptions( _
ByRef PrintFormatOption As Integer, _
ByRef PrintIsolatesOption As Integer, _
ByRef SelectedFieldNumber As Integer, _
ByRef IfSelectiveAntibioticReporting As Boolean, _
ByRef CancelPrintout As Boolean)
        ' Copies the form's current state to the caller, and is meant to be called after the form
        ' closes but before it is disposed.
        PrintFormatOption = m_PrintFormatOption
        PrintIsolatesOption = m_PrintIsolatesOption
        SelectedFieldNumber = m_SelectedFieldNumber
        IfSelectiveAntibioticReporting = m_SelectiveAntibioticReporting
        CancelPrintout = m_CancelPrintout
    End Sub
End Class
End Namespace
