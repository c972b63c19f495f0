Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Namespace CALNEVIO
Partial Friend Class frmDataEntry
	Inherits System.Windows.Forms.Form
	
	'UPGRADE_WARNING: Event cmdDeleteIsolate.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	'UPGRADE_WARNING: Event cmdFindReplace.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	'UPGRADE_WARNING: Event picAntibioticResults.VisibleChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'

	Private Sub CreateControls()
		
        Dim i As Integer
        Dim IsLoading As Boolean
        Dim m_Rst As DAO.Recordset = Nothing

        Try
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            Me.WindowState = FormWindowState.Maximized
            Me.KeyPreview = True

            Me.Text = ivDictTranslate("Data entry") & ":  " & DataEntryFileInfo.DisplayPath & DataEntryFileInfo.DisplayName


            FrameCount = 5

            ' Frames(0) already exists, so only indexes 1 to FrameCount are loaded here. Each new
            ' frame must be reparented to picDataEntry to appear inside the entry panel.
            For i = 1 To FrameCount
                Frames.Load(CShort(i))
                Frames.Item(CShort(i)).Parent = picDataEntry
            Next i

            If Laboratory.GlassMode = True Then
                Frames(0).Text = ivDictTranslate("Patient")
            Else
                Frames(0).Text = ivDictTranslate("Origin")
            End If

            Frames(1).Text = ivDictTranslate("Location")
            Frames(2).Text = ivDictTranslate("Specimen")
            Frames(3).Text = ivDictTranslate("Microscopy")
            Frames(4).Text = ivDictTranslate("Microbiology")
            ' This frame holds the antibiotic result panels. optTestMethod_CheckedChanged resizes
            ' it and moves Frames(FrameCount) below it.
            m_ResultsFrame = 4
            Frames(5).Text = ivDictTranslate("Other")

            ' The tags are fixed untranslated keys, while Text above is translated and, for frame
            ' 0, depends on glass mode.
            Frames(0).Tag = "Origin"
            Frames(1).Tag = "Location"
            Frames(2).Tag = "Specimen"
            Frames(3).Tag = "Microscopy"
            Frames(4).Tag = "Microbiology"
            Frames(5).Tag = "Other"

            With fraSelectiveAntibioticReporting
                .Parent = pnlSearch.Parent
                .SetBounds(pnlSearch.Left, pnlSearch.Top, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
            End With

            Call SetupTextBoxes()

            If Laboratory.GlassMode = True Then
                Call BindInfectionOriginEvents()
            End If

            Call InitializeRecord(DataEntryInitMode.ClearAll)

            Call InitializeAnalysisParameters(g_Analysis, g_AnalysisOptions, g_AnalysisAlerts, g_AnalysisExportFiles, g_AnalysisClusterDetectionOptions)

            'Setup formats:

            picDataEntryCommands(1).Top = 0
            picDataEntryCommands(1).Left = 0

            picDataEntry.Top = 0
            ' The panel height is the bottom of the last frame plus twice cmdOriginType.Top as a
            ' margin, so it reads the frame positions as they stand after SetupTextBoxes.
            picDataEntry.Height = Frames(FrameCount).Top + Frames(FrameCount).Height + (cmdOriginType.Top * 2)

            'Use the preferred test method if it has drugs, otherwise the first test method that has drugs
            Dim MethodHasDrugs(2) As Boolean

            Dim j As Integer
            ' Drug entries are read from index 1, so slot 0 of m_DataEntryDrugs is never counted.
            ' Laboratory.DefaultTestMethod must be 0 to 2 to index MethodHasDrugs.
            For j = 0 To 2
                MethodHasDrugs(j) = False

                For i = 1 To UBound(m_DataEntryDrugs)
                    If m_DataEntryDrugs(i).TestMethod = j Then
                        'test method has drugs in the current panel
                        MethodHasDrugs(j) = True
                        Exit For
                    End If
                Next i
            Next j

            'now check in order of user preference
            If MethodHasDrugs(Laboratory.DefaultTestMethod) = True Then
                m_DefaultTestMethod = Laboratory.DefaultTestMethod
            Else

                ' If no method has drugs, m_DefaultTestMethod keeps the value it already had.
                For j = 0 To 2
                    If MethodHasDrugs(j) = True Then
                        m_DefaultTestMethod = j
                        Exit For
                    End If
                Next j

            End If

            With cmdOriginType
                If Laboratory.HumanLab Then .Items.Add(ivDictTranslate("Human"))

                ' This guarantees at least one item, because setting SelectedIndex = 0 on an empty
                ' list raises an error. When HumanLab is off, "Human" is still the first item but
                ' is not translated.
                If .Items.Count = 0 Then .Items.Add("Human")

                If Laboratory.VeterinaryLab Then
                    .Items.Add(ivDictTranslate("Animal"))
                    .Items.Add(ivDictTranslate("Food"))
                    .Items.Add(ivDictTranslate("Animal feed"))
                    .Items.Add(ivDictTranslate("Plant"))
                    .Items.Add(ivDictTranslate("Environment"))
                End If

                .SelectedIndex = 0

                'If we're in glass mode then hide the redundant origin buttons
                If Laboratory.GlassMode = True Then
                    OriginPanel.Visible = False
                End If
            End With

            DataIsModified = False

            Call DataEntryFormView()

            'now open the DE data file
            If OpenDatabaseFile(m_dbDataEntryFile, m_rstDataEntryFile, CoreAppDataFileUse.DataEntry, DataEntryFileInfo.FilePath, DataEntryFileInfo.FileName, DataFileFormats.DBASEIII, False) Then

                IsLoading = True

                'also, load into a datatable
                IsolateDataTable = New DataTable

                IsolateDataTable = ConvertDAORStoDataTable(m_rstDataEntryFile)

                IsLoading = False

                ' Each row gets its load position (0 to Rows.Count - 1) in an extra integer column
                ' that is also the primary key, so a row can still be matched to its record after
                ' the grid is sorted.
                IsolateDataTable.Columns.Add(New Data.DataColumn(OriginalRowIndexKey, GetType(Integer)))

                For i = 0 To IsolateDataTable.Rows.Count - 1
                    IsolateDataTable.Rows(i)(OriginalRowIndexKey) = i
                Next

                IsolateDataTable.PrimaryKey = New DataColumn() {IsolateDataTable.Columns(OriginalRowIndexKey)}
                ' Accept the numbering so that the added index values do not count as pending row
                ' changes.
                IsolateDataTable.AcceptChanges()

            End If

            Cursor = Cursors.WaitCursor

            ' Entries for grid columns that match no data entry field stay 0.
            ReDim m_GridColumnsFieldNumber(UBound(DataEntryFields))

            Call SetupGridDisplay()

            'CALNEVIO5-46
            With m_rstDataEntryFile
                ' DAO may not know the full record count until it has visited the last record, so
                ' move to the end and back to make RecordCount complete and leave the current
                ' record on the first one. The guard is needed because MoveLast on an empty
                ' recordset raises an error.
                If Not .RecordCount < 1 Then
                    .MoveLast()
                    .MoveFirst()
                End If

            End With

            Cursor = Cursors.WaitCursor

            IsolateDisplayGrid.Visible = False
            lstValueList.Top = pnlSearch.Bottom + 2

            FieldValues(0).Select()

        Catch ex As Exception
            Call errMsg(Err, "Form_Load", MODULE_NAME, False, False)
            Exit Sub

        Finally

            Cursor = Cursors.Arrow

        End Try

        ' This line is reached only when setup finished without an exception, because the Catch
        ' exits the Sub. The Finally block still restores the cursor on both paths.
        cmdCaliper.Enabled = False

    End Sub

    Private Sub SetupGridDisplay()

        IsolateDisplayGrid.DataSource = IsolateDataTable
        ReDim m_GridColumnsFieldNumber(UBound(DataEntryFields))

        IsolateDisplayGrid.Columns(OriginalRowIndexKey).Visible = False

        Dim ColNamelen = 0
        Dim i As Integer

        Dim GridColIndex As Integer

        ' Only the recordset's own fields are visited. The index column was added after the
        ' conversion, so it sits at position Fields.Count and keeps only the hiding done above.
        For GridColIndex = 0 To m_rstDataEntryFile.Fields.Count - 1
            'set the header text to lhs justification so that it lines up with the values.
            IsolateDisplayGrid.Columns(GridColIndex).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft

            ' Columns that match no field keep the Text type, so the width rule below treats them
            ' as non-antibiotic.
            Dim NewColumnName As String = FieldTypes.Text

            'find the corresponding data entry field and set the column width
            For i = 1 To UBound(DataEntryFields)
                'UPGRADE_WARNING: Couldn't resolve default property of object m_rstDataEntryFile.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If m_rstDataEntryFile.Fields(GridColIndex).Name = DataEntryFields(i).dbName Then
                    m_GridColumnsFieldNumber(GridColIndex) = i
                    ' The width only grows, never shrinks, to the field length.
                    If DataEntryFields(i).dbLength > IsolateDisplayGrid.Columns(GridColIndex).Width Then
                        IsolateDisplayGrid.Columns(GridColIndex).Width = DataEntryFields(i).dbLength
                    End If
                    NewColumnName = DataEntryFields(i).dbType
                    Select Case NewColumnName
                        Case FieldTypes.Antibiotic
                            'UPGRADE_WARNING: Couldn't resolve default property of object DataEntryFields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            IsolateDisplayGrid.Columns(GridColIndex).HeaderText = GetDrugCodeCompleteDisplayFromCalnevioCodeComplete(DataEntryFields(i).dbName, "", "", "")
                        Case Else

                            If Laboratory.GlassMode = True Then
                                Select Case DataEntryFields(i).dbName
                                    Case "ORIGIN"
                                        IsolateDisplayGrid.Columns(GridColIndex).HeaderText = ivFieldDictTranslate("Sample origin")
                                    Case "ORGANISM"
                                        IsolateDisplayGrid.Columns(GridColIndex).HeaderText = ivFieldDictTranslate("Pathogen")
                                    Case "SEX"
                                        IsolateDisplayGrid.Columns(GridColIndex).HeaderText = ivFieldDictTranslate("Gender")
                                    Case "PATIENT_ID"
                                        IsolateDisplayGrid.Columns(GridColIndex).HeaderText = ivFieldDictTranslate("Unique patient ID")
                                    Case "WARD"
                                        IsolateDisplayGrid.Columns(GridColIndex).HeaderText = ivFieldDictTranslate("Location")
                                    Case "ORG_TYPE"
                                        IsolateDisplayGrid.Columns(GridColIndex).HeaderText = ivFieldDictTranslate("Pathogen type")
                                    Case Else
                                        IsolateDisplayGrid.Columns(GridColIndex).HeaderText = ivFieldDictTranslate(DataEntryFields(i).Description)
                                End Select
                            Else
                                'UPGRADE_WARNING: Couldn't resolve default property of object DataEntryFields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                IsolateDisplayGrid.Columns(GridColIndex).HeaderText = ivFieldDictTranslate(DataEntryFields(i).Description)
                            End If

                    End Select
                    Exit For
                End If
            Next i

            ColNamelen = Len(IsolateDisplayGrid.Columns(GridColIndex).HeaderText)

            ' Header length is capped at 15 characters.
            If ColNamelen > 15 Then ColNamelen = 15

            Dim ColNamelenMod As Integer

            If Not g_TwoByteSystem Then
                ColNamelenMod = 1
            Else
                ColNamelenMod = 2
            End If

            Dim MinColWidth As Integer

            Select Case IsolateDisplayGrid.Columns(GridColIndex).Width
                Case 0 To 6
                    If NewColumnName <> FieldTypes.Antibiotic Then
                        MinColWidth = 5
                    Else
                        MinColWidth = 6
                    End If
                Case 7 To 10
                    MinColWidth = DataEntryFields(m_GridColumnsFieldNumber(GridColIndex)).dbLength
                Case Else
                    MinColWidth = 10
            End Select

            Dim NewColWidth As Integer = MinColWidth
            If ColNamelen > MinColWidth Then NewColWidth = ColNamelen


            'temporary decision:  make several fields start the grid (and so, the datatable)

            Select Case IsolateDisplayGrid.Columns(GridColIndex).HeaderText
                Case "Identification number"
                    'identification number
                    IsolateDisplayGrid.Columns(GridColIndex).DisplayIndex = 0
                    IsolateDisplayGrid.Columns(GridColIndex).Width = IsolateDisplayGrid.Columns(GridColIndex).Width * 2
                Case "Specimen number"
                    'specimen number
                    IsolateDisplayGrid.Columns(GridColIndex).DisplayIndex = 1
                    IsolateDisplayGrid.Columns(GridColIndex).Width = IsolateDisplayGrid.Columns(GridColIndex).Width * 2
                Case "Organism"
                    'CALNEVIO organism
                    IsolateDisplayGrid.Columns(GridColIndex).DisplayIndex = 2
            End Select

        Next GridColIndex

    End Sub

    Private Sub setTabindex()

        Dim ix As Integer
        Dim idx As Integer
        Dim thisControl As System.Windows.Forms.Control
        Dim frm As System.Windows.Forms.GroupBox

        Try
            m_tabIdx = 0

            ' m_tabIdx runs on across all frames from Frames(0) to Frames(FrameCount). idx
            ' restarts at 0 for each frame.
            For ix = 0 To FrameCount
                frm = Frames(CShort(ix))
                idx = 0

                'Set tab indexes for all edit controls, skip other objects 
                For Each thisControl In frm.Controls
                    If TypeOf thisControl Is System.Windows.Forms.TextBox Then

                        idx = idx + 1

                        m_tabIdx = m_tabIdx + 1

                        thisControl.TabIndex = m_tabIdx
                    End If
                Next
            Next

        Catch ex As Exception

            Cursor = Cursors.Arrow
            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)

        End Try

    End Sub


    'UPGRADE_WARNING: Event frmDataEntry.Resize may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub frmDataEntry_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error GoTo ErrorGoTo

        With Me.fraValidEntries

            ' Sizes come from the primary screen's bounds, not from the form. Values go through
            ' twips and back to pixels.
            .Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height)) - VB6.PixelsToTwipsY((.Top)) - VB6.PixelsToTwipsY((Me.lstValueList.Top)))

            'UPGRADE_WARNING: Couldn't resolve default property of object g_UsingBidirectionalLanguage. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If Not g_UsingBidirectionalLanguage Then

                .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width)) - VB6.PixelsToTwipsX((.Left)) - VB6.PixelsToTwipsX((Me.lstValueList.Left)))
            Else
                ' In a bidirectional layout the frame starts at the list's left edge. Its width
                ' leaves room for Frames(0) and cmdCaliper.
                .Left = lstValueList.Left
                'UPGRADE_WARNING: Couldn't resolve default property of object Me.cmdCaliper.Width. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width)) - VB6.PixelsToTwipsX((Me.Frames(0).Width)) - VB6.PixelsToTwipsX((Me.Frames(0).Left)) - VB6.PixelsToTwipsX((Me.cmdCaliper.Width)))
            End If

            ' The list keeps a margin equal to its Left on both sides inside the frame. For
            ' example, a 3000-twip frame with the list at 120 twips gives a 2760-twip list.
            ' Nothing is set when the result would be zero or negative.
            If VB6.PixelsToTwipsX((.Width)) - VB6.PixelsToTwipsX((Me.lstValueList.Left)) * 2 > 0 Then
                Me.lstValueList.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX((.Width)) - VB6.PixelsToTwipsX((Me.lstValueList.Left)) * 2)
            End If

        End With

        AdjustAlertListBox()

        Exit Sub

ErrorGoTo:
        Call errMsg(Err, "Form_Resize", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub


    'UPGRADE_WARNING: Event lstValueList.SelectedIndexChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub lstValueList_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstValueList.SelectedIndexChanged
        Dim lngBuffer As Integer
        Dim iPosSp As Integer
        Dim curFieldVal As String
        Dim curDesc As String
        Dim curFieldName As String
        Dim iOrgType As Integer


        ' List items are "code<Tab>description". An item without a tab, or an empty Text when
        ' nothing is selected, gives 0 and changes nothing.
        iPosSp = InStr(Me.lstValueList.Text, vbTab)

        If iPosSp = 0 Then
            Exit Sub
        End If

        'get display code
        curFieldVal = Left(Me.lstValueList.Text, iPosSp - 1)
        'get description
        curDesc = Mid(Me.lstValueList.Text, iPosSp + 1)

        'replace the text entry with the code
        'UPGRADE_WARNING: Couldn't resolve default property of object colDataEntryFields().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        colDataEntryFields.Item(m_CurrentTextBoxNumber).Text = curFieldVal
        'get the field name

        'UPGRADE_WARNING: Couldn't resolve default property of object colDataEntryFields().Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        'the Tag holds the index number of the field for the corresponding Textbox
        curFieldName = DataEntryFields(CInt(Val(colDataEntryFields.Item(m_CurrentTextBoxNumber).Tag))).dbName

        If curFieldName = "SPEC_TYPE" Then
            If m_TextBoxFieldNumber.SpecimenType >= 0 Then
                '>0 then the antibiotic placement call is causing itself to recurse
                Call CheckValidTextBoxEntry(FieldValues.Item(CShort(m_TextBoxFieldNumber.SpecimenType)), curDesc, False)

                CodeDescriptions(m_TextBoxFieldNumber.SpecimenType).Text = curDesc

                lngBuffer = CInt(Val(colDataEntryFields.Item(m_CurrentTextBoxNumber).Tag))

                Call TextBoxValueChanged(lngBuffer)
            End If

        ElseIf curFieldName = "ORGANISM" Then
            If m_TextBoxFieldNumber.Organism >= 0 Then
                '>0 then the antibiotic placement call is causing itself to recurse
                Call CheckValidTextBoxEntry(FieldValues.Item(CShort(m_TextBoxFieldNumber.Organism)), curDesc, False)

                'The following block is a clone from FieldValue_Validating

                m_DataEntryOrg.Code = Left(Trim(FieldValues(CShort(m_TextBoxFieldNumber.Organism)).Text) & Space(3), 3)
                m_DataEntryOrg.name = ivOrganismDictTranslate(curDesc)

                CodeDescriptions(m_TextBoxFieldNumber.Organism).Text = m_DataEntryOrg.name

                ' The position must be 1, so the description has to start with "Salmonella", with
                ' case counting.
                If InStr(curDesc, "Salmonella") = 1 Then
                    Call CheckSalmonella(curDesc)
                End If

                ' The order matters here. The organism type must be set before GetPanel, and the
                ' drug arrays must be reloaded for that panel before the antibiotic boxes are
                ' placed.
                GetOrganismType(iOrgType, m_DataEntryOrg.TypeString)
                m_DataEntryOrg.TypeValue = iOrgType
                Call GetPanel(m_CurrentPanelNumber, m_DataEntryOrg, m_DataEntrySpecimenCodeNumber)

                Call ResetDrugPanelsSelective()

                'Reload the drug array if the organism selected doesn't belong to the panel initially chosen
                Call ExceptionLoop(m_DataEntryOrg, m_DataEntryDrugs, m_DataEntryCurrentDrugs, m_DataEntrySpeciesBreakpoints, m_DataEntryAdditionalBreakpoints, True)

                PlaceAbxTextBoxes(False)

            End If

        ElseIf curFieldName = "WARD" Then
            If m_TextBoxFieldNumber.Location >= 0 Then
                Call CheckValidTextBoxEntry(FieldValues.Item(CShort(m_TextBoxFieldNumber.Location)), curDesc, False)

                ' The institution, department and location type boxes are filled from the
                ' form-level values as they stand after the check call above. A box is skipped
                ' when its field position is negative.
                If m_TextBoxFieldNumber.Institution >= 0 Then
                    FieldValues(CShort(m_TextBoxFieldNumber.Institution)).Text = m_DataEntryInstitution
                End If

                If m_TextBoxFieldNumber.Department >= 0 Then
                    FieldValues(CShort(m_TextBoxFieldNumber.Department)).Text = m_DataEntryDepartment
                End If

                If m_TextBoxFieldNumber.LocationType >= 0 Then
                    FieldValues(CShort(m_TextBoxFieldNumber.LocationType)).Text = m_DataEntryLocationType
                End If
            End If

        Else
            ' Other fields write the description at m_CurrentTextBoxIndex. Specimen type and
            ' organism use their own field positions above.
            CodeDescriptions(m_CurrentTextBoxIndex).Text = curDesc
        End If


        'If current control is a textbox or combobox and not of "SPEC_TYPE" then adjust the current drug list
        lngBuffer = CInt(colDataEntryFields.Item(m_CurrentTextBoxNumber).Tag)

        'now point to the correct field name

        If lngBuffer > 0 Then
            Call UpdateTextBoxCurrentValue(lngBuffer, curFieldVal)
        End If

        'set the correct state for the abx panels being displayed
        If g_IfUseExpertRulesDataEntry = True Then
            Call AdjustAntibioticBackgroundAndInterpretation(0)
        End If

    End Sub

    Private Sub DataEntryFormView()

        picDataEntryCommands(0).Visible = True
        picDataEntry.Visible = True
        fraValidEntries.Visible = True

        picDataEntryCommands(1).Visible = False
        IsolateDisplayGrid.Visible = False

        If m_TextBoxFieldNumber.PatientNumber >= 0 Then
            With Me.FieldValues(CShort(m_TextBoxFieldNumber.PatientNumber))
                ' Focus is moved only when the patient number box can take it.
                If .Visible = True And .Enabled = True Then
                    .Focus()
                End If
            End With
        End If


    End Sub


    'here we display the datatable entries in the grid if we press the table view command
    Private Sub DataEntryTableView()

        Try
            With IsolateDisplayGrid

                .DataSource = IsolateDataTable

                .Refresh()

                'set the location to be approximately the same as the data entry form
                .Top = Me.Top + 40
                .Left = Me.Left + 20
                .Height = Me.Height - 125
                .Width = Me.Width - 30
                .Visible = True
                .ReadOnly = True
                .AllowUserToDeleteRows = False

            End With

            Me.Label6.Text = "Number of records: " & IsolateDisplayGrid.Rows.Count.ToString

            Me.Label6.Visible = True

            'CALNEVIO5-47
            If IsolateDisplayGrid.Rows.Count >= 1 Then
                cmdEditIsolate(0).Enabled = True
                cmdEditIsolate(1).Enabled = True
                cmdDeleteIsolate.Enabled = True
                cmdFindReplace(0).Enabled = True
                ' The second find/replace button starts disabled whether or not there are records.
                cmdFindReplace(1).Enabled = False

            Else
                cmdEditIsolate(0).Enabled = False
                cmdEditIsolate(1).Enabled = False
                cmdDeleteIsolate.Enabled = False
                cmdFindReplace(0).Enabled = False
                cmdFindReplace(1).Enabled = False

            End If

            picDataEntryCommands(1).Visible = True
            picDataEntryCommands(0).Visible = False
            picDataEntry.Visible = False
            fraValidEntries.Visible = False

        Catch ex As Exception

            MessageBox.Show(ex.Message.ToString & Environment.NewLine & "Source:  " & ex.Source.ToString)

        End Try


    End Sub

    Private Sub optTestMethod_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optTestMethod.CheckedChanged
        '0 = disk, 1 = MIC, 2 = ETI
        Dim i, j As Integer

        'Make sure the code is only run when the option is selected.

        If (eventSender.Checked) Then

            Dim Index As Integer = optTestMethod.GetIndex(eventSender)

            On Error GoTo Err_refresh
            'UPGRADE_WARNING: Control array picAntibioticResults could not be resolved because a default property is not specified on all members. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            Dim OptionNumber As Integer

            For OptionNumber = 0 To 2
                If OptionNumber = Index Then
                    picAntibioticResults.Item(CShort(OptionNumber)).Visible = True

                    Dim pAR As System.Windows.Forms.Panel

                    pAR = picAntibioticResults.Item(CShort(Index))

                    ' The results frame is resized to end 200 twips below the visible panel, and
                    ' the last frame is then placed 200 twips below the results frame.
                    With Frames.Item(CShort(m_ResultsFrame))
                        'UPGRADE_WARNING: Couldn't resolve default property of object pAR.Height. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        .Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY((pAR.Top)) + VB6.PixelsToTwipsY((pAR.Height)) + 200)
                    End With

                    pAR = Nothing
                Else
                    'UPGRADE_WARNING: Couldn't resolve default property of object picAntibioticResults(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    picAntibioticResults.Item(CShort(OptionNumber)).Visible = False
                End If
            Next

            Dim Ht1 As Integer

            'UPGRADE_WARNING: Couldn't resolve default property of object Frames(FrameCount). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Me.Frames.Item(FrameCount).Top = VB6.TwipsToPixelsY((VB6.PixelsToTwipsY(Me.Frames.Item(m_ResultsFrame).Top)) + VB6.PixelsToTwipsY((Me.Frames.Item(m_ResultsFrame).Height)) + 200)

            ' Focus goes to the first drug of this method that is in the current panel. Failing
            ' that, it goes to the first drug of this method at all (Ht1). If the method has no
            ' drugs, focus stays where it is.
            If (Me.Visible) Then
                For i = 1 To UBound(m_DataEntryDrugs)
                    If ((Ht1 = 0) And (m_DataEntryDrugs(i).TestMethod = Index)) Then
                        Ht1 = i
                    End If

                    ' A nonzero entry at (panel, drug) means the drug belongs to that panel.
                    If ((m_DataEntryDrugPanels(m_CurrentPanelNumber, i) <> 0) And (m_DataEntryDrugs(i).TestMethod = Index)) Then
                        j = i
                        Exit For
                    End If
                Next
                If j = 0 Then j = Ht1
                If Ht1 Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object txtAntibiotics(CShort(j - 1)). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Dim tx As System.Windows.Forms.TextBox
                    ' Drugs are numbered from 1 while the text box array starts at 0, so drug i
                    ' uses box i - 1.
                    tx = txtAntibiotics.Item(CShort(j - 1))
                    If tx.Visible And tx.Enabled Then
                        tx.Focus()
                    End If
                    tx = Nothing
                End If

            End If
            Exit Sub

Err_refresh:
            Call errMsg(Err, "optTestMethod_Click", MODULE_NAME, False, False)

        End If

    End Sub


    'UPGRADE_WARNING: Event txtAntibiotics.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub txtAntibiotics_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAntibiotics.TextChanged
        Dim Index As Integer = txtAntibiotics.GetIndex(eventSender)
        ' TextChanged also fires when code sets the text, so filling the boxes marks the record as
        ' modified too.
        DataIsModified = True
    End Sub


End Class
End Namespace
