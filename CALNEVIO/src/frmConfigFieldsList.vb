' Edits the laboratory's data field definitions held in the global g_LabDataFields array, one
' field at a time, and can print them as a table. The list box shows fields 1 to
' g_NumLabDataFields_WithoutAbx, so list index i stands for array element i + 1.
' UpdateCodeDescriptors turns the selection into m_CurrentFieldNumber and fills the detail
' controls, and each edit handler then writes straight back into that element. Moving a field
' swaps array elements and list strings together, then renumbers the matching references in the
' three field-number arrays of g_ClinicalReportFormat so report layouts keep pointing at the same
' fields.
Option Strict Off
Option Explicit On

Imports System.Text

Namespace CALNEVIO
Friend Class frmConfigFieldsList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Module label passed to errMsg, together with the handler's own name, when an error is
    ''' reported.
    ''' </summary>
    Private Const MODULE_NAME As String = "frmDataFields"

    Private m_ModuleNames() As String
    Private m_ModuleFields() As DataField

    ''' <summary>
    ''' One-based index into g_LabDataFields of the field shown in the details panel, set from the
    ''' list selection plus one; the checkbox, combo and text box handlers all write through it.
    ''' </summary>
    Private m_CurrentFieldNumber As Integer

    ''' <summary>
    ''' Text of the printed field table; replaced with a fresh builder on each print.
    ''' </summary>
    Private sb As New StringBuilder

    ''' <summary>
    ''' Renumbers one report's field-number array after two neighbouring fields trade places, so
    ''' each entry keeps pointing at the same field. TheFieldNumber is the one-based position of the
    ''' moved field before the move. Going UP with field 5, entries holding 4 become 5 and entries
    ''' holding 5 become 4; going DOWN with field 5, entries holding 5 become 6 and entries holding
    ''' 6 become 5. Element 0 of the array is not scanned.
    ''' </summary>
    Private Sub MoveFieldInClinicalReportFormat(ByRef TheDirection As String, ByRef TheFieldNumber As Integer, ByRef TheReportFieldNumbers() As Integer)

        Dim i As Integer, IncrementDirection As Integer

        If TheDirection = "UP" Then
            IncrementDirection = -1
        Else
            IncrementDirection = 1
        End If

        With g_ClinicalReportFormat
            Select Case TheDirection
                Case "UP"

                    ' Each entry is tested once and only the first matching case runs, so the two
                    ' swapped numbers cannot overwrite each other within a pass.
                    For i = 1 To UBound(TheReportFieldNumbers)
                        Select Case TheReportFieldNumbers(i)
                            Case Is < TheFieldNumber - 1 'Do nothing
                            Case TheFieldNumber - 1 : TheReportFieldNumbers(i) = TheReportFieldNumbers(i) + 1
                            Case TheFieldNumber : TheReportFieldNumbers(i) = TheReportFieldNumbers(i) - 1
                            Case Is > TheFieldNumber 'Do nothing
                        End Select
                    Next i

                Case "DOWN"

                    For i = 1 To UBound(TheReportFieldNumbers)
                        Select Case TheReportFieldNumbers(i)
                            Case Is < TheFieldNumber 'Do nothing
                            Case TheFieldNumber : TheReportFieldNumbers(i) = TheReportFieldNumbers(i) + 1
                            Case TheFieldNumber + 1 : TheReportFieldNumbers(i) = TheReportFieldNumbers(i) - 1
                            Case Is > TheFieldNumber + 1 'Do nothing
                        End Select
                    Next i

            End Select
        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the list from fields 1 to g_NumLabDataFields_WithoutAbx using translated
    ''' descriptions, so list index k - 1 matches field k. Selecting index 0 raises
    ''' SelectedIndexChanged, which loads the first field into the details panel; with no fields
    ''' nothing is selected.
    ''' </summary>
    Private Sub UpdateLocalFieldList()

        Dim k As Integer

        With lstLocalDataFields
            .Items.Clear()
            For k = 1 To g_NumLabDataFields_WithoutAbx
                .Items.Add(ivFieldDictTranslate(g_LabDataFields(k).Description))
            Next k
            If g_NumLabDataFields_WithoutAbx > 0 Then
                .SelectedIndex = 0
            End If
        End With

        lblNumberOfFields.Text = ivDictTranslate("Number of fields") & " = " & g_NumLabDataFields_WithoutAbx

    End Sub

    ''' <summary>
    ''' Writes one origin flag of the current field, chosen by the checkbox array index: 0 Human, 1
    ''' Animal, 2 Food. It also fires when UpdateCodeDescriptors sets the boxes, writing back the
    ''' values just read.
    ''' </summary>
    Private Sub chkOriginType_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOriginType.CheckStateChanged
        Dim Index As Integer = chkOriginType.GetIndex(eventSender)

        With g_LabDataFields(m_CurrentFieldNumber)
            Select Case Index
                Case 0 : .Human = chkOriginType(Index).CheckState = System.Windows.Forms.CheckState.Checked
                Case 1 : .Animal = chkOriginType(Index).CheckState = System.Windows.Forms.CheckState.Checked
                Case 2 : .Food = chkOriginType(Index).CheckState = System.Windows.Forms.CheckState.Checked
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Stores the box in the current field's IsolateListing; it also fires when
    ''' UpdateCodeDescriptors sets the box.
    ''' </summary>
    Private Sub chkIsolateListing_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkIsolateListing.CheckStateChanged
        g_LabDataFields(m_CurrentFieldNumber).IsolateListing = chkIsolateListing.CheckState = System.Windows.Forms.CheckState.Checked
    End Sub

    ''' <summary>
    ''' Index 0 is Text and 1 is Date, matching the order items are added in
    ''' frmConfigFieldsList_Load. Choosing Date forces the length box to 8 and disables it; only
    ''' dbType is written here, dbLength is left untouched.
    ''' </summary>
    Private Sub cmbFieldType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFieldType.SelectedIndexChanged

        Select Case cmbFieldType.SelectedIndex
            Case 0 : txtFieldLength.Enabled = True : g_LabDataFields(m_CurrentFieldNumber).dbType = FieldTypes.Text
            Case 1 : With txtFieldLength : .Text = 8 : .Enabled = False : End With : g_LabDataFields(m_CurrentFieldNumber).dbType = FieldTypes.Date_
        End Select

    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, which calls UnloadConfigurationForm.
    ''' </summary>
    Private Sub cmdAction_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAction.Click
        On Error GoTo ErrHandler

        Me.Refresh()
        Me.Close()

        Exit Sub
ErrHandler:
        errMsg(Err, "cmdAction_Click", MODULE_NAME, False, False)
    End Sub

    Private Sub cmdModifyList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModifyList.Click
        ' Static flag kept across calls so a repeated click while the add dialog is open is
        ' ignored; the error path resumes at ExitHere so the flag is cleared there too.
        Static InProgress As Boolean
        If InProgress Then Exit Sub
        InProgress = True
        On Error GoTo ErrHandler

        Using frm = New frmConfigFieldsAdd
            FormHelper.ShowModalChild(Me, frm)
        End Using

        ' Rebuilt after the dialog closes, which reselects the first field.
        UpdateLocalFieldList()
ExitHere:
        InProgress = False
        Exit Sub
ErrHandler:
        errMsg(Err, "cmdModifyList_Click", MODULE_NAME, False, False)
        Resume ExitHere
        Resume

    End Sub

    ''' <summary>
    ''' Opens the code editor for the current field; afterwards UpdateCodeDescriptors refreshes the
    ''' panel so the code list label reflects any change.
    ''' </summary>
    Private Sub cmdDataCodes_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDataCodes.Click
        On Error GoTo ErrHandler

        Using frm = New frmConfigFieldsCodes()
            frm.LoadFormDataFieldCodes(m_CurrentFieldNumber)
            FormHelper.ShowModalChild(Me, frm)
        End Using

        UpdateCodeDescriptors()
        Exit Sub
ErrHandler:
        errMsg(Err, "cmdDataCodes_Click", MODULE_NAME, False, False)
    End Sub

    ''' <summary>
    ''' Swaps the selected field with the one above. For selected list index 3, fields 4 and 3 trade
    ''' places in g_LabDataFields, list rows 3 and 2 trade strings, and each report array has
    ''' references to 4 and 3 exchanged; l1 + 1 is the field's number before the move, as the
    ''' renumbering expects.
    ''' </summary>
    Private Sub cmdMoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveUp.Click
        On Error GoTo ErrHandler
        Dim f As DataField
        Dim l1 As Integer
        Dim s1 As String

        With lstLocalDataFields

            l1 = .SelectedIndex

            ' -1 means nothing is selected and 0 is already at the top; both leave everything
            ' unchanged.
            If l1 < 1 Then Exit Sub

            f = g_LabDataFields(l1 + 1)
            g_LabDataFields(l1 + 1) = g_LabDataFields(l1)
            g_LabDataFields(l1) = f

            s1 = Microsoft.VisualBasic.Compatibility.VB6.GetItemString((lstLocalDataFields), l1) : Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstLocalDataFields), l1, Microsoft.VisualBasic.Compatibility.VB6.GetItemString((lstLocalDataFields), l1 - 1)) : Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstLocalDataFields), l1 - 1, s1)
            ' This raises SelectedIndexChanged, so m_CurrentFieldNumber and the details panel
            ' follow the moved field to its new position.
            .SelectedIndex = l1 - 1

            With g_ClinicalReportFormat
                'TRANSFER THE CHANGE DATA FIELDS ORDER TO THE CLINICAL REPORT FORMAT:
                MoveFieldInClinicalReportFormat("UP", l1 + 1, .DataFieldsClinical1)
                MoveFieldInClinicalReportFormat("UP", l1 + 1, .DataFieldsClinical2)
                MoveFieldInClinicalReportFormat("UP", l1 + 1, .DataFieldsResults)
            End With

        End With
        Exit Sub
ErrHandler:
        errMsg(Err, "cmdMoveUp_Click", MODULE_NAME, False, False)
    End Sub

    ''' <summary>
    ''' Mirror of cmdMoveUp: for selected list index 3, fields 4 and 5 trade places, rows 3 and 4
    ''' trade strings, and report references to 4 and 5 are exchanged; l2 + 1 is the field's number
    ''' before the move.
    ''' </summary>
    Private Sub cmdMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMoveDown.Click
        On Error GoTo ErrHandler
        Dim f As DataField
        Dim l2 As Integer
        Dim s1 As String

        With lstLocalDataFields

            l2 = .SelectedIndex

            ' Nothing is selected, or the last row is selected, so there is no field below to swap
            ' with.
            If .SelectedIndex < 0 Then Exit Sub
            If .SelectedIndex = .Items.Count - 1 Then Exit Sub

            f = g_LabDataFields(l2 + 1)
            g_LabDataFields(l2 + 1) = g_LabDataFields(l2 + 2)
            g_LabDataFields(l2 + 2) = f

            'MODIFIED ORDER:
            s1 = Microsoft.VisualBasic.Compatibility.VB6.GetItemString((lstLocalDataFields), l2) : Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstLocalDataFields), l2, Microsoft.VisualBasic.Compatibility.VB6.GetItemString((lstLocalDataFields), l2 + 1)) : Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstLocalDataFields), l2 + 1, s1)
            ' Raises SelectedIndexChanged, so the details panel follows the moved field.
            .SelectedIndex = l2 + 1

            With g_ClinicalReportFormat
                'TRANSFER THE CHANGE DATA FIELDS ORDER TO THE CLINICAL REPORT FORMAT:
                MoveFieldInClinicalReportFormat("DOWN", l2 + 1, .DataFieldsClinical1)
                MoveFieldInClinicalReportFormat("DOWN", l2 + 1, .DataFieldsClinical2)
                MoveFieldInClinicalReportFormat("DOWN", l2 + 1, .DataFieldsResults)
            End With

        End With
        Exit Sub
ErrHandler:
        errMsg(Err, "cmdMoveDown_Click", MODULE_NAME, False, False)
    End Sub

    ''' <summary>
    ''' Writes the field table to a temporary text file and prints it through PrintHelper, which
    ''' receives the open reader and a small font and handles each PrintPage event. Unlike the list
    ''' box, the loop runs to the array's upper bound rather than to g_NumLabDataFields_WithoutAbx.
    ''' </summary>
    Private Sub cmdPrintFields_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrintFields.Click

        Dim i As Integer

        Try
            ' An upper bound of 0 means only slot 0 exists and there is no one-based field to
            ' print.
            If UBound(g_LabDataFields) = 0 Then
                Exit Sub
            End If

            sb = New StringBuilder

            'TITLE (DATE AND TIME)
            sb.Append(StrDup(4, vbTab) & System.DateTime.Now.ToString("d-MMM-yyyy   HH:mm"))
            sb.Append(Environment.NewLine)

            'LABORATORY:
            sb.Append(ivDictTranslate("Laboratory") & " = " & MainModule.Laboratory.LaboratoryName)
            sb.Append(Environment.NewLine)
            sb.Append(Environment.NewLine)

            sb.Append(ivDictTranslate("Data fields"))
            sb.Append(Environment.NewLine)
            ' Left(text & Space(20), 20) pads or cuts each value to exactly 20 characters so
            ' columns line up: an 8-character name gets 12 spaces, a 25-character one loses its
            ' last 5.
            sb.Append(Strings.Left(ivDictTranslate("Field name") & Space(20), 20) & vbTab & ivDictTranslate("Field description") & StrDup(3, vbTab) & ivDictTranslate("Data type") & vbTab & ivDictTranslate("Length"))
            sb.Append(Environment.NewLine)
            sb.Append(StrDup(225, "-"))
            sb.Append(Environment.NewLine)

            For i = 1 To UBound(g_LabDataFields)
                ' Print all fields the user defines, including hidden ones
                With g_LabDataFields(i)
                    ' The type is appended directly, not through ivDictTranslate as the form's
                    ' Text and Date labels are.
                    sb.Append(Strings.Left(.dbName & Space(20), 20) & vbTab & Strings.Left(ivFieldDictTranslate(.Description) & Space(50), 50) & StrDup(2, vbTab) & .dbType & vbTab & .dbLength)
                    sb.Append(Environment.NewLine)
                End With
            Next i

            sb.Append(StrDup(225, "-"))
            sb.Append(Environment.NewLine)

            ' Any old copy is removed first; the Finally block removes the file again whether
            ' printing succeeds or fails.
            If IO.File.Exists(DataEntryFileInfo.FilePath & "mytempLst.txt") Then
                IO.File.Delete(DataEntryFileInfo.FilePath & "mytempLst.txt")
            End If

            ' The writer is closed before the reader opens the same path.
            Using sw As New IO.StreamWriter(DataEntryFileInfo.FilePath & "mytempLst.txt")
                sw.Write(sb.ToString)
            End Using

            'RUN PRINT CODE;
            Using sr As New IO.StreamReader(DataEntryFileInfo.FilePath & "mytempLst.txt")
                Using fnt As New Font("Arial Narrow", 6)
                    Using pd As New Printing.PrintDocument
                        Dim ph As New PrintHelper(fnt, sr)
                        AddHandler pd.PrintPage, AddressOf ph.Print_This_Page
                        pd.Print()
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Restores the cursor, then reports the failure both in a message box and through
            ' errMsg.
            Me.Cursor = Cursors.Arrow

            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)
            errMsg(Err, "cmdPrintFields", MODULE_NAME, False, False)

        Finally
            If IO.File.Exists(DataEntryFileInfo.FilePath & "mytempLst.txt") Then
                IO.File.Delete(DataEntryFileInfo.FilePath & "mytempLst.txt")
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Combo items are added in the order that UpdateCodeDescriptors and cmbDataEntrySection_Leave
    ''' use as indices; reordering them would map sections and types to the wrong names.
    ''' </summary>
    Private Sub frmConfigFieldsList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.WindowState = Windows.Forms.FormWindowState.Normal

        fraLocalDataFields.Text = MainModule.Laboratory.LaboratoryName

        'FILL IN DATA TYPES
        With Me.cmbFieldType
            .Items.Add(ivDictTranslate("Text"))
            .Items.Add(ivDictTranslate("Date"))
        End With

        With Me.cmbDataEntrySection
            .Items.Add(ivDictTranslate("Origin"))
            .Items.Add(ivDictTranslate("Location"))
            .Items.Add(ivDictTranslate("Specimen"))
            .Items.Add(ivDictTranslate("Microscopy"))
            .Items.Add(ivDictTranslate("Microbiology"))
            .Items.Add(ivDictTranslate("Other"))
            .Items.Add(ivDictTranslate("Hidden"))
        End With

        ' Aligns the four read-only labels to the description box's left edge;
        ' UpdateCodeDescriptors shows either these labels or the edit controls.
        Me.lblFieldDescription.Left = Me.txtFieldDescription.Left
        Me.lblFieldName.Left = Me.txtFieldDescription.Left
        Me.lblFieldLength.Left = Me.txtFieldDescription.Left
        Me.lblFieldType.Left = Me.txtFieldDescription.Left

        Call UpdateLocalFieldList()

    End Sub


    Private Sub frmConfigFieldsList_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Call UnloadConfigurationForm()
    End Sub

    Private Sub lstLocalDataFields_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLocalDataFields.SelectedIndexChanged
        UpdateCodeDescriptors()
    End Sub

    ''' <summary>
    ''' Loads the selected field into the details panel and decides which controls may edit it.
    ''' </summary>
    Private Sub UpdateCodeDescriptors()
        Dim AllowTextBoxes As Boolean, AllowCodeDescriptors As Boolean

        ' Set first because assigning the checkboxes and combo below raises their change handlers,
        ' which write into g_LabDataFields(m_CurrentFieldNumber).
        m_CurrentFieldNumber = (lstLocalDataFields.SelectedIndex + 1)

        With g_LabDataFields(m_CurrentFieldNumber)

            'PUT IN VARIOUS FIELD PROPERTIES
            fraFieldLabels.Text = ivFieldDictTranslate(.Description)
            lblFieldName.Text = .dbName
            lblFieldDescription.Text = ivFieldDictTranslate(.Description)
            lblFieldLength.Text = .dbLength
            txtFieldName.Text = .dbName
            txtFieldDescription.Text = ivFieldDictTranslate(.Description)
            txtFieldLength.Text = CStr(.dbLength)

            Select Case .dbType
                Case FieldTypes.Text
                    ' Assigning SelectedIndex can raise cmbFieldType_SelectedIndexChanged, which
                    ' writes dbType back and, for Date, sets the length box to 8 and disables it.
                    ' A type other than Text or Date is shown as Text.
                    cmbFieldType.SelectedIndex = 0
                    lblFieldType.Text = ivDictTranslate("Text")
                Case FieldTypes.Date_
                    cmbFieldType.SelectedIndex = 1
                    lblFieldType.Text = ivDictTranslate("Date")
                Case Else
                    cmbFieldType.SelectedIndex = 0
                    lblFieldType.Text = ivDictTranslate("Text")
            End Select

            ' Unknown categories display as Other (index 5); the stored value changes only when
            ' cmbDataEntrySection_Leave runs.
            Select Case .Category
                Case "ORIGIN" : cmbDataEntrySection.SelectedIndex = 0
                Case "LOCATION" : cmbDataEntrySection.SelectedIndex = 1
                Case "SPECIMEN" : cmbDataEntrySection.SelectedIndex = 2
                Case "MICROSCOPY" : cmbDataEntrySection.SelectedIndex = 3
                Case "MICROBIOLOGY" : cmbDataEntrySection.SelectedIndex = 4
                Case "OTHER" : cmbDataEntrySection.SelectedIndex = 5
                Case "HIDDEN" : cmbDataEntrySection.SelectedIndex = 6
                Case Else : cmbDataEntrySection.SelectedIndex = 5
            End Select

            'CONFIGURE BUTTON PROPERTIES
            If .dbType = FieldTypes.Date_ Then
                AllowTextBoxes = False
                AllowCodeDescriptors = False
                lblCodeListType(0).Text = ivDictTranslate("Date")
            Else
                ' Names listed here, and ORGANISM or SPEC_TYPE, are shown read-only with no code
                ' editor. Any other Text field gets the code editor and length box, and its name,
                ' description and type become editable only when the name starts with X_. Example:
                ' X_FARM is fully editable, SEX shows only labels, and a Date field shows labels
                ' with the code list label set to Date.
                Select Case .dbName
                    Case "COUNTRY_A", "LABORATORY", "ORIGIN", "SEX", "AGE", "WARD_TYPE", "PAT_TYPE", _
                    "SPEC_CODE", "SPEC_REAS", "ORG_TYPE", _
                    "BETA_LACT", "ESBL", "MRSA", "VRE", "MRSA_SCRN", "OXA_SCREEN", "INDUC_CLI", "MLS_DTEST", "DTEST_ERY", _
                    "ANIM_TYPE", "FOOD_TYPE", "TYPE_ORIG", "SPECIES", "MARKET_CAT", _
                    "MECA_PCR", "PBP2A_AGGL", "CARBAPENEM", "TESTMETHOD"


                        AllowCodeDescriptors = False
                        AllowTextBoxes = False
                    Case "ORGANISM", "SPEC_TYPE"
                        AllowCodeDescriptors = False
                        AllowTextBoxes = False
                    Case Else
                        AllowCodeDescriptors = True
                        AllowTextBoxes = Strings.Left(.dbName, 2) = "X_"
                End Select

                ' A DictListType other than empty, TABLE or FILE leaves the label with its
                ' previous text.
                Select Case .CodeList.DictListType
                    Case ""
                        lblCodeListType(0).Text = ivDictTranslate("None")
                    Case "TABLE"
                        lblCodeListType(0).Text = ivDictTranslate("Table")
                    Case "FILE"
                        lblCodeListType(0).Text = .CodeList.DictFileInfo.Name
                End Select

            End If

            ' CInt(True) is -1 in Visual Basic, so Math.Abs turns it into 1 (Checked) and False
            ' stays 0 (Unchecked).
            chkOriginType(0).CheckState = Math.Abs(CInt(.Human))
            chkOriginType(1).CheckState = Math.Abs(CInt(.Animal))
            chkOriginType(2).CheckState = Math.Abs(CInt(.Food))
            chkIsolateListing.CheckState = Math.Abs(CInt(.IsolateListing))

            cmdDataCodes.Enabled = AllowCodeDescriptors
            lblFieldDescription.Visible = Not AllowTextBoxes
            lblFieldName.Visible = Not AllowTextBoxes
            ' The length label and box follow AllowCodeDescriptors, not AllowTextBoxes, so a Text
            ' field outside the reserved names can have its length edited even when its name does
            ' not start with X_.
            lblFieldLength.Visible = Not AllowCodeDescriptors
            lblFieldType.Visible = Not AllowTextBoxes
            txtFieldDescription.Visible = AllowTextBoxes
            txtFieldName.Visible = AllowTextBoxes
            txtFieldLength.Visible = AllowCodeDescriptors
            cmbFieldType.Visible = AllowTextBoxes

        End With

    End Sub

    ''' <summary>
    ''' Enter (13) commits the description: double quotes become single quotes, the text is stored,
    ''' and the list row at m_CurrentFieldNumber - 1 is updated. An empty box instead gets the
    ''' stored description back.
    ''' </summary>
    Private Sub txtFieldDescription_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFieldDescription.KeyPress

        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13
                With txtFieldDescription
                    If .Text <> String.Empty Then
                        .Text = Replace(.Text, """", "'", , , vbBinaryCompare)
                        g_LabDataFields(m_CurrentFieldNumber).Description = .Text
                    Else
                        .Text = ivFieldDictTranslate(g_LabDataFields(m_CurrentFieldNumber).Description)
                    End If
                    'Update List
                    Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstLocalDataFields), m_CurrentFieldNumber - 1, .Text)
                End With

        End Select

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same commit as pressing Enter, but double quotes are not replaced; an empty box restores the
    ''' stored description.
    ''' </summary>
    Private Sub txtFieldDescription_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldDescription.Leave
        With txtFieldDescription
            If .Text <> String.Empty Then
                g_LabDataFields(m_CurrentFieldNumber).Description = .Text
            Else
                .Text = ivFieldDictTranslate(g_LabDataFields(m_CurrentFieldNumber).Description)
            End If
            'Update List
            Microsoft.VisualBasic.Compatibility.VB6.SetItemString((lstLocalDataFields), m_CurrentFieldNumber - 1, .Text)
        End With
    End Sub

    ''' <summary>
    ''' Selects the whole value so typing replaces it.
    ''' </summary>
    Private Sub txtFieldLength_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldLength.Enter
        With txtFieldLength
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Val reads the leading number and Abs drops a sign: "-15" stores 15, "abc" reads as 0 and
    ''' stores the default 10, and "350" warns, stores 200 and returns focus to the box. The box is
    ''' then rewritten with the stored value.
    ''' </summary>
    Private Sub txtFieldLength_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldLength.Leave

        On Error GoTo ErrHandler

        With g_LabDataFields(m_CurrentFieldNumber)
            Select Case Math.Abs(Val(Me.txtFieldLength.Text))
                Case 0 : .dbLength = 10 'Default
                Case 1 To 200
                    .dbLength = Math.Abs(Val(Me.txtFieldLength.Text))
                Case Else
                    MsgBox(ivDictTranslate("The maximum length is 200 characters."))
                    .dbLength = 200
                    Me.txtFieldLength.Focus()
            End Select
            Me.txtFieldLength.Text = CStr(.dbLength)
        End With

        Exit Sub
ErrHandler:
        errMsg(Err, "txtFieldLength_LostFocus", MODULE_NAME, False, False)

    End Sub

    ''' <summary>
    ''' Double quotes become single quotes and the name passes through ValidateDBaseFieldName before
    ''' storing; the box then shows the stored name, so clearing it restores the previous name.
    ''' </summary>
    Private Sub txtFieldName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldName.Leave
        With txtFieldName
            If .Text <> String.Empty Then
                .Text = Replace(.Text, """", "'", , , vbBinaryCompare)
                g_LabDataFields(m_CurrentFieldNumber).dbName = ValidateDBaseFieldName(.Text)
            End If
            .Text = g_LabDataFields(m_CurrentFieldNumber).dbName
        End With
    End Sub

    ''' <summary>
    ''' Maps the combo index back to the category string; with nothing selected (index -1) an empty
    ''' string is stored.
    ''' </summary>
    Private Sub cmbDataEntrySection_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDataEntrySection.Leave
        Dim Section As String = String.Empty

        Select Case cmbDataEntrySection.SelectedIndex
            Case 0 : Section = "ORIGIN"
            Case 1 : Section = "LOCATION"
            Case 2 : Section = "SPECIMEN"
            Case 3 : Section = "MICROSCOPY"
            Case 4 : Section = "MICROBIOLOGY"
            Case 5 : Section = "OTHER"
            Case 6 : Section = "HIDDEN"
        End Select

        g_LabDataFields(m_CurrentFieldNumber).Category = Section

    End Sub
End Class
End Namespace
