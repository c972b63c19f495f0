' Resets the data-entry form between records and moves keyboard focus through the ordered entry
' text boxes, with special routing inside the block of antibiotic result boxes. InitializeRecord
' clears the grouped field boxes and every antibiotic box, resets organism, drug, panel and alert
' state, and then calls LoadFieldValuesFromTextBoxes to copy what the form now shows into
' m_DataEntryFieldsOtherInfo. TextBoxMoveDownOrRight and TextBoxMoveUpOrLeft walk
' colDataEntryFields from m_CurrentTextBoxNumber, wrapping at either end. When the walk reaches
' the antibiotic block they call FindFirstAntibioticInPanelSequence, GetLastVisibleAntibiotic or
' GetPreviousAntibioticNumber, which answer through ByRef flags. Antibiotic drug JJ (1-based) maps
' to txtAntibiotics(JJ - 1) and to collection box m_FirstAntibioticTextBoxNumber + JJ - 1, and
' m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ) holds its position in the current panel, where 0
' means it is not in the panel.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop

Imports System.Math
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace CALNEVIO
Partial Friend Class frmDataEntry
	Inherits System.Windows.Forms.Form
	'==============================================================================================
    Private Sub InitializeRecord(ByVal InitMode As DataEntryInitMode)

        'When editing, add a member to the class ReviewedFields if the user reviews (does not modify) a field
        Dim ReviewedFields As HashSet(Of String) = New HashSet(Of String)

        ' ReviewedFields holds group box captions, not field names. Any GroupBox whose Text is in
        ' the set is skipped by the clearing below and keeps its values. ClearAll and Editing
        ' leave the set empty, so every group is cleared.
        Select Case InitMode
            Case DataEntryInitMode.ClearAll, DataEntryInitMode.Editing
                ' ReDim without Preserve drops every value from the previous record. Index 0 is
                ' never used, because the loop starts at 1 and runs to the upper bound.
                ReDim m_DataEntryFieldsOtherInfo(UBound(DataEntryFields))
                'Mark all fields as found in the current record (prevents the user for adding fields that don't actually exist in the current file)
                For i As Integer = 1 To m_DataEntryFieldsOtherInfo.Count - 1
                    m_DataEntryFieldsOtherInfo(i).FieldFoundInFile = True
                Next i

            Case DataEntryInitMode.ContinueSpecimen
                'clear Organism fields only
                With ReviewedFields
                    ' In ContinueSpecimen the Origin, Location and Specimen groups survive, so the
                    ' next record keeps the same patient and specimen.
                    .Add("Origin")
                    .Add("Location")
                    .Add("Specimen")
                End With

            Case DataEntryInitMode.ContinuePatient
                'clear Organism and Specimen fields only
                With ReviewedFields
                    ' In ContinuePatient only Origin and Location survive, so the specimen group
                    ' is cleared along with the organism fields.
                    .Add("Origin")
                    .Add("Location")
                End With

        End Select

        ' Only direct Panel children of the form are searched. LINQ First throws
        ' InvalidOperationException if no panel has the name DataEntryContainerLabel, and that
        ' exception is not handled here.
        Dim DataEntryContainerPanel As Panel = Me.Controls.OfType(Of Panel)().First(Function(thisPanel As Panel) thisPanel.Name = DataEntryContainerLabel)
        ' Only GroupBoxes directly inside the container panel are considered. A group whose
        ' caption is in ReviewedFields is left out of the list and so keeps its contents.
        Dim Groupings As List(Of GroupBox) = (From grouping As GroupBox In DataEntryContainerPanel.Controls.OfType(Of GroupBox)() Where Not ReviewedFields.Contains(grouping.Text)).ToList

        ' Each text box in the kept groups is emptied, except the glass-origin box. Its Leave
        ' handler is then called with Nothing as event args, so the handler's processing for an
        ' emptied field runs as though focus had left it.
        Groupings.ForEach(Sub(grouping As GroupBox)
                              Dim groupingTextBoxes As List(Of TextBox) = grouping.Controls.OfType(Of TextBox)().ToList
                              groupingTextBoxes.ForEach(Sub(input As TextBox)
                                                            If input.Name <> GlassOriginFieldControlName Then
                                                                input.Clear()
                                                                txtDataEntry_Leave(input, Nothing)
                                                            End If
                                                        End Sub)
                          End Sub)

        ' The antibiotic result boxes are cleared in every mode.
        For Each input As TextBox In txtAntibiotics
            input.Clear()
            ' The antibiotic Leave handler is invoked the same way, so per-drug processing sees
            ' each empty result.
            txtAntibiotics_Leave(input, Nothing)
        Next
        GetOriginType()
        ' The specimen code number carries over only in ContinueSpecimen mode; every other mode
        ' blanks it.
        If InitMode <> DataEntryInitMode.ContinueSpecimen Then
            'Clear the current specimen number
            m_DataEntrySpecimenCodeNumber = ""
        End If

        'REINITIALIZE OTHER VARIABLES
        m_DataEntryOrg.Code = ""
        m_DataEntryOrg.GenusCode = ""
        m_DataEntryOrg.GenusName = ""
        m_DataEntryOrg.Group = ""
        m_CurrentPanelNumber = 0
        m_DataEntryOrg.TypeString = ""

        'Set default Country Code and Laboratory Code to those in the administrator's file
        m_DataEntryCountryCode = Laboratory.CountryCode
        m_DataEntryLaboratoryCode = Laboratory.LaboratoryCode
        m_DataEntryEntryDate = ""


        'Load the m_DataEntryFieldsOtherInfo array with the default values (which are the same as the current ones entered in form 
        'controls, if any) in case the user does not modify the field at the Data Entry run
        Call LoadFieldValuesFromTextBoxes()

        'since there are no defined values when entering a new record, most hidden fields are initialized to zero
        ReDim m_DataEntryHiddenFieldValue(UBound(DataEntryFields))

        ' One slot per drug in the file, indexed from 1. Each slot gets the default low and high
        ' breakpoints of the drug with the same index in m_DataEntryDrugs, plus an empty organism
        ' and type -1.
        ReDim m_DataEntryCurrentDrugs(m_NumDrugsInFile)
        ' Keeps a single element, which discards any additional breakpoints from the previous
        ' record.
        ReDim m_DataEntryAdditionalBreakpoints(0)
        For intDrug As Integer = 1 To m_DataEntryCurrentDrugs.Count - 1
            With m_DataEntryCurrentDrugs(intDrug)
                .LowBreakPoint = m_DataEntryDrugs(intDrug).LowBreakpointDefault
                .HighBreakPoint = m_DataEntryDrugs(intDrug).HighBreakpointDefault
                .CurrentOrganism = ""
                .CurrentOrganismType = -1
            End With
        Next

        ' One comment slot per drug index, up to the upper bound of m_DataEntryDrugs. The ReDim
        ' discards the comments left from the previous record.
        ReDim MainModule.g_BactrackComment(UBound(m_DataEntryDrugs))

        ' Checking the default test-method option raises that radio button's CheckedChanged event
        ' if its state changes.
        optTestMethod(m_DefaultTestMethod).Checked = True

        m_F9KeyOn = False

        'Clear all current drug panels for rules processing and initialize to defaults
        Array.Copy(m_DataEntryDrugPanelsSelective, m_DataEntryDrugPanelsSelectiveCurrent, m_DataEntryDrugPanelsSelective.Length)
        ReDim MainModule.g_BactrackComment(UBound(m_DataEntryDrugs))

        'reset variable m_CurrentPanelNumber
        m_CurrentPanelNumber = 0

        'reinitialize the QCStrainFound variable
        m_QCStrainFound = False

        'Clear all "high priority alerts" flags
        ReDim m_HighPriorityAlert(UBound(MainModule.g_ExpertRulesAlertCombinedDataEntry))

        'Clear a flag that indicates if the current data entry record was modified (used to detect if the data entry record contains
        'unsaved data and ask the user to save it when exiting Data Entry).
        DataIsModified = False

    End Sub
    '==============================================================================================
    Private Sub LoadFieldValuesFromTextBoxes()
        Dim FieldNumber As Integer
        Dim DataFieldNumber As Integer

        ' Only the form's own Controls collection is enumerated. A text box counts only if its
        ' parent's ToString matches the Text of one of Frames(0) to Frames(5).
        For Each MyControl As Control In Controls
            If TypeOf MyControl Is TextBox Then
                If MyControl.Parent.ToString = Frames(0).Text Or MyControl.Parent.ToString = Frames(1).Text Or MyControl.Parent.ToString = Frames(2).Text Or MyControl.Parent.ToString = Frames(3).Text Or MyControl.Parent.ToString = Frames(4).Text Or MyControl.Parent.ToString = Frames(5).Text Then
                    ' The Tag holds the data field number, and Val turns an empty or non-numeric
                    ' Tag into 0, which is skipped. For example, Tag "12" reads
                    ' DataEntryFields(12) and writes to slot 12.
                    DataFieldNumber = Val(MyControl.Tag)
                    If DataFieldNumber > 0 Then
                        ' Only Text and Date fields are copied; other field types keep whatever
                        ' the slot already holds.
                        Select Case DataEntryFields(DataFieldNumber).dbType
                            Case FieldTypes.Text
                                m_DataEntryFieldsOtherInfo(DataFieldNumber).CurrentText = MyControl.Text
                            Case FieldTypes.Date_
                                ' IsDate guards CDate, which would otherwise raise an error on
                                ' unparseable text. Text that is not a date is stored as "".
                                If IsDate(MyControl.Text) Then
                                    m_DataEntryFieldsOtherInfo(DataFieldNumber).CurrentDate = CDate(MyControl.Text)
                                Else
                                    m_DataEntryFieldsOtherInfo(DataFieldNumber).CurrentDate = ""
                                End If
                        End Select
                    End If
                End If
            End If
        Next MyControl

        ' Hidden fields have no text box, so they are filled from module state instead. The target
        ' slot comes from m_DataFileFieldNumber, not from FieldNumber. Hidden fields with any
        ' other dbName are left untouched.
        For FieldNumber = 1 To UBound(DataEntryFields)
            If DataEntryFields(FieldNumber).Category = "HIDDEN" Then
                Select Case DataEntryFields(FieldNumber).dbName
                    Case "COUNTRY_A"
                        m_DataEntryFieldsOtherInfo(m_DataFileFieldNumber.Country).CurrentText = m_DataEntryCountryCode
                    Case "LABORATORY"
                        m_DataEntryFieldsOtherInfo(m_DataFileFieldNumber.Laboratory).CurrentText = m_DataEntryLaboratoryCode
                    Case "DATE_DATA"
                        m_DataEntryFieldsOtherInfo(m_DataFileFieldNumber.DateDataEntry).CurrentDate = m_DataEntryEntryDate
                    Case "SPEC_CODE"
                        m_DataEntryFieldsOtherInfo(m_DataFileFieldNumber.SpecimenTypeNumber).CurrentText = m_DataEntrySpecimenCodeNumber
                    Case "ORG_TYPE"
                        m_DataEntryFieldsOtherInfo(m_DataFileFieldNumber.OrganismType).CurrentText = m_DataEntryOrg.TypeString
                    Case "ORIGIN"
                        m_DataEntryFieldsOtherInfo(m_DataFileFieldNumber.Origin).CurrentText = m_DataEntryOrigin
                End Select
            End If
        Next FieldNumber

    End Sub
    '==============================================================================================
    'move the cursor down text boxes in the data entry sequence
    'if the text box is an antibiotic one, move the cursor to the first antibiotic in the test menthod sequence
    Private Sub TextBoxMoveDownOrRight(ByRef AntibioticDownRight As String, ByRef CheckEditMode As Boolean, ByRef SkipNonTestedAntibiotics As Boolean)

        'variables used in "SelectNextAntibioticTextBox" portion between ####............####
        Dim vOK As Boolean
        Dim AntibioticFound As Boolean
        Dim ClosestAntibioticNumber As Integer
        Dim vFirstAntibioticInSequence As Boolean
        Dim TheAntibioticNumber As Integer
        Dim ShortestAntibioticDist As Integer
        Dim TheNextLoopNumber As Integer

        ' Each pass of the loop below looks at one candidate box and sets vOK once a stopping
        ' place is found. vFirstAntibioticInSequence decides whether the antibiotic box
        ' TheAntibioticNumber or the collection box TheNextTextBoxNumber gets focus.
        On Error GoTo ErrHandler
        Dim JJ As Integer
        Dim ThisAntibioticNumber As Integer
        Dim ThisAntibioticPosition As Integer
        Dim TheNextTextBoxNumber As Integer
        Dim FirstTextBoxNumber As Integer
        TheNextTextBoxNumber = m_CurrentTextBoxNumber
        FirstTextBoxNumber = TheNextTextBoxNumber
        Dim NextAntibioticPosition As Integer
        Dim TheNumber As Integer
        Dim OnlySameGroup As Integer
        Do
            ' An index of 0 means no current box yet, so the walk starts from the first box.
            If TheNextTextBoxNumber = 0 Then
                TheNextTextBoxNumber = 1
            End If
            TheNumber = colDataEntryFields.Item(TheNextTextBoxNumber).Tag
            ' This branch handles a candidate that is not an antibiotic, or any candidate when the
            ' panel combo is at index 0 (no selective panel). It moves one box at a time and wraps
            ' from Count back to 1.
            If DataEntryFields(TheNumber).dbType <> FieldTypes.Antibiotic Or cmbAntibioticPanels.SelectedIndex = 0 Then
                vOK = False
                If TheNextTextBoxNumber < colDataEntryFields.Count Then
                    TheNextTextBoxNumber = TheNextTextBoxNumber + 1
                Else
                    TheNextTextBoxNumber = 1
                End If
                ' Entering the antibiotic block at its first box hands off to the panel search. If
                ' no visible, enabled antibiotic exists, that search advances the index itself and
                ' leaves vOK False.
                If TheNextTextBoxNumber = m_FirstAntibioticTextBoxNumber Then
                    Call FindFirstAntibioticInPanelSequence(TheAntibioticNumber, vOK, TheNextTextBoxNumber, vFirstAntibioticInSequence)
                ElseIf colDataEntryFields(TheNextTextBoxNumber).Visible And colDataEntryFields(TheNextTextBoxNumber).Enabled Then
                    ' Non-antibiotic boxes are always accepted. Under RIGHT, an antibiotic box is
                    ' also accepted one step at a time in collection order.
                    If DataEntryFields(colDataEntryFields(TheNextTextBoxNumber).Tag).dbType <> FieldTypes.Antibiotic Or AntibioticDownRight = "RIGHT" Then
                        vOK = True
                    Else
                        If SkipNonTestedAntibiotics Then
                            If cmbAntibioticPanels.SelectedIndex = 0 Then
                                ' JJ is the drug number for this box. For example, with the first
                                ' antibiotic at box 20, box 23 gives drug 4. A nonzero panel entry
                                ' means the drug is in the current panel, and only then does focus
                                ' stop there.
                                JJ = TheNextTextBoxNumber - m_FirstAntibioticTextBoxNumber + 1
                                If m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ) Then
                                    vOK = True
                                End If
                            Else
                                Call FindFirstAntibioticInPanelSequence(TheAntibioticNumber, vOK, TheNextTextBoxNumber, vFirstAntibioticInSequence)
                            End If
                        Else
                            'if didn't move down, always move down
                            If DataEntryFields(colDataEntryFields(TheNextTextBoxNumber).Tag).dbType = FieldTypes.Antibiotic And DataEntryFields(ActiveControl.Tag).dbType = FieldTypes.Antibiotic Then
                                'if antibiotics, move down only one. 
                                If colDataEntryFields(TheNextTextBoxNumber).Left = PixelsToTwipsX(ActiveControl.Left) Then
                                    vOK = True
                                End If
                            Else
                                vOK = True
                            End If

                        End If
                    End If
                End If

                ' A full circle back to the starting box ends the loop, so a form with nothing
                ' selectable cannot loop forever.
                If TheNextTextBoxNumber = FirstTextBoxNumber Then
                    'everything is empty
                    vOK = True
                End If

            Else
                ' This branch handles an antibiotic candidate while a selective panel is chosen.
                ' The move follows panel positions rather than collection order.
                If SkipNonTestedAntibiotics Then

                    ThisAntibioticNumber = m_CurrentTextBoxNumber - m_FirstAntibioticTextBoxNumber + 1
                    ' This is the current drug's position in the panel sequence; the loop then
                    ' looks for the drug at the next position.
                    ThisAntibioticPosition = m_DataEntryDrugPanels(m_CurrentPanelNumber, ThisAntibioticNumber)

                    For JJ = 1 To UBound(m_DataEntryDrugs)
                        If m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ) = ThisAntibioticPosition + 1 Then
                            ' The loop stops at the first drug holding position + 1, even if its
                            ' box is hidden or disabled. In that case AntibioticFound stays False
                            ' and the nearest-gap search below runs.
                            If txtAntibiotics(JJ - 1).Visible AndAlso txtAntibiotics(JJ - 1).Enabled = True Then
                                AntibioticFound = True
                                ClosestAntibioticNumber = JJ
                            End If
                            Exit For
                        End If
                    Next

                    If Not AntibioticFound Then

                        If TheNextTextBoxNumber < colDataEntryFields.Count Then

                            'find closest antibiotic
                            For JJ = 1 To UBound(m_DataEntryDrugs)
                                If txtAntibiotics(JJ - 1).Visible AndAlso txtAntibiotics(JJ - 1).Enabled = True Then
                                    ' Picks the visible, enabled drug with the smallest positive
                                    ' position gap. For example, from position 3 with drugs at 6
                                    ' and 9, the gaps are 3 and 6, so the drug at 6 wins.
                                    ' ShortestAntibioticDist = 0 means nothing has been found yet.
                                    NextAntibioticPosition = m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ) - ThisAntibioticPosition
                                    If NextAntibioticPosition > 0 And (NextAntibioticPosition < ShortestAntibioticDist Or ShortestAntibioticDist = 0) Then
                                        ShortestAntibioticDist = NextAntibioticPosition
                                        TheNextLoopNumber = JJ
                                    End If
                                End If
                            Next

                            'closest antibiotic was found
                            If ShortestAntibioticDist <> 0 Then
                                AntibioticFound = True
                                ClosestAntibioticNumber = TheNextLoopNumber
                                vFirstAntibioticInSequence = True
                                TheAntibioticNumber = ClosestAntibioticNumber   'Added to refer to the closest antibiotic
                            Else
                                AntibioticFound = False
                                vFirstAntibioticInSequence = False
                                ' No later antibiotic in the panel, so focus leaves the block for
                                ' the box right after the last antibiotic. It wraps to 1 when that
                                ' box is past the end of the collection.
                                TheNextTextBoxNumber = m_FirstAntibioticTextBoxNumber + UBound(m_DataEntryDrugs)
                                If TheNextTextBoxNumber > colDataEntryFields.Count Then
                                    TheNextTextBoxNumber = 1
                                End If
                            End If

                            vOK = True
                        Else
                            AntibioticFound = False
                            vFirstAntibioticInSequence = False
                            ' When the walk is already at the last box, vOK stays False, and the
                            ' next pass continues from the box after the antibiotic block.
                            TheNextTextBoxNumber = m_FirstAntibioticTextBoxNumber + UBound(m_DataEntryDrugs)
                            If TheNextTextBoxNumber > colDataEntryFields.Count Then
                                TheNextTextBoxNumber = 1
                            End If
                        End If
                    Else
                        vFirstAntibioticInSequence = True
                        TheAntibioticNumber = ClosestAntibioticNumber
                        vOK = True
                    End If

                Else
                    'move down "rectangle" (go to the next antibiotic in sequence for the same row).            
                    'if the next one is not present, move to first txtreistance (for the next row).            

                    If TheNextTextBoxNumber < colDataEntryFields.Count Then
                        TheNextTextBoxNumber = TheNextTextBoxNumber + 1
                    Else
                        TheNextTextBoxNumber = 1
                    End If

                    ThisAntibioticNumber = m_CurrentTextBoxNumber - m_FirstAntibioticTextBoxNumber + 1

                    TheAntibioticNumber = 0
                    ' RIGHT steps one place in the sequence and any other direction steps four.
                    ' For example, a drug at position 2 moves to position 3 on RIGHT and to
                    ' position 6 on DOWN.
                    If AntibioticDownRight = "RIGHT" Then
                        OnlySameGroup = 1
                    Else
                        OnlySameGroup = 4
                    End If

                    'Antibiotic groups are not used anymore - only PanelCode is applicable
                    For JJ = 1 To UBound(m_DataEntryDrugs) - 1
                        If m_DrugNumberInPanelSequence(m_DataEntryDrugs(ThisAntibioticNumber).TestMethod, JJ) = ThisAntibioticNumber Then
                            If JJ + OnlySameGroup <= UBound(m_DataEntryDrugs) Then
                                TheAntibioticNumber = m_DrugNumberInPanelSequence(m_DataEntryDrugs(ThisAntibioticNumber).TestMethod, JJ + OnlySameGroup)
                                ' A sequence slot can hold 0. In that case no antibiotic is
                                ' targeted, and the exit below is used instead.
                                vFirstAntibioticInSequence = TheAntibioticNumber > 0
                            Else
                                TheAntibioticNumber = 0
                            End If
                            Exit For
                        End If
                    Next

                    ' Past the end of the sequence, focus jumps to the first box after the
                    ' antibiotic block, wrapping to 1.
                    If TheAntibioticNumber = 0 Then
                        TheNextTextBoxNumber = m_FirstAntibioticTextBoxNumber + UBound(m_DataEntryDrugs)
                        If TheNextTextBoxNumber > colDataEntryFields.Count Then
                            TheNextTextBoxNumber = 1
                        End If
                        vFirstAntibioticInSequence = False
                    End If

                    vOK = True

                End If

            End If


            If vOK Then Exit Do

        Loop

        ' TheAntibioticNumber is a 1-based drug number, hence the -1 for the zero-based
        ' txtAntibiotics array.
        If vFirstAntibioticInSequence Then
            txtAntibiotics(TheAntibioticNumber - 1).Select()
        Else
            colDataEntryFields(TheNextTextBoxNumber).Select()
        End If

        ' Called only after the new box has focus, so it works from the new position.
        Call AdjustDataEntryPosition()

        Exit Sub

' Any runtime error while navigating is reported through errMsg and the routine returns, possibly
' before focus was moved.
ErrHandler:
        '    User received error: 1004.
        'Problem has occurred when trying to find the next text box:
        Dim DE_ErrMsg As String
        DE_ErrMsg = Err.Description
        errMsg(Err, "TextBoxMoveDownOrRight", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    '==============================================================================================
    'find first antibiotic  in panel sequence
    Private Sub FindFirstAntibioticInPanelSequence(ByRef TheAntibioticNumber As Integer, ByRef IfFoundTextBox As Boolean, ByRef TheNextTextBoxNumber As Integer, ByRef IfSetFocusToAntibioticBox As Boolean)
        ' Reports through ByRef. On success it sets the flags and TheAntibioticNumber and leaves
        ' TheNextTextBoxNumber alone. On failure it only advances TheNextTextBoxNumber, with
        ' wraparound, so the caller's loop keeps going.
        Dim JJ As Integer
        Dim ClosestAntibioticPosition As Integer
        Dim ClosestAntibioticNumber As Integer
        Dim ShortestAntibioticDist As Integer
        'find first antibiotic in the sequence
        ClosestAntibioticPosition = UBound(m_DataEntryDrugs)
        ClosestAntibioticNumber = 0
        ShortestAntibioticDist = 0

        For JJ = 1 To UBound(m_DataEntryDrugs)
            ' For example, with positions drug1 = 0, drug2 = 3, drug3 = 1 (hidden) and drug4 = 2,
            ' drug2 is taken and then replaced by drug4. Drug4 is returned.
            If m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ) < ClosestAntibioticPosition And m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ) > 0 Then
                If txtAntibiotics(JJ - 1).Visible AndAlso txtAntibiotics(JJ - 1).Enabled = True Then
                    ClosestAntibioticNumber = JJ
                    ClosestAntibioticPosition = m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ)
                    ' Position 1 is the lowest possible, so the search can stop early.
                    If ClosestAntibioticPosition = 1 Then
                        Exit For
                    End If
                End If
            End If
        Next

        'if first antibiotic was not found, search for the first visible antibiotic
        If ClosestAntibioticNumber = 0 Then
            ' If no panel member is usable, the first visible, enabled antibiotic in file order is
            ' used instead.
            For JJ = 1 To UBound(m_DataEntryDrugs)
                If txtAntibiotics(JJ - 1).Visible AndAlso txtAntibiotics(JJ - 1).Enabled = True Then
                    ClosestAntibioticNumber = JJ
                    ' ShortestAntibioticDist serves only as a found flag here; -1 means a drug was
                    ' chosen.
                    ShortestAntibioticDist = -1
                    Exit For
                End If
            Next
        Else
            ShortestAntibioticDist = -1
        End If

        ' Zero means no antibiotic box is usable at all, so the caller moves past the current box.
        If ShortestAntibioticDist = 0 Then
            If TheNextTextBoxNumber < colDataEntryFields.Count Then
                TheNextTextBoxNumber = TheNextTextBoxNumber + 1
            Else
                TheNextTextBoxNumber = 1
            End If
        Else
            IfSetFocusToAntibioticBox = True
            TheAntibioticNumber = ClosestAntibioticNumber
            IfFoundTextBox = True
        End If

    End Sub
    '==============================================================================================
    'move the cursor up text boxes in the data entry sequence
    'if the text box is an antibiotic one, move the cursor to the first antibiotic in the test menthod sequence
    Private Sub TextBoxMoveUpOrLeft(ByRef AntibioticUpLeft As String, ByRef CheckEditMode As Boolean)
        ' Mirrors the downward walk in reverse. Unlike it, this loop also stops when it returns to
        ' the starting box, and focus then stays on that box.
        Dim vOK As Boolean
        Dim vLastAntibioticInSequence As Boolean
        Dim ClosestAntibioticNumber As Integer
        On Error GoTo ErrHandler
        Dim TheNumber As Integer
        Dim TheNextTextBoxNumber As Integer
        Dim FirstTextBoxNumber As Integer
        TheNextTextBoxNumber = m_CurrentTextBoxNumber
        FirstTextBoxNumber = TheNextTextBoxNumber
        Do
            ' Select Case tests the current candidate's field type. On the first pass the
            ' candidate is the focused box itself.
            TheNumber = CInt(colDataEntryFields.Item(TheNextTextBoxNumber).Tag)
            Select Case DataEntryFields(TheNumber).dbType
                Case Is <> FieldTypes.Antibiotic
                    vOK = False
                    'if the previous one is Antibiotic, it needs to find the last visible Antibiotic in the prevous line
                    If TheNextTextBoxNumber = m_FirstAntibioticTextBoxNumber + UBound(m_DataEntryDrugs) Then
                        Call GetLastVisibleAntibiotic(ClosestAntibioticNumber, vOK, TheNextTextBoxNumber, vLastAntibioticInSequence)
                    Else
                        If TheNextTextBoxNumber > 1 Then
                            TheNextTextBoxNumber = TheNextTextBoxNumber - 1
                        Else
                            ' Moving back from box 1 wraps to the last box. If that box is an
                            ' antibiotic, the panel's last antibiotic is chosen rather than the
                            ' raw last box.
                            TheNextTextBoxNumber = colDataEntryFields.Count
                            If DataEntryFields(CInt(colDataEntryFields(TheNextTextBoxNumber).Tag)).dbType = FieldTypes.Antibiotic Then
                                Call GetLastVisibleAntibiotic(ClosestAntibioticNumber, vOK, TheNextTextBoxNumber, vLastAntibioticInSequence)
                            End If
                        End If
                        If colDataEntryFields(TheNextTextBoxNumber).Visible And colDataEntryFields(TheNextTextBoxNumber).Enabled Then
                            ' Non-antibiotic boxes are accepted directly. Under LEFT, reaching an
                            ' antibiotic redirects to the last visible one in the panel.
                            If DataEntryFields(CInt(colDataEntryFields(TheNextTextBoxNumber).Tag)).dbType <> FieldTypes.Antibiotic Or AntibioticUpLeft = "LEFT" Then
                                If DataEntryFields(CInt(colDataEntryFields(TheNextTextBoxNumber).Tag)).dbType = FieldTypes.Antibiotic Then
                                    Call GetLastVisibleAntibiotic(ClosestAntibioticNumber, vOK, TheNextTextBoxNumber, vLastAntibioticInSequence)
                                End If
                                vOK = True
                            Else
                                If DataEntryFields(CInt(colDataEntryFields(TheNextTextBoxNumber).Tag)).dbType = FieldTypes.Antibiotic And DataEntryFields(ActiveControl.Tag).dbType = FieldTypes.Antibiotic Then
                                    ' Moving up between antibiotics stops only at a box in the
                                    ' same column, the same test the downward walk uses.
                                    If colDataEntryFields(TheNextTextBoxNumber).Left = PixelsToTwipsX(ActiveControl.Left) Then
                                        vOK = True
                                    End If
                                Else
                                    'If it is not an antibiotic or the upper antibiotic is hidden, move to last antibiotic.
                                    Call GetLastVisibleAntibiotic(ClosestAntibioticNumber, vOK, TheNextTextBoxNumber, vLastAntibioticInSequence)
                                    vOK = True
                                End If
                            End If
                        End If
                    End If
                Case Else
                    'miscellaneous antibiotic
                    If AntibioticUpLeft = "LEFT" Then
                        'get the next visible antibiotic number starting from the current antibiotic number
                        Call GetPreviousAntibioticNumber(AntibioticUpLeft, ClosestAntibioticNumber, TheNextTextBoxNumber, vOK, vLastAntibioticInSequence)
                    Else
                        If colDataEntryFields(TheNextTextBoxNumber).Visible And colDataEntryFields(TheNextTextBoxNumber).Enabled Then
                            If DataEntryFields(CInt(colDataEntryFields(TheNextTextBoxNumber).Tag)).dbType = FieldTypes.Antibiotic And DataEntryFields(ActiveControl.Tag).dbType = FieldTypes.Antibiotic Then
                                ' Converts the field number in the Tag to its box number and then
                                ' to a 1-based drug number. For example, box 25 with the first
                                ' antibiotic at 20 gives drug 6.
                                ClosestAntibioticNumber = m_FieldTextBoxNumber(Val(colDataEntryFields(TheNextTextBoxNumber).Tag)) - m_FirstAntibioticTextBoxNumber + 1
                                'find previous visible antibiotic from the current one.
                                Call GetPreviousAntibioticNumber(AntibioticUpLeft, ClosestAntibioticNumber, TheNextTextBoxNumber, vOK, vLastAntibioticInSequence)
                            Else
                                ' When the focused control is not an antibiotic, the walk stops on
                                ' this antibiotic box as a plain collection box.
                                vLastAntibioticInSequence = False
                                vOK = True
                            End If
                        Else
                            ' A hidden or disabled antibiotic box redirects to the last visible
                            ' antibiotic.
                            Call GetLastVisibleAntibiotic(ClosestAntibioticNumber, vOK, TheNextTextBoxNumber, vLastAntibioticInSequence)
                        End If
                    End If
            End Select


            If vOK Then Exit Do

            ' Stops after a full circle, so the starting box gets focus again.
            If TheNextTextBoxNumber = FirstTextBoxNumber Then Exit Do
        Loop

        If vLastAntibioticInSequence Then
            ' ClosestAntibioticNumber is a 1-based drug number; txtAntibiotics is zero-based.
            txtAntibiotics(ClosestAntibioticNumber - 1).Select()
        Else
            colDataEntryFields(TheNextTextBoxNumber).Select()
        End If

        Call AdjustDataEntryPosition()

        Exit Sub

ErrHandler:
        errMsg(Err, "TextBoxMoveUpOrLeft", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    '==============================================================================================
    'find the last visible Antibiotic Textbox in panel sequence.
    Private Sub GetLastVisibleAntibiotic(ByRef TheAntibioticNumber As Integer, ByRef IfFoundTextBox As Boolean, ByRef TheNextTextBoxNumber As Integer, ByRef IfSetFocusToAntibioticBox As Boolean)
        ' IfFoundTextBox is always set True, so every call ends the caller's loop. When no visible
        ' antibiotic exists, TheNextTextBoxNumber is unchanged and IfSetFocusToAntibioticBox keeps
        ' the caller's value.
        Dim JJ As Integer
        Dim ClosestAntibioticNumber As Integer
        Dim ShortestAntibioticDist As Integer

        ShortestAntibioticDist = 0
        ClosestAntibioticNumber = 0

        'Search backwards starting with the last antibiotic number, the first visible assigned to the current panel
        'text box is considered the closest one
        If m_CurrentPanelNumber = 0 Then    'Selective panel is not used; antibiotics are displayed in the order listed in TESTMENU file
            ' Panel 0 means no selective panel, so the last visible drug in file order is chosen.
            ' Only Visible is checked here, not Enabled.
            For JJ = UBound(m_DataEntryDrugs) To 1 Step -1
                If txtAntibiotics(JJ - 1).Visible Then
                    ' The panel-0 entry for that drug is kept as the found marker. If that entry
                    ' is 0, the file-order fallback below runs and selects the same drug.
                    ShortestAntibioticDist = m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ)
                    ClosestAntibioticNumber = JJ
                    Exit For
                End If
            Next
        Else    'Selective panel is defined for a current test method
            For JJ = UBound(m_DataEntryDrugs) To 1 Step -1
                ' Keeps the visible drug with the highest panel position. For example, visible
                ' drugs at positions 2, 5 and 3 give the drug at 5.
                If m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ) > ShortestAntibioticDist And txtAntibiotics(JJ - 1).Visible Then
                    ShortestAntibioticDist = m_DataEntryDrugPanels(m_CurrentPanelNumber, JJ)
                    ClosestAntibioticNumber = JJ
                    ' A position equal to the drug count is the highest possible, so the search
                    ' stops early.
                    If ShortestAntibioticDist = UBound(m_DataEntryDrugs) Then
                        Exit For
                    End If
                End If
            Next
        End If

        If ShortestAntibioticDist = 0 Then
            If UBound(m_DataEntryDrugs) > 0 Then
                'Failed to find between the difference between available antibiotics - just take the last one in the TESTMENU file
                For JJ = UBound(m_DataEntryDrugs) To 1 Step -1
                    If txtAntibiotics(JJ - 1).Visible Then
                        ShortestAntibioticDist = JJ
                        Exit For
                    End If
                Next
                If ShortestAntibioticDist > 0 Then
                    ' JJ still holds the drug at which the backward loop exited, which is the last
                    ' visible antibiotic in file order.
                    TheAntibioticNumber = JJ
                    IfSetFocusToAntibioticBox = True
                Else
                    TheNextTextBoxNumber = TheNextTextBoxNumber
                End If
            Else
                TheNextTextBoxNumber = TheNextTextBoxNumber
            End If
        Else
            TheAntibioticNumber = ClosestAntibioticNumber
            IfSetFocusToAntibioticBox = True
        End If

        IfFoundTextBox = True

    End Sub

End Class
End Namespace
