' Lets the user build the laboratory's local antibiotic list from the reference antibiotic table,
' edit it and print its breakpoints. LoadGlobalBreakpoints fills 1-based parallel arrays and the
' source list lstCalnevioAbxList from AntibioticsTable for the chosen guideline. CreateSearchView
' copies that list into a filterable grid, and AddAntibioticToList turns the grid's current row
' into a new LabDrugs entry. LabDrugs, DrugPanels, DrugPanelsSelective, ProfileDrugs,
' ConfigFileSpeciesSpecificBreakpoints and both expert-rule arrays refer to a drug by its 1-based
' LabDrugs position, and local list item i shows LabDrugs(i + 1). Every add, remove or move must
' therefore update all of them together. When the form closes, the first drug's guideline and test
' method become the laboratory defaults.
Imports System.Drawing.Printing

Imports TorroTec
Imports TorroTec.TorroTec_Resources

Namespace CALNEVIO
''' <summary>
''' Derives from FormTemplate; the ApplyTranslations override below sets every caption from
''' Resources, and all other behaviour comes from the event handlers in this class.
''' </summary>
Friend Class frmAbxList
    Inherits FormTemplate

    '**********  Table of drug codes and names from the current CALNEVIO database  **********
    'Start at one to avoid confusion with null values in the arrays
    Dim m_CalnevioListNcclsNum() As Integer 'Index of CALNEVIO drugs corresponding to NCCLS drug numbers
    ''' <summary>
    ''' Dimensions are (source position, method, bound). Method 0 holds disk values and method 1 MIC
    ''' values; bound 0 is the low breakpoint and bound 1 the high. LoadGlobalBreakpoints re-creates
    ''' the array with size (row count, 1, 1) on every call, so this one-element starting value only
    ''' lasts until the form loads.
    ''' </summary>
    Dim m_CalnevioListBreakpoints(,,) As Single = New Single(,,) {{{0}}} 'Disk diffusion and MIC breakpoints
    ''' <summary>
    ''' Parallel arrays indexed by the same 1-based position as Item2 of the lstCalnevioAbxList
    ''' entries; position 0 is unused.
    ''' </summary>
    Dim m_CalnevioListDrugCode() As String 'CALNEVIO codes of the drugs
    Dim m_CalnevioListDrugCodeCalnevio4() As String 'CALNEVIO version 4 code for the drug
    Dim m_CalnevioListDrugCodeUser() As String 'User's code for the drug
    ''' <summary>
    ''' The potency is used in the complete names and codes and as the POTENCY value in the
    ''' display-code filter, but it is stored as DiskPotency only for disk drugs.
    ''' </summary>
    Dim m_CalnevioListDrugPotency() As String 'Disk diffusion drug potency
    ''' <summary>
    ''' AddAntibioticToList copies this into LabDrugs().DrugClass for reference drugs; user-defined
    ''' drugs keep the empty class set at the start of that method.
    ''' </summary>
    Dim m_CalnevioListDrugClass() As String ' Antibiotic class
    ''' <summary>
    ''' Backing table of the search grid, with untyped (string) columns code and desc.
    ''' CreateSearchView adds the columns on its first call and clears and refills the rows on later
    ''' calls, so the grid stays bound to this one table.
    ''' </summary>
    Private AbxDataTable As New DataTable

    ''' <summary>
    ''' Overrides the FormTemplate member and sets each label, button, frame and the form title from
    ''' the Resources strings, so the captions follow the current interface language.
    ''' </summary>
    Protected Overrides Sub ApplyTranslations()
        PrintBreakpointsButton.Text = Resources.Print1
        LocalAbxListFrame.Text = Resources.LocalAntibioticlist
        EditAntibioticButton.Text = Resources.Edit2
        MoveUpButton.Text = Resources.MoveUp1
        MoveDownButton.Text = Resources.MoveDown1
        NumberOfAntibioticsLabel.Text = Resources.NumberOfAntibiotics
        AbxNameLabel.Text = Resources.AntibioticName
        AbxCodeLabel.Text = Resources.Code
        AbxSourceListFrame.Text = Resources.CALNEVIOAntibioticList
        DiskOptionRadioButton.Text = Resources.Disk1
        MicOptionRadioButton.Text = Resources.MIC1
        EtestOptionRadioButton.Text = Resources.Etest1
        AntibioticSearchLabel.Text = Resources.Search1
        GuidelinesLabel.Text = Resources.Guidelines1
        TestMethodLabel.Text = Resources.TestMethod1
        OkButton.Text = Resources.OK1
        BreakpointsButton.Text = Resources.Breakpoints1
        PanelsButton.Text = Resources.Panels1
        ProfilesButton.Text = Resources.Profiles1
        ExpertRulesButton.Text = Resources.ExpertRules
        IncidateTheGuidelinesLabel.Text = Resources.IndicateTheGuidelinesTheTestMethodAndTheAntibioticName
        NumberOneAbbreviationLabel.Text = Resources.Txt1
        NumberTwoAbbreviationLabel.Text = Resources.Txt2
        NumberThreeAbbreviationLabel.Text = Resources.Txt3
        DefineAbxPanelsForDataEntryLabel.Text = Resources.DefineAntibioticPanelsforDataEntryAndAntibioticProfilesforDataAnalysis
        PrintAndReivewTheAbxLabel.Text = Resources.PrintAndReviewTheAntibioticBreakpoints
        ChooseTheAbxLabel.Text = Resources.ChooseTheAntibioticsWhichYouTestInYourLaboratory
        Text = Resources.AntibioticConfiguration

    End Sub

    ''' <summary>
    ''' Builds a new LabDrugs entry from the grid's current row, the guideline in the combo and the
    ''' checked test method. It grows every per-drug array by one, copies default and
    ''' species-specific breakpoints and appends the matching line to the local list. The method
    ''' changes nothing when no row is current, when the user cancels the user-defined dialog, when
    ''' no free user code remains, or when the new complete display code is already in the local
    ''' list.
    ''' </summary>
    Private Sub AddAntibioticToList()

        Dim DrugTest As Drug.TestCodes
        Dim DrugNumber, ListIndex, DrugCheckCode As Integer
        Dim AbxDesiredNumericCodeCalnevio4 As String
        AbxDesiredNumericCodeCalnevio4 = String.Empty
        Dim CalnevioAbxCode, AbxDesiredCodeUser, DesiredName As String
        CalnevioAbxCode = String.Empty
        AbxDesiredCodeUser = String.Empty
        DesiredName = String.Empty
        Dim DrugNoToAdd As Integer
        Dim AbxDesiredName, DrugNameCompleteEnglish As String
        Dim DrugCodeComplete, DesiredNameComplete, DrugPotency As String
        DrugCodeComplete = String.Empty
        DesiredNameComplete = String.Empty
        DrugPotency = String.Empty
        Dim AbxDesiredCodeComplete As String
        Dim LastRowOnList As Integer
        Dim CheckForDuplicates As Boolean
        Dim UserDefinedNumber As Integer
        Dim DrugClass, DrugGuideline, TestAbxSelection As String
        DrugClass = String.Empty
        DrugGuideline = String.Empty
        TestAbxSelection = String.Empty
        Dim TestAbx, EnglishAbxSelection, LocalAbxDisplay As String

        ' txtAntibioticSearch_KeyUp and CreateSearchView both clear CurrentCell, so after a filter
        ' or a rebuild the user must pick a row before anything is added.
        If SearchableDataGridView.CurrentRow Is Nothing OrElse SearchableDataGridView.CurrentRow.Index < 0 Then
            Exit Sub
        End If
        ' The remove button is enabled before the checks below, so it stays enabled even when the
        ' add is then abandoned; RemoveAntibioticFromList disables it again when the list becomes
        ' empty.
        cmdMoveLeft.Enabled = True

        'Only one of the three test method option buttons can be selected at a
        'time, which means that only 1 condition can be TRUE in each If-Then-Else
        'statement below
        If DiskOptionRadioButton.Checked Then
            DrugTest = Drug.TestCodes.Disk
        ElseIf MicOptionRadioButton.Checked Then
            DrugTest = Drug.TestCodes.MIC
        ElseIf EtestOptionRadioButton.Checked Then
            DrugTest = Drug.TestCodes.Etest
        End If
        Dim selectedGuidelinesText As String
        selectedGuidelinesText = cmbAbxGuidelinesText.Text
        ' The returned guideline code is stored as DrugGuideline. Further down it is used as a
        ' column name in the AntibioticsTable row filter and compared with
        ' BreakpointReferences().GuidelinesCode, so it must match both.
        DrugGuideline = Drug.GetGuidelines(selectedGuidelinesText)


        Dim CalnevioListPosition As Integer

        Dim selItem As Tuple(Of String, Integer)
        ' Fetch the code

        CalnevioListPosition = lstCalnevioAbxList.FindString(SearchableDataGridView.CurrentRow.Cells(1).Value.ToString)
        ' FindString returns the first item whose display text begins with the grid text, compared
        ' without regard to case. When potencies are hidden, the grid shows only the name before
        ' "(", and this picks the first entry with that name. That is the same entry whose Item2
        ' CreateSearchView stored for the row.
        lstCalnevioAbxList.SelectedIndex = CalnevioListPosition

        ' Item2 of the tuple is the source position, and position -1 marks the user-defined entry
        ' that LoadGlobalBreakpoints adds first.
        selItem = CType(lstCalnevioAbxList.SelectedItem, Tuple(Of String, Integer))
        ' Position in the m_CalnevioList arrays, or -1 for the user-defined entry.
        DrugCheckCode = selItem.Item2
        Dim TempAbxSelection As String = SearchableDataGridView.CurrentRow.Cells(1).Value.ToString
        If Not String.IsNullOrEmpty(TempAbxSelection) Then
            ' Cuts the text at the first "(" and also drops the character just before it, so "Name
            ' (x)" becomes "Name". A "(" at index 0 leaves the text unchanged.
            If TempAbxSelection.IndexOf("(") > 0 Then
                TempAbxSelection = TempAbxSelection.Substring(0, TempAbxSelection.IndexOf("(") - 1)
            End If
        End If


        If DrugCheckCode = -1 Then
            'This the User-defined option in the New Drug Selection
            'List
            DrugNoToAdd = -1
            ' Tries the codes X_1 to X_9, then X10 to X99, and keeps the first one that no
            ' LabDrugs entry uses. For example, with X_1 and X_2 taken the loop ends with X_3.
            ' Reaching 100 shows the limit message and abandons the add.
            UserDefinedNumber = 1
            Do
                Select Case UserDefinedNumber
                    Case Is < 10
                        CalnevioAbxCode = "X_" & UserDefinedNumber
                    Case 10 To 99
                        CalnevioAbxCode = "X" & UserDefinedNumber
                    Case Else
                        MsgBox(Resources.YouHaveExceededTheMaximumNumberOfUserDefinedDrugs, vbOKOnly)
                        Exit Sub
                End Select
                'Start at 1 to avoid checking the null list item 0
                CheckForDuplicates = False
                ' UBound(LabDrugs) is the number of configured drugs because element 0 is unused;
                ' an empty list has upper bound 0 and skips the scan.
                For DrugNumber = 1 To UBound(LabDrugs)
                    If CalnevioAbxCode = LabDrugs(DrugNumber).DrugCode Then
                        CheckForDuplicates = True
                        Exit For
                    End If
                Next
                If CheckForDuplicates = False Then
                    Exit Do
                End If
                UserDefinedNumber = UserDefinedNumber + 1
            Loop
            'Open the user-defined antibiotic form so that it will know to add
            'this antibiotic to the list
            Using f As New frmUserDefinedAntibiotic
                ' The dialog is primed with the free code, an empty name and potency, and the
                ' chosen test method. After it closes, the code below reads the entered name and
                ' potency from DesiredName and DrugPotency as filled by RetrieveFormOptions.
                f.EditAntibiotic(CalnevioAbxCode, DesiredName, DrugPotency, DrugTest)
                FormHelper.ShowModalChild(Me, f, False, FormStartPosition.CenterParent)
                f.RetrieveFormOptions(DesiredName, DrugPotency)
            End Using
            ' A user-defined drug uses the same text for its English name and its local name.
            AbxDesiredName = DesiredName
            'If the user cancels the user-defined antibiotic, RetrieveFormOptions
            'will return a blank string
            If DesiredName = String.Empty Then
                Exit Sub
            End If
            'A CALNEVIO antibiotic was selected
        Else
            ' DrugNoToAdd takes the ABX_NUMBER value read by LoadGlobalBreakpoints and ends up as
            ' OldNcclsNumber.
            DrugNoToAdd = m_CalnevioListNcclsNum(DrugCheckCode)
            CalnevioAbxCode = m_CalnevioListDrugCode(DrugCheckCode)
            AbxDesiredCodeUser = m_CalnevioListDrugCodeUser(DrugCheckCode)
            AbxDesiredNumericCodeCalnevio4 = m_CalnevioListDrugCodeCalnevio4(DrugCheckCode)
            ' The English list is read by index, not through Item2. Position p sits at index p - 1
            ' only as long as that list keeps the order in which LoadGlobalBreakpoints added its
            ' items.
            EnglishAbxSelection = lstCalnevioAbxListEnglish.Items.Item(DrugCheckCode - 1).ToString
            AbxDesiredName = StripParenth(EnglishAbxSelection)           'Antibiotic's name in English
            DesiredName = StripParenth(TempAbxSelection)        'Antibiotic's name at the user's site
            DrugPotency = m_CalnevioListDrugPotency(DrugCheckCode)    'Disk diffusion drug potency
            DrugClass = m_CalnevioListDrugClass(DrugCheckCode)
        End If


        ' When the chosen code system has no code for this drug, the CALNEVIO code is shown instead.
        If AbxDesiredCodeUser = String.Empty Then
            ' User-defined drugs never set AbxDesiredCodeUser, so they always take this branch and
            ' show their X code.
            AbxDesiredCodeUser = CalnevioAbxCode
        End If

        'Store full names in English and the local vernacular (text form)
        DrugNameCompleteEnglish = MakeDrugNameComplete(AbxDesiredName, DrugGuideline, DrugTest, DrugPotency)
        DesiredNameComplete = MakeDrugNameComplete(DesiredName, DrugGuideline, DrugTest, DrugPotency)
        'Store full names as code numbers
        DrugCodeComplete = MakeDrugCodeComplete(CalnevioAbxCode, DrugGuideline, DrugTest, DrugPotency, True)
        AbxDesiredCodeComplete = MakeDrugCodeComplete(AbxDesiredCodeUser, DrugGuideline, DrugTest, DrugPotency, False)

        'Don't add the new antibiotic to the list if it is already in it
        CheckForDuplicates = False
        ' Each local list line is cut at its first tab and trimmed, which leaves the padded
        ' DrugCodeCompleteDisplay written by this method and by frmAbxList_Load. List item
        ' DrugNumber - 1 is read for each LabDrugs position, so the list and LabDrugs must hold
        ' the same number of entries.
        For DrugNumber = 1 To UBound(LabDrugs)
            TestAbx = lstLocalAbxList.Items.Item(DrugNumber - 1).ToString.Trim

            TestAbxSelection = (Strings.Left(TestAbx, InStr(TestAbx, vbTab, CompareMethod.Binary) - 1)).Trim
            If AbxDesiredCodeComplete = TestAbxSelection Then
                CheckForDuplicates = True
                Exit For
            ElseIf AbxDesiredCodeComplete = TestAbxSelection.Replace(".", "_") Then
                CheckForDuplicates = True
                Exit For
            End If
        Next
        If CheckForDuplicates Then
            MsgBox(DesiredNameComplete & vbCr & vbCr & Resources.ThisAntibioticHasAlreadyBeenSelected, vbOKOnly) 'This antibiotic has already been selected
            Exit Sub
        End If
        ' The new drug takes position count + 1; with 3 drugs it becomes LabDrugs(4). ReDim
        ' Preserve can only change the last dimension, so DrugPanels and DrugPanelsSelective keep
        ' panel rows 0 to 20, ProfileDrugs keeps profile rows 0 to 30, and only the drug dimension
        ' grows.
        LastRowOnList = UBound(LabDrugs) + 1
        'Add a slot to hold the new antibiotic at the end of the existing array
        ReDim Preserve LabDrugs(LastRowOnList)
        'Add a slot to the two-dimensional drug panels array
        ReDim Preserve DrugPanels(20, LastRowOnList)
        'Add a slot to the two-dimensional Selective Reporting panels array
        ReDim Preserve DrugPanelsSelective(20, LastRowOnList)
        'Keep the size of the ExpertRulesAbxPanels array
        ReDim Preserve ExpertRulesAbxPanels(20)
        'Add a slot to the two-dimensional profiles array
        ReDim Preserve ProfileDrugs(30, LastRowOnList)
        'Add the new antibiotic to the LabDrug structure
        With LabDrugs(UBound(LabDrugs))
            'Initialize all variables to default values
            .Initialize()
            ' Initialize runs first so that any field not set below keeps its default.
            ' DrugNameEnglish is left empty here; cmdEditAntibiotic_Click later fills it for
            ' edited drugs.
            .DrugNameEnglish = String.Empty
            .DrugName = DesiredName
            .DrugNameCompleteEnglish = DrugNameCompleteEnglish
            .DrugNameComplete = DesiredNameComplete
            .DrugCode = CalnevioAbxCode
            ' Finds the reference row of this code, guideline and potency to get the display code
            ' in the chosen code system. The guideline is used as a column name that must hold 1
            ' for the row to match. Guideline "Other" uses a filter that matches nothing, so its
            ' display code is the CALNEVIO code.
            Using view As New DataView(AntibioticsTable)
                If DrugGuideline = "Other" Then
                    view.RowFilter = "1 = 0"
                Else
                    ' Only the code is escaped. The guideline goes in as a bracketed column name
                    ' and must name a column of AntibioticsTable, otherwise setting RowFilter
                    ' throws. The potency is compared as a quoted literal.
                    view.RowFilter = String.Format("[CALNEVIO_ABX_CODE] = '{0}' AND [{1}] = 1 AND [POTENCY] = '{2}'",
                                               String_Ext.EscapeRowFilterTerm(CalnevioAbxCode.Trim),
                                               DrugGuideline,
                                               DrugPotency)
                End If
                ' When several rows match, the first in view order supplies the code. An
                ' AntibioticCodes value outside the cases below leaves DrugCodeDisplay as
                ' Initialize set it.
                If view.Count > 0 Then
                    Dim matchingLine As DataRowView = view(0)
                    Select Case CALNEVIO.AntibioticCodes
                        Case "CALNEVIO"
                            ' Code remains unchanged
                            .DrugCodeDisplay = .DrugCode
                        Case "WHO"
                            .DrugCodeDisplay = DatabaseHelper.NullSafeString(matchingLine("WHO_CODE"))
                        Case "DIN"
                            .DrugCodeDisplay = DatabaseHelper.NullSafeString(matchingLine("DIN_CODE"))
                        Case "JSC"
                            ' The JSC setting reads the JAC_CODE column, the same pairing
                            ' LoadGlobalBreakpoints uses for the user code.
                            .DrugCodeDisplay = DatabaseHelper.NullSafeString(matchingLine("JAC_CODE"))
                        Case "USER"
                            .DrugCodeDisplay = DatabaseHelper.NullSafeString(matchingLine("USER_CODE"))
                    End Select

                Else
                    'Return DrugCode for code not present in the CALNEVIO table
                    .DrugCodeDisplay = .DrugCode
                End If
            End Using
            .DrugCodeCalnevio4 = AbxDesiredNumericCodeCalnevio4
            .DrugCodeComplete = DrugCodeComplete
            ' This is the complete code in the user's code system. The local list shows it and the
            ' duplicate check compares against it.
            .DrugCodeCompleteDisplay = AbxDesiredCodeComplete
            .DrugGuideline = DrugGuideline
            ' Records the 1-based source position, or -1 for a user-defined drug.
            .WhoListPosition = DrugCheckCode
            .OldNcclsNumber = DrugNoToAdd
            .TestMethod = DrugTest
            If DrugCheckCode <> -1 Then
                ' The first index is the source position and the middle index comes from
                ' MIC(DrugTest) to pick one of the two method pairs. The values reflect the
                ' guideline passed to the latest LoadGlobalBreakpoints call, which is made on load
                ' and when focus leaves the guideline combo.
                .LowBreakpointDefault = m_CalnevioListBreakpoints(DrugCheckCode, MIC(DrugTest), 0)
                .HighBreakpointDefault = m_CalnevioListBreakpoints(DrugCheckCode, MIC(DrugTest), 1)
            End If
            ' The potency was already used above in the names, codes and filter, but it is stored
            ' only for disk drugs.
            If .TestMethod = Drug.TestCodes.Disk Then
                .DiskPotency = DrugPotency
            Else
                .DiskPotency = String.Empty
            End If
            .DrugClass = DatabaseHelper.NullSafeString(DrugClass)
        End With
        ' The species-specific lookup reads the new drug's guideline, complete code and test
        ' method from the last LabDrugs element, so it must run after that element is filled.
        ' User-defined drugs get none.
        If DrugCheckCode <> -1 Then
            Call AddSpeciesSpecificBreakpoints()
        End If
        'Display the new antibiotic on the Local Antibiotic List
        LocalAbxDisplay = Strings.Left(LabDrugs(UBound(LabDrugs)).DrugCodeCompleteDisplay & Space(15), 15) _
                                        & vbTab & LabDrugs(UBound(LabDrugs)).DrugName

        ' The line is the display code padded or cut to 15 characters, then a tab, then the local
        ' name. For example, an 8-character code gets 7 trailing spaces. The text before the tab
        ' is what the duplicate check reads back.
        lstLocalAbxList.Items.Add(LocalAbxDisplay)
        lstLocalAbxList.Refresh()

        'Select the new antibiotic
        With lstLocalAbxList
            ' Clears every other selection and selects only the new last item, because the move
            ' and remove handlers act on what is selected.
            For ListIndex = 0 To .Items.Count - 1
                If ListIndex <> .Items.Count - 1 Then
                    .SetSelected(ListIndex, False)
                Else
                    .SetSelected(ListIndex, True)
                End If
            Next
            .SelectedIndex = .Items.Count - 1
        End With
        ' UBound(LabDrugs) equals the drug count because element 0 is unused.
        NumberOfAntibioticsLabel.Text = Resources.NumberOfAntibiotics & " = " & UBound(LabDrugs)
    End Sub

    ''' <summary>
    ''' Finds the guideline variable for the new drug's guideline code through BreakpointReferences.
    ''' It then looks up SpeciesSpecificBreakpointLookup by that variable and the drug's complete
    ''' code, and appends one ConfigFileSpeciesSpecificBreakpoints element for each returned row
    ''' whose test method fits the drug. Each element is linked to the drug by its LabDrugs
    ''' position.
    ''' </summary>
    Private Sub AddSpeciesSpecificBreakpoints()
        'Purpose: This adds the species-specific breakpoints of the newly added
        '         antibiotic to the configuration

        Dim DrugNumber, SpecialBreakpointNum As Integer

        Dim DrugCodeCompleteForGuideline As String
        Dim referenceCode As String = String.Empty
        ' The first BreakpointReferences entry whose GuidelinesCode equals the drug's guideline
        ' supplies the key for the outer dictionary.
        For DrugNumber = 1 To UBound(BreakpointReferences)
            If LabDrugs(UBound(LabDrugs)).DrugGuideline = BreakpointReferences(DrugNumber).GuidelinesCode Then
                referenceCode = BreakpointReferences(DrugNumber).GuidelinesVariable
                Exit For
            End If
        Next
        DrugCodeCompleteForGuideline = LabDrugs(UBound(LabDrugs)).DrugCodeComplete
        'Determine test method
        If LabDrugs(UBound(LabDrugs)).TestMethod = Drug.TestCodes.Etest Then
            ' Mid used as a statement overwrites one character of the local copy, so for Etest
            ' drugs the sixth character of the lookup key becomes "M" while the stored
            ' DrugCodeComplete stays unchanged. Etest drugs then accept only rows whose TestMethod
            ' reads MIC.
            Mid(DrugCodeCompleteForGuideline, 6, 1) = "M"
        End If
        If SpeciesSpecificBreakpointLookup.ContainsKey(referenceCode) Then
            If SpeciesSpecificBreakpointLookup(referenceCode).ContainsKey(DrugCodeCompleteForGuideline) Then
                ' Rows are processed in the order GetSortedBreakpointList returns, which is also
                ' the order in which they are appended to the configuration.
                For Each row As DataRow In GetSortedBreakpointList(referenceCode, DrugCodeCompleteForGuideline)
                    Dim Host As String = DatabaseHelper.NullSafeString(row.Item("HOST"))
                    ' In a human laboratory, rows for any host other than Human are skipped.
                    If Laboratory.HumanLab AndAlso Host <> "Human" Then
                        Continue For
                    End If


                    Dim OrganismCode As String = DatabaseHelper.NullSafeString(row.Item("Org_Code"))
                    Dim TestMethod As String = DatabaseHelper.NullSafeString(row.Item("TestMethod"))
                    Dim SiteOfInfection As String = DatabaseHelper.NullSafeString(row.Item("Site_Inf"))
                    Dim breakpointType As String = DatabaseHelper.NullSafeString(row.Item("BREAKPOINT_TYPE"))
                    Dim intermediateRange As String = DatabaseHelper.NullSafeString(row.Item(CodeLookup.BreakpointColumns.IntermediateRange))
                    Dim sddRange As String = DatabaseHelper.NullSafeString(row.Item(CodeLookup.BreakpointColumns.SDD_Range))
                    Dim IsCorrectTestMethod As Boolean = False
                    Dim LowBreakpoint As Single
                    Dim HighBreakpoint As Single

                    Select Case LabDrugs(UBound(LabDrugs)).TestMethod
                        Case Drug.TestCodes.Disk
                            'Reassign hi and low breakpoints so that R is always above S
                            LowBreakpoint = 1
                            HighBreakpoint = -1
                            ' The TestMethod column is compared in upper case, so disk drugs take
                            ' only rows marked DISK in any letter case.
                            If String_Ext.NullSafeUpperInvariant(TestMethod) = "DISK" Then
                                IsCorrectTestMethod = True
                            End If
                            Dim DiskPotency As String = String.Empty
                            ' The stored low value is DISK_R + 1 and the high value DISK_S - 1, so
                            ' DISK_R 14 and DISK_S 21 give 15 and 20. A missing value leaves the
                            ' start value of 1 or -1, which is then reset to 0; a DISK_R or DISK_S
                            ' of 0 also ends as 0.
                            If row("DISK_R") IsNot DBNull.Value Then
                                LowBreakpoint += Convert.ToSingle(row("DISK_R"))
                            End If
                            If LowBreakpoint = 1 Then
                                LowBreakpoint = 0
                            End If
                            Dim ACDissect As String = String.Empty
                            If row("DISK_S") IsNot DBNull.Value Then
                                HighBreakpoint += Convert.ToSingle(row("DISK_S"))
                            End If
                            If HighBreakpoint = -1 Then
                                HighBreakpoint = 0
                            End If
                        ' MIC and Etest drugs copy MIC_S as the low value and MIC_R as the high
                        ' value unchanged; a missing value stays 0.
                        Case Drug.TestCodes.MIC, Drug.TestCodes.Etest
                            LowBreakpoint = 0
                            HighBreakpoint = 0
                            If String_Ext.NullSafeUpperInvariant(TestMethod) = "MIC" Then
                                IsCorrectTestMethod = True
                            End If
                            Dim Mic_s As String = String.Empty
                            If row("MIC_S") IsNot DBNull.Value Then
                                LowBreakpoint = Convert.ToSingle(row("MIC_S"))
                            End If
                            Dim Mic_r As String = String.Empty
                            If row("MIC_R") IsNot DBNull.Value Then
                                HighBreakpoint = Convert.ToSingle(row("MIC_R"))
                            End If
                    End Select
                    If IsCorrectTestMethod Then
                        ' Each element is appended at upper bound + 1 with ReDim Preserve. Once
                        ' the upper bound reaches 10000, no more rows are added for this drug, and
                        ' the message appears only outside batch mode.
                        SpecialBreakpointNum = UBound(ConfigFileSpeciesSpecificBreakpoints)
                        If SpecialBreakpointNum >= 10000 Then
                            If Not BatchMode Then
                                MessageBox.Show(Resources.YouHaveExceededTheMaximumNumberOfSpeciesSpecificBreakpoints & " (" & 10000 & ")." & vbCrLf & Resources.AdditionalBreakpointsNotAdded)
                            End If
                            Exit For
                        End If

                        SpecialBreakpointNum = SpecialBreakpointNum + 1
                        ReDim Preserve ConfigFileSpeciesSpecificBreakpoints(SpecialBreakpointNum)
                        With ConfigFileSpeciesSpecificBreakpoints(SpecialBreakpointNum)
                            .OrganismCode = OrganismCode
                            ' DrugNumber ties the element to the new drug's LabDrugs position; the
                            ' remove and move handlers renumber it when positions change.
                            .DrugNumber = UBound(LabDrugs)
                            .DrugCodeComplete = LabDrugs(.DrugNumber).DrugCodeComplete
                            .LowSpecial = LowBreakpoint
                            .HighSpecial = HighBreakpoint
                            .IntermediateRange = intermediateRange
                            .SDD_Range = sddRange
                            .SiteOfInfection = SiteOfInfection
                            .Host = Host
                            .BreakpointType = breakpointType
                        End With
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the m_CalnevioList arrays from AntibioticsTable for the given breakpoint reference.
    ''' The first time, it also fills the source list and its English counterpart. Rows whose
    ''' trimmed ANTIBIOTIC is empty are skipped, so positions run 1 to n over the remaining rows in
    ''' view order. Breakpoints are read from columns named by the reference followed by _DR, _DS,
    ''' _MS and _MR.
    ''' </summary>
    Private Sub LoadGlobalBreakpoints(ByRef locBreakpointReferenceAndYear As String)
        'Purpose: Loads global table of breakpoints.

        Dim CalnevioDrugMaxCount As Integer

        'Initialize global WHO list
        CalnevioDrugMaxCount = AntibioticsTable.Rows.Count
        ' The arrays are sized by the full row count, so there is room for every row even though
        ' blank-name rows are skipped. Index 0 and any spare slots at the end stay unused.
        ReDim m_CalnevioListNcclsNum(CalnevioDrugMaxCount)
        ReDim m_CalnevioListBreakpoints(CalnevioDrugMaxCount, 1, 1)
        ReDim m_CalnevioListDrugCode(CalnevioDrugMaxCount)
        ReDim m_CalnevioListDrugCodeCalnevio4(CalnevioDrugMaxCount)
        ReDim m_CalnevioListDrugCodeUser(CalnevioDrugMaxCount)
        ReDim m_CalnevioListDrugPotency(CalnevioDrugMaxCount)
        ReDim m_CalnevioListDrugClass(CalnevioDrugMaxCount)

        Dim FillOptionsLists As Boolean
        Dim CalnevioListPosition As Integer

        With lstCalnevioAbxList
            If .Items.Count <> 0 Then
                'Don't need to populate local lists if nothing has changed.
                FillOptionsLists = False
            Else
                FillOptionsLists = True
                .Items.Clear()
                ' Item2 of -1 is the value AddAntibioticToList checks to start the user-defined
                ' path; DisplayMember makes the list show Item1.
                Dim selItem = New Tuple(Of String, Integer)("(" & Resources.UserDefined & "...)", -1)
                .DisplayMember = "Item1"
                .ValueMember = "Item2"
                .Items.Add(selItem)
            End If
        End With
        ' The order of this view fixes the positions stored in Item2, which index every
        ' m_CalnevioList array and the English list.
        Dim view As New DataView(AntibioticsTable) With {.RowFilter = String.Format("TRIM([ANTIBIOTIC]) <> ''")}
        CalnevioListPosition = 0
        For Each abxRow As DataRowView In view
            Dim DrugName As String = DatabaseHelper.NullSafeString(abxRow.Row("ANTIBIOTIC"))
            Dim drugNameLocLanguage As String = DynamicTranslator.Antibiotic(DrugName)
            Dim potency As String = DatabaseHelper.NullSafeString(abxRow.Row("POTENCY"))


            ' Later calls, such as after a guideline change, refill only the arrays, and the list
            ' entries keep the names built on the first call.
            If FillOptionsLists Then
                Dim drugGuideline As String = DatabaseHelper.NullSafeString(abxRow.Row("GUIDELINES"))

                lstCalnevioAbxListEnglish.Items.Add(MakeFullAntibioticName(DrugName, drugGuideline, potency))
                ' lstCalnevioAbxList is sorted, so its item order need not follow the table order.
                ' Item2 carries the 1-based position into the m_CalnevioList arrays, and every
                ' lookup must go through Item2, never through the list index.
                Dim selItem = New Tuple(Of String, Integer)(MakeFullAntibioticName(drugNameLocLanguage, drugGuideline, potency), CalnevioListPosition + 1)
                lstCalnevioAbxList.Items.Add(selItem)

            End If

            'New Drug codes field
            m_CalnevioListDrugCode(CalnevioListPosition + 1) = DatabaseHelper.NullSafeString(abxRow.Row("CALNEVIO_ABX_CODE"))
            ' The user code follows the laboratory's chosen code system. Any other setting leaves
            ' it empty, and AddAntibioticToList then falls back to the CALNEVIO code.
            Select Case CALNEVIO.AntibioticCodes
                Case "CALNEVIO"
                    m_CalnevioListDrugCodeUser(CalnevioListPosition + 1) = DatabaseHelper.NullSafeString(abxRow.Row("CALNEVIO_ABX_CODE"))
                Case "WHO"
                    m_CalnevioListDrugCodeUser(CalnevioListPosition + 1) = DatabaseHelper.NullSafeString(abxRow.Row("WHO_CODE"))
                Case "DIN"
                    m_CalnevioListDrugCodeUser(CalnevioListPosition + 1) = DatabaseHelper.NullSafeString(abxRow.Row("DIN_CODE"))
                Case "JSC"
                    m_CalnevioListDrugCodeUser(CalnevioListPosition + 1) = DatabaseHelper.NullSafeString(abxRow.Row("JAC_CODE"))
                Case "USER"
                    m_CalnevioListDrugCodeUser(CalnevioListPosition + 1) = DatabaseHelper.NullSafeString(abxRow.Row("USER_CODE"))
            End Select

            ' Val reads the leading number of the ABX_NUMBER text and gives 0 when the text does
            ' not start with a number.
            m_CalnevioListNcclsNum(CalnevioListPosition + 1) = Convert.ToInt32(Val(String.Format("{0}", abxRow.Row("ABX_NUMBER"))))
            m_CalnevioListDrugPotency(CalnevioListPosition + 1) = potency

            'Reassign hi and low breakpoints so that R is always above S
            Dim diskR As String = DatabaseHelper.NullSafeString(abxRow.Row(locBreakpointReferenceAndYear & "_DR"))
            ' For example, a DR text of 14 stores 15, while 0 or a blank field stores 0.
            If Not String.IsNullOrWhiteSpace(diskR) Then
                m_CalnevioListBreakpoints(CalnevioListPosition + 1, 0, 0) = NumericExtensions.ToInvariantSingle(diskR) + 1
                If m_CalnevioListBreakpoints(CalnevioListPosition + 1, 0, 0) = 1 Then
                    m_CalnevioListBreakpoints(CalnevioListPosition + 1, 0, 0) = 0
                End If
            Else
                m_CalnevioListBreakpoints(CalnevioListPosition + 1, 0, 0) = 0
            End If
            Dim diskS As String = DatabaseHelper.NullSafeString(abxRow.Row(locBreakpointReferenceAndYear & "_DS"))
            ' For example, a DS text of 21 stores 20, while 0 or a blank field stores 0.
            If Not String.IsNullOrWhiteSpace(diskS) Then
                m_CalnevioListBreakpoints(CalnevioListPosition + 1, 0, 1) = NumericExtensions.ToInvariantSingle(diskS) - 1
                If m_CalnevioListBreakpoints(CalnevioListPosition + 1, 0, 1) = -1 Then
                    m_CalnevioListBreakpoints(CalnevioListPosition + 1, 0, 1) = 0
                End If
            Else
                m_CalnevioListBreakpoints(CalnevioListPosition + 1, 0, 1) = 0
            End If
            Dim micS As String = DatabaseHelper.NullSafeString(abxRow.Row(locBreakpointReferenceAndYear & "_MS"))
            ' MIC values are stored as read; a blank field leaves the 0 that the ReDim above put
            ' in every slot.
            If Not String.IsNullOrWhiteSpace(micS) Then
                m_CalnevioListBreakpoints(CalnevioListPosition + 1, 1, 0) = NumericExtensions.ToInvariantSingle(micS)
            End If
            Dim micR As String = DatabaseHelper.NullSafeString(abxRow.Row(locBreakpointReferenceAndYear & "_MR"))
            If Not String.IsNullOrWhiteSpace(micR) Then
                m_CalnevioListBreakpoints(CalnevioListPosition + 1, 1, 1) = NumericExtensions.ToInvariantSingle(micR)
            End If

            'Antibiotic class field
            m_CalnevioListDrugClass(CalnevioListPosition + 1) = DatabaseHelper.NullSafeString(abxRow.Row("CLASS"))
            'Increment global drug list position
            CalnevioListPosition = CalnevioListPosition + 1
        Next
        ' The user-defined entry at index 0 is selected only when the list was just built.
        If FillOptionsLists Then
            lstCalnevioAbxList.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Swaps drug numbers n and n + 1 wherever they appear in each rule's criteria, abridged
    ''' criteria, selective reporting and change-interpretation arrays, matching the swap
    ''' cmdMoveDown_Click makes in LabDrugs. For n = 4, every 4 becomes 5 and every 5 becomes 4, and
    ''' other numbers are untouched. Each element is read once before it is written, so a swapped
    ''' value is never swapped back.
    ''' </summary>
    Private Sub MoveAntibioticInRulesDown(ByRef TheRules() As ExpertRule, ByRef TheMoveDrugNumber As Integer)
        Dim RuleNumber, RowNumber, CriteriaNumber, AntibioticNumber As Integer
        ' Rules and their inner arrays are walked from index 1, matching the 1-based layout used
        ' for drug arrays throughout this form.
        For RuleNumber = 1 To UBound(TheRules)
            With TheRules(RuleNumber)
                'Move the drugs in the drug criteria sets of each rule
                For RowNumber = 1 To UBound(.DrugCriteriaSets)
                    For CriteriaNumber = 1 To UBound(.DrugCriteriaSets(RowNumber).DrugCriteria)
                        AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteria(CriteriaNumber).AntibioticNumber
                        If AntibioticNumber = TheMoveDrugNumber Then
                            .DrugCriteriaSets(RowNumber).DrugCriteria(CriteriaNumber).AntibioticNumber = TheMoveDrugNumber + 1
                        ElseIf AntibioticNumber = TheMoveDrugNumber + 1 Then
                            .DrugCriteriaSets(RowNumber).DrugCriteria(CriteriaNumber).AntibioticNumber = TheMoveDrugNumber
                        End If
                    Next

                    For CriteriaNumber = 1 To UBound(.DrugCriteriaSets(RowNumber).DrugCriteriaAbridged)
                        AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(CriteriaNumber).AntibioticNumber
                        If AntibioticNumber = TheMoveDrugNumber Then
                            .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(CriteriaNumber).AntibioticNumber = TheMoveDrugNumber + 1
                        ElseIf AntibioticNumber = TheMoveDrugNumber + 1 Then
                            .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(CriteriaNumber).AntibioticNumber = TheMoveDrugNumber
                        End If
                    Next
                Next

                'Move the drugs in the selective reporting of each rule

                For RowNumber = 1 To UBound(.AbxSelectiveReporting)
                    AntibioticNumber = .AbxSelectiveReporting(RowNumber)
                    If AntibioticNumber = TheMoveDrugNumber Then
                        .AbxSelectiveReporting(RowNumber) = TheMoveDrugNumber + 1
                    ElseIf AntibioticNumber = TheMoveDrugNumber + 1 Then
                        .AbxSelectiveReporting(RowNumber) = TheMoveDrugNumber
                    End If
                Next

                'Move the drugs in the change interpretation of each rule

                For RowNumber = 1 To UBound(.AbxChangeInterpretation)
                    AntibioticNumber = .AbxChangeInterpretation(RowNumber)
                    If AntibioticNumber = TheMoveDrugNumber Then
                        .AbxChangeInterpretation(RowNumber) = TheMoveDrugNumber + 1
                    ElseIf AntibioticNumber = TheMoveDrugNumber + 1 Then
                        .AbxChangeInterpretation(RowNumber) = TheMoveDrugNumber
                    End If
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Mirror of MoveAntibioticInRulesDown for cmdMoveUp_Click: it swaps drug numbers n and n - 1
    ''' in every criteria, abridged criteria, selective reporting and change-interpretation entry of
    ''' each rule. For n = 4, every 4 becomes 3 and every 3 becomes 4.
    ''' </summary>
    Private Sub MoveAntibioticsInRulesUp(ByRef TheRules() As ExpertRule, ByRef TheMoveDrugNumber As Integer)
        Dim RuleNumber, RowNumber, CriteriaNumber, AntibioticNumber As Integer
        For RuleNumber = 1 To UBound(TheRules)
            With TheRules(RuleNumber)
                'Move the drugs in the drug criteria sets of each rule
                For RowNumber = 1 To UBound(.DrugCriteriaSets)


                    For CriteriaNumber = 1 To UBound(.DrugCriteriaSets(RowNumber).DrugCriteria)
                        AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteria(CriteriaNumber).AntibioticNumber
                        If AntibioticNumber = TheMoveDrugNumber Then
                            .DrugCriteriaSets(RowNumber).DrugCriteria(CriteriaNumber).AntibioticNumber = TheMoveDrugNumber - 1
                        ElseIf AntibioticNumber = TheMoveDrugNumber - 1 Then
                            .DrugCriteriaSets(RowNumber).DrugCriteria(CriteriaNumber).AntibioticNumber = TheMoveDrugNumber
                        End If
                    Next

                    For CriteriaNumber = 1 To UBound(.DrugCriteriaSets(RowNumber).DrugCriteriaAbridged)
                        AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(CriteriaNumber).AntibioticNumber
                        If AntibioticNumber = TheMoveDrugNumber Then
                            .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(CriteriaNumber).AntibioticNumber = TheMoveDrugNumber - 1
                        ElseIf AntibioticNumber = TheMoveDrugNumber - 1 Then
                            .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(CriteriaNumber).AntibioticNumber = TheMoveDrugNumber
                        End If
                    Next
                Next

                'Move the drugs in the selective reporting of each rule

                For RowNumber = 1 To UBound(.AbxSelectiveReporting)
                    AntibioticNumber = .AbxSelectiveReporting(RowNumber)
                    If AntibioticNumber = TheMoveDrugNumber Then
                        .AbxSelectiveReporting(RowNumber) = TheMoveDrugNumber - 1
                    ElseIf AntibioticNumber = TheMoveDrugNumber - 1 Then
                        .AbxSelectiveReporting(RowNumber) = TheMoveDrugNumber
                    End If
                Next

                'Move the drugs in the change interpretation of each rule

                For RowNumber = 1 To UBound(.AbxChangeInterpretation)
                    AntibioticNumber = .AbxChangeInterpretation(RowNumber)
                    If AntibioticNumber = TheMoveDrugNumber Then
                        .AbxChangeInterpretation(RowNumber) = TheMoveDrugNumber - 1
                    ElseIf AntibioticNumber = TheMoveDrugNumber - 1 Then
                        .AbxChangeInterpretation(RowNumber) = TheMoveDrugNumber
                    End If
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Deletes the drug at position p = SelectedIndex + 1 from LabDrugs, the panel arrays, the
    ''' species-specific breakpoints, the profiles and both expert-rule sets. Higher drug numbers
    ''' are lowered by one in each of these, and then the list item is removed. With several items
    ''' selected, only the one at SelectedIndex is removed.
    ''' </summary>
    Private Sub RemoveAntibioticFromList()
        'Purpose: remove the currently selected antibiotic from the user's LabDrugList

        Dim DrugNumber, NewPanelNumber, SpecialBreakpointNum2, SpecialBreakpointNum3, NewDrugNumberForSpecialBreakpoints As Integer
        Dim ProfileNumber, ShiftNumber As Integer
        Dim SelectedListIndex, CurrentDrugNumber As Integer


        'Make sure an antibiotic is selected
        If lstLocalAbxList.SelectedIndex = -1 Then
            Exit Sub
        End If

        ' The removal copies each later element over the one before it. For example, removing 2 of
        ' 4 drugs leaves 1, 3, 4, 4; the repeated last slot is blanked below and then cut off by
        ' ReDim Preserve.
        SelectedListIndex = lstLocalAbxList.SelectedIndex

        'Use the current antibiotic number instead of the selected list item number in case there are several selected antibiotics
        CurrentDrugNumber = lstLocalAbxList.SelectedIndex + 1


        'Shift data to erase the deleted antibiotic
        For DrugNumber = CurrentDrugNumber To UBound(LabDrugs) - 1

            'Shift the data in the left-to-right array (LabDrugs)
            LabDrugs(DrugNumber) = LabDrugs(DrugNumber + 1)

            'Shift the data in the top-to-bottom array, (DrugPanels)
            For NewPanelNumber = 1 To NumPanels
                ' Only panel rows 1 to NumPanels are shifted; the selective-reporting array moves
                ' in step with the panel array.
                DrugPanels(NewPanelNumber, DrugNumber) = DrugPanels(NewPanelNumber, DrugNumber + 1)
                DrugPanelsSelective(NewPanelNumber, DrugNumber) = DrugPanelsSelective(NewPanelNumber, DrugNumber + 1)
            Next
        Next
        'Clear the antibiotic from the structure
        With LabDrugs(UBound(LabDrugs))
            ' Blanks the repeated last element before the arrays are shortened.
            .TestMethod = Drug.TestCodes.Disk
            .DiskPotency = String.Empty
            .DrugGuideline = String.Empty
            .DrugNameEnglish = String.Empty
            .DrugName = String.Empty
            .DrugCode = String.Empty
            .DrugCodeCalnevio4 = String.Empty
            .DrugCodeDisplay = String.Empty
            .DrugNameCompleteEnglish = String.Empty
            .DrugNameComplete = String.Empty
            .DrugCodeComplete = String.Empty
            .DrugCodeCompleteDisplay = String.Empty
            .OldNcclsNumber = 0
            .WhoListPosition = 0
            .LowBreakpointDefault = 0
            .HighBreakpointDefault = 0
        End With

        'Define absence of panel assignment for the last drug by making it zero
        For NewPanelNumber = 1 To NumPanels
            ' A 0 in a panel array means the drug is not in that panel, so the freed last column
            ' is cleared.
            DrugPanels(NewPanelNumber, UBound(LabDrugs)) = 0
            DrugPanelsSelective(NewPanelNumber, UBound(LabDrugs)) = 0
        Next


        'Update drug numbers in elements of ConfigFileSpeciesSpecificBreakpoints array
        SpecialBreakpointNum3 = UBound(ConfigFileSpeciesSpecificBreakpoints)
        ' The walk goes backwards, so deleting an element only shifts elements that were already
        ' visited and renumbered. Elements of the removed drug are deleted, later drugs get
        ' DrugNumber - 1, and SpecialBreakpointNum3 tracks the shrinking upper bound that the
        ' ReDim Preserve below applies.
        For SpecialBreakpointNum2 = SpecialBreakpointNum3 To 1 Step -1
            With ConfigFileSpeciesSpecificBreakpoints(SpecialBreakpointNum2)
                NewDrugNumberForSpecialBreakpoints = .DrugNumber
                If NewDrugNumberForSpecialBreakpoints < CurrentDrugNumber Then
                    'Skip
                ElseIf NewDrugNumberForSpecialBreakpoints > CurrentDrugNumber Then
                    .DrugNumber = .DrugNumber - 1
                Else
                    For ShiftNumber = SpecialBreakpointNum2 To SpecialBreakpointNum3 - 1
                        ConfigFileSpeciesSpecificBreakpoints(ShiftNumber) = ConfigFileSpeciesSpecificBreakpoints(ShiftNumber + 1)
                    Next
                    'Blank the special breakpoint that is at the end of the array
                    With ConfigFileSpeciesSpecificBreakpoints(SpecialBreakpointNum3)
                        .OrganismCode = String.Empty
                        .DrugNumber = 0
                        .DrugCodeComplete = String.Empty
                        .LowSpecial = 0
                        .HighSpecial = 0
                    End With
                    SpecialBreakpointNum3 = SpecialBreakpointNum3 - 1
                End If
            End With
        Next
        ReDim Preserve ConfigFileSpeciesSpecificBreakpoints(SpecialBreakpointNum3)

        'Remove antibiotic from any profiles
        For ProfileNumber = 1 To UBound(ProfileNames)
            ' The For limit is fixed when the loop starts, so it does not shrink with
            ' NumProfileDrugsTotal. After a deletion, the extra passes meet the blanked 0 entries,
            ' which fall under the first case and are skipped.
            For DrugNumber = 1 To NumProfileDrugsTotal(ProfileNumber)
                Select Case ProfileDrugs(ProfileNumber, DrugNumber)
                    Case Is < CurrentDrugNumber
                        'Skip
                    Case Is > CurrentDrugNumber
                        ' Profiles store drug positions, so every drug after the removed one moves
                        ' down one number.
                        ProfileDrugs(ProfileNumber, DrugNumber) = ProfileDrugs(ProfileNumber, DrugNumber) - 1
                    Case Else
                        'Delete the antibiotic by moving all subsequent antibiotics back one spot in the array
                        For ShiftNumber = DrugNumber To NumProfileDrugsTotal(ProfileNumber) - 1
                            ProfileDrugs(ProfileNumber, ShiftNumber) = ProfileDrugs(ProfileNumber, ShiftNumber + 1)
                        Next
                        'Blank the antibiotic at the end of the array
                        ProfileDrugs(ProfileNumber, NumProfileDrugsTotal(ProfileNumber)) = 0
                        ' Entries at positions up to NumProfileDrugsPrimary belong to the primary
                        ' part, so deleting one there shortens that part as well.
                        If DrugNumber <= NumProfileDrugsPrimary(ProfileNumber) Then
                            NumProfileDrugsPrimary(ProfileNumber) = NumProfileDrugsPrimary(ProfileNumber) - 1
                        End If
                        NumProfileDrugsTotal(ProfileNumber) = NumProfileDrugsTotal(ProfileNumber) - 1
                        DrugNumber = DrugNumber - 1 'Shifts the index down one number so that the next drug is not skipped
                End Select
            Next
        Next

        'Remove the blank elements that were created at the end of the arrays by ReDim Preserve commands
        ReDim Preserve LabDrugs(UBound(LabDrugs) - 1)
        ' Element 0 of NumProfileDrugsTotal is kept equal to the drug count.
        NumProfileDrugsTotal(0) = UBound(LabDrugs)
        ReDim Preserve DrugPanels(20, UBound(LabDrugs))
        ReDim Preserve ProfileDrugs(30, UBound(LabDrugs))
        ReDim Preserve DrugPanelsSelective(20, UBound(LabDrugs))

        'Reallocate memory to the array
        ReDim Preserve ProfileDrugs(30, UBound(LabDrugs))

        'Reallocate the ExpertRulesAbxPanels array
        ReDim Preserve ExpertRulesAbxPanels(20)

        'Remove antibiotic from any expert rules
        RemoveAntibioticFromRules(ExpertRulesAlertCombined, CurrentDrugNumber)
        ' Both rule sets use the same drug numbering, so each gets the same deletion and
        ' renumbering.
        RemoveAntibioticFromRules(ExpertRulesAbxReporting, CurrentDrugNumber)

        lstLocalAbxList.Items.RemoveAt(SelectedListIndex)

        'Select an antibiotic after deleting another one in the array
        If lstLocalAbxList.Items.Count = 0 Then
            ' With no drugs left, the remove button stays disabled until AddAntibioticToList
            ' enables it again.
            cmdMoveLeft.Enabled = False
        Else
            ' The same index is kept, which now holds the next drug, or the last item is chosen
            ' when the removed one was last. Removing index 3 of 5 selects the new index 3, and
            ' removing index 4 of 5 also selects index 3.
            If SelectedListIndex <= lstLocalAbxList.Items.Count - 1 Then
                lstLocalAbxList.SelectedIndex = SelectedListIndex
            Else
                lstLocalAbxList.SelectedIndex = lstLocalAbxList.Items.Count - 1
            End If
            lstLocalAbxList.SetSelected(lstLocalAbxList.SelectedIndex, True)
        End If
        'Update the display of local antibiotics
        NumberOfAntibioticsLabel.Text = Resources.NumberOfAntibiotics & " = " & UBound(LabDrugs)
    End Sub

    ''' <summary>
    ''' For each rule, removes every reference to drug n from the criteria, abridged criteria,
    ''' selective reporting and change-interpretation arrays, and lowers references above n by one.
    ''' Each array is shrunk after a deletion. A rule that referred to drugs before but has none
    ''' left in those arrays is deleted. Indexes step back after each deletion so the element
    ''' shifted into place is examined.
    ''' </summary>
    Private Sub RemoveAntibioticFromRules(ByRef TheRules() As ExpertRule, ByRef TheRuleDrugNumber As Integer)
        Dim RuleNumber, RowNumber, TempRowNumber, CriteriaNumber, TempCriteriaNumber As Integer
        Dim CriteriaAntibioticNumber, SelectiveAntibioticNumber, ChangeInterpretationAntibioticNumber As Integer
        Dim CriteriaDeleted, RuleDeleted, CompleteCriteriaSetsAreBlank As Boolean
        Dim RuleHadAntibioticContent As Boolean

        'Rules are shifted down as they are deleted
        For RuleNumber = 1 To UBound(TheRules)
            If RuleNumber > UBound(TheRules) Then 'array size may have been decreased in the last pass through the loop, if one or more rules were deleted
                Exit Sub
            Else
                ' Whether the rule had any drug content is recorded before any change, so a rule
                ' that never referred to drugs is not deleted here.
                With TheRules(RuleNumber)
                    'The rule has antibiotic content
                    RuleHadAntibioticContent = UBound(.DrugCriteriaSets) > 0 Or UBound(.AbxSelectiveReporting) > 0 Or UBound(.AbxChangeInterpretation) > 0
                    'Remove antibiotics from the criteria in the rules

                    CriteriaDeleted = False
                    For RowNumber = 1 To UBound(.DrugCriteriaSets)
                        CriteriaDeleted = False
                        For CriteriaNumber = 1 To UBound(.DrugCriteriaSets(RowNumber).DrugCriteria)
                            CriteriaAntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteria(CriteriaNumber).AntibioticNumber
                            Select Case CriteriaAntibioticNumber
                                Case Is < TheRuleDrugNumber
                                    'Skip
                                Case Is > TheRuleDrugNumber
                                    .DrugCriteriaSets(RowNumber).DrugCriteria(CriteriaNumber).AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteria(CriteriaNumber).AntibioticNumber - 1
                                Case Else
                                    'Delete the antibiotic by moving all subsequent antibiotics back one spot in the array
                                    For TempCriteriaNumber = CriteriaNumber To UBound(.DrugCriteriaSets(RowNumber).DrugCriteria) - 1
                                        CriteriaAntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteria(TempCriteriaNumber + 1).AntibioticNumber
                                        Select Case CriteriaAntibioticNumber
                                            Case Is < TheRuleDrugNumber
                                                .DrugCriteriaSets(RowNumber).DrugCriteria(TempCriteriaNumber).AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteria(TempCriteriaNumber + 1).AntibioticNumber
                                            Case Is > TheRuleDrugNumber
                                                .DrugCriteriaSets(RowNumber).DrugCriteria(TempCriteriaNumber).AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteria(TempCriteriaNumber + 1).AntibioticNumber
                                        End Select
                                    Next
                                    'Blank the last criteria in the array
                                    .DrugCriteriaSets(RowNumber).DrugCriteria(UBound(.DrugCriteriaSets(RowNumber).DrugCriteria)).AntibioticNumber = 0
                                    CriteriaNumber = CriteriaNumber - 1 'Shifts the index down one number so that the next drug is not skipped
                                    CriteriaDeleted = True
                            End Select
                        Next
                        'Remove blank element from array
                        If CriteriaDeleted Then
                            ' Shrinks the rule's criteria array by one element, dropping the
                            ' blanked last entry.
                            ReDim Preserve TheRules(RuleNumber).DrugCriteriaSets(RowNumber).DrugCriteria(UBound(.DrugCriteriaSets(RowNumber).DrugCriteria) - 1)
                        End If

                        'Remove antibiotics from the abridged criteria in the rules

                        CriteriaDeleted = False
                        For CriteriaNumber = 1 To UBound(.DrugCriteriaSets(RowNumber).DrugCriteriaAbridged)
                            CriteriaAntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(CriteriaNumber).AntibioticNumber
                            Select Case CriteriaAntibioticNumber
                                Case Is < TheRuleDrugNumber
                                    'Skip
                                Case Is > TheRuleDrugNumber
                                    .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(CriteriaNumber).AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(CriteriaNumber).AntibioticNumber - 1
                                Case Else
                                    'Delete the antibiotic by moving all subsequent antibiotics back one spot in the array
                                    For TempCriteriaNumber = CriteriaNumber To UBound(.DrugCriteriaSets(RowNumber).DrugCriteriaAbridged) - 1
                                        CriteriaAntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(TempCriteriaNumber + 1).AntibioticNumber
                                        Select Case CriteriaAntibioticNumber
                                            Case Is < TheRuleDrugNumber
                                                .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(TempCriteriaNumber).AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(TempCriteriaNumber + 1).AntibioticNumber
                                            Case Is > TheRuleDrugNumber
                                                .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(TempCriteriaNumber).AntibioticNumber = .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(TempCriteriaNumber + 1).AntibioticNumber
                                        End Select
                                    Next
                                    'Blank the last criteria in the array
                                    .DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(UBound(.DrugCriteriaSets(RowNumber).DrugCriteriaAbridged)).AntibioticNumber = 0
                                    CriteriaNumber = CriteriaNumber - 1 'Shifts the index down one number so that the next drug is not skipped
                                    CriteriaDeleted = True
                            End Select
                        Next
                        'Remove blank element from array
                        If CriteriaDeleted Then
                            ' Same shrink for the abridged criteria of this criteria set.
                            ReDim Preserve TheRules(RuleNumber).DrugCriteriaSets(RowNumber).DrugCriteriaAbridged(UBound(.DrugCriteriaSets(RowNumber).DrugCriteriaAbridged) - 1)
                        End If

                    Next

                    'Remove antibiotics from the selective reporting in the rules

                    CriteriaDeleted = False
                    For RowNumber = 1 To UBound(.AbxSelectiveReporting)
                        CriteriaAntibioticNumber = .AbxSelectiveReporting(RowNumber)
                        Select Case CriteriaAntibioticNumber
                            Case Is < TheRuleDrugNumber
                                'Skip
                            Case Is > TheRuleDrugNumber
                                .AbxSelectiveReporting(RowNumber) = .AbxSelectiveReporting(RowNumber) - 1
                            Case Else
                                'Delete the antibiotic by moving all subsequent antibiotics back one spot in the array
                                For TempRowNumber = RowNumber To UBound(.AbxSelectiveReporting) - 1
                                    SelectiveAntibioticNumber = .AbxSelectiveReporting(TempRowNumber + 1)
                                    Select Case SelectiveAntibioticNumber
                                        Case Is < TheRuleDrugNumber
                                            .AbxSelectiveReporting(TempRowNumber) = .AbxSelectiveReporting(TempRowNumber + 1)
                                        Case Is > TheRuleDrugNumber
                                            .AbxSelectiveReporting(TempRowNumber) = .AbxSelectiveReporting(TempRowNumber + 1)
                                    End Select
                                Next
                                'Blank the last selective reporting in the array
                                .AbxSelectiveReporting(UBound(.AbxSelectiveReporting)) = 0
                                RowNumber = RowNumber - 1 'Shifts the index down one number so that the next drug is not skipped
                                CriteriaDeleted = True

                        End Select
                    Next

                    'Remove blank element from array
                    If CriteriaDeleted Then
                        ' Shrinks the selective reporting array by one element after a deletion.
                        ReDim Preserve .AbxSelectiveReporting(UBound(.AbxSelectiveReporting) - 1)
                    End If

                    'Remove antibiotics from the change interpretation of each rule

                    CriteriaDeleted = False
                    For RowNumber = 1 To UBound(.AbxChangeInterpretation)
                        CriteriaAntibioticNumber = .AbxChangeInterpretation(RowNumber)
                        Select Case CriteriaAntibioticNumber
                            Case Is < TheRuleDrugNumber
                                'Skip
                            Case Is > TheRuleDrugNumber
                                .AbxChangeInterpretation(RowNumber) = .AbxChangeInterpretation(RowNumber) - 1
                            Case Else
                                'Delete the antibiotic by moving all subsequent antibiotics back one spot in the array
                                For TempRowNumber = RowNumber To UBound(.AbxChangeInterpretation) - 1
                                    ChangeInterpretationAntibioticNumber = .AbxChangeInterpretation(TempRowNumber + 1)
                                    Select Case ChangeInterpretationAntibioticNumber
                                        Case Is < TheRuleDrugNumber
                                            .AbxChangeInterpretation(TempRowNumber) = .AbxChangeInterpretation(TempRowNumber + 1)
                                        Case Is > TheRuleDrugNumber
                                            .AbxChangeInterpretation(TempRowNumber) = .AbxChangeInterpretation(TempRowNumber + 1)
                                    End Select
                                Next
                                'Blank the last change interpretation in the array
                                .AbxChangeInterpretation(UBound(.AbxChangeInterpretation)) = 0
                                RowNumber = RowNumber - 1 'Shifts the index down one number so that the next drug is not skipped
                                CriteriaDeleted = True

                        End Select
                    Next
                    'Remove blank element from array
                    If CriteriaDeleted Then
                        ' Shrinks the change-interpretation array by one element after a deletion.
                        ReDim Preserve .AbxChangeInterpretation(UBound(.AbxChangeInterpretation) - 1)
                    End If
                    'Determine whether the criteria sets are blank
                    If UBound(TheRules(RuleNumber).DrugCriteriaSets) = 0 Then
                        ' Criteria count as blank when the rule has no criteria sets or its first
                        ' set has no criteria; later sets are not consulted.
                        CompleteCriteriaSetsAreBlank = True
                    Else
                        CompleteCriteriaSetsAreBlank = UBound(TheRules(RuleNumber).DrugCriteriaSets(1).DrugCriteria) = 0
                    End If

                    'Delete a rule that had antibiotic content if its criteria sets, selective reporting and change interpretation are now blank
                    If RuleHadAntibioticContent Then
                        If CompleteCriteriaSetsAreBlank AndAlso UBound(TheRules(RuleNumber).AbxSelectiveReporting) = 0 AndAlso UBound(TheRules(RuleNumber).AbxChangeInterpretation) = 0 Then
                            'Delete the rule
                            For TempRowNumber = RuleNumber To UBound(TheRules) - 1
                                ' Each later rule is copied down one slot, and the array then
                                ' loses its last element.
                                TheRules(TempRowNumber) = TheRules(TempRowNumber + 1)
                            Next
                            ' The For limit was fixed at the start, so after this step back the
                            ' test at the top of the loop ends the method once RuleNumber passes
                            ' the new upper bound.
                            RuleNumber = RuleNumber - 1 'Shifts the index down one number so that the next rule is not skipped
                            RuleDeleted = True
                            ReDim Preserve TheRules(UBound(TheRules) - 1)
                        End If
                    End If
                End With
            End If
        Next
    End Sub

    Private Sub cmbAbxGuidelinesText_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmbAbxGuidelinesText.Leave
        ' Combo index i maps to BreakpointReferences(i + 1), so the combo items must follow the
        ' order of that 1-based array. No selection (index -1) maps to element 0.
        Dim referenceCode As String = CALNEVIO.BreakpointReferences(cmbAbxGuidelinesText.SelectedIndex + 1).GuidelinesVariable
        ' Only the arrays are refilled here, because the source list already exists; drugs added
        ' afterwards take breakpoints from this guideline.
        LoadGlobalBreakpoints(referenceCode)
    End Sub

    Private Sub cmdBreakpoints_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles BreakpointsButton.Click

        ' The breakpoint editor is shown as a modal child, and nothing is read back from it here.
        Using f As New LaboratoryBreakpointConfiguration
            FormHelper.ShowModalChild(Me, f, False, FormStartPosition.CenterParent)
        End Using

    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, where frmAbxList_FormClosed stores the laboratory defaults.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles OkButton.Click
        'Purpose: close the form

        Me.Close()

    End Sub

    ''' <summary>
    ''' This handler edits whichever drug is selected; lstLocalAbxList_SelectedIndexChanged enables
    ''' the button only for X codes.
    ''' </summary>
    Private Sub cmdEditAntibiotic_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles EditAntibioticButton.Click
        'Purpose: This checks to see if a user-defined antibiotic is selected
        'and then enables the user to edit the name of that antibiotic

        Dim DrugNumber As Integer
        Dim LocalAbxDisplay As String
        'Make sure an antibiotic is selected
        If lstLocalAbxList.SelectedIndex = -1 OrElse lstLocalAbxList.Items.Count = 0 Then
            Exit Sub
        End If

        DrugNumber = lstLocalAbxList.SelectedIndex + 1
        With LabDrugs(DrugNumber)
            Using f As New frmUserDefinedAntibiotic
                ' The dialog receives the stored code, name, potency and method, and
                ' RetrieveFormOptions then supplies the edited name and potency to the LabDrugs
                ' element.
                f.EditAntibiotic(.DrugCode, .DrugName, .DiskPotency, .TestMethod)
                FormHelper.ShowModalChild(Me, f, False, FormStartPosition.CenterParent)
                f.RetrieveFormOptions(.DrugName, .DiskPotency)
            End Using
            'Update the drug code and name in the form of local language text
            .DrugNameEnglish = .DrugName
            ' All four complete values are rebuilt, because the potency is part of each and may
            ' have changed.
            .DrugCodeComplete = MakeDrugCodeComplete(.DrugCode, .DrugGuideline, .TestMethod, .DiskPotency, True)
            ' For user-defined drugs the display code is the CALNEVIO complete code.
            .DrugCodeCompleteDisplay = .DrugCodeComplete
            .DrugNameCompleteEnglish = MakeDrugNameComplete(.DrugNameEnglish, .DrugGuideline, .TestMethod, .DiskPotency)
            .DrugNameComplete = MakeDrugNameComplete(.DrugName, .DrugGuideline, .TestMethod, .DiskPotency)

            ' The text before the tab is the complete code padded or cut to 12 characters; the
            ' duplicate check trims it, so only its content matters.
            LocalAbxDisplay = Strings.Left(.DrugCodeComplete & Space(12), 12) & vbTab & .DrugName

            ' The list line is replaced in place, so the list and LabDrugs keep the same order.
            lstLocalAbxList.Items.Item(lstLocalAbxList.SelectedIndex) = LocalAbxDisplay


            lblLocalAntibiotic.Text = .DrugNameComplete
        End With

    End Sub

    ''' <summary>
    ''' Moves each selected drug that lies above the lowest unselected item down one position. The
    ''' walk starts at the bottom so that a block of selected items moves together. For example,
    ''' with items 0 to 4 and items 1 and 2 selected, 2 swaps with 3 and then 1 swaps with 2,
    ''' leaving 2 and 3 selected. Every swap is repeated in LabDrugs, the panels, species-specific
    ''' breakpoints, profiles, both rule sets and the list text.
    ''' </summary>
    Private Sub cmdMoveDown_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MoveDownButton.Click

        Dim TargetNCCLSNumber, MinimumSelectionIndex, NCCLSNumber, AntibioticSwitchMin, OrdinalPosition As Integer
        Dim AntibioticSwitchStart, AntibioticSwitch, DrugNumber, PanelDrugNumber As Integer
        Dim PanelOutOfOrder As Boolean
        Dim TempString1 As String


        'Find the position NCCLS antibiotic position at which to move the selected antibiotics
        'in the panels matrix
        MinimumSelectionIndex = lstLocalAbxList.Items.Count - 1
        ' The last unselected item from the bottom; only selected items above it can move. If every
        ' item is selected, nothing moves.
        TargetNCCLSNumber = -1
        For DrugNumber = lstLocalAbxList.Items.Count - 1 To 0 Step -1
            If Not lstLocalAbxList.GetSelected(DrugNumber) Then
                TargetNCCLSNumber = DrugNumber
                Exit For
            End If
        Next

        'Find the number of the antibiotic in the panels matrix which is to be moved
        For DrugNumber = lstLocalAbxList.Items.Count - 1 To 0 Step -1
            ' Selected items below the target are already at the bottom and stay where they are.
            If lstLocalAbxList.GetSelected(DrugNumber) Then
                If DrugNumber < TargetNCCLSNumber Then
                    If AntibioticSwitchStart = 0 Then
                        MinimumSelectionIndex = DrugNumber
                        AntibioticSwitchStart = 1
                    End If
                    ' List index i shows LabDrugs(i + 1), so NCCLSNumber is the LabDrugs position
                    ' being moved.
                    NCCLSNumber = DrugNumber + 1
                    'Swap the antibiotics in the array of local antibiotics
                    Dim TempDrug As Drug = LabDrugs(NCCLSNumber)
                    LabDrugs(NCCLSNumber) = LabDrugs(NCCLSNumber + 1)
                    LabDrugs(NCCLSNumber + 1) = TempDrug

                    'Swap the rows and columns as necessary in the DrugPanels matrix
                    For AntibioticSwitch = 1 To NumPanels
                        'Swap drug positions in the panel rows if the first non-zero antibiotic
                        'in the row is not lower than the second non-zero antibiotic
                        'in the row.
                        PanelOutOfOrder = False
                        ' DrugPanels holds each drug's order within a panel, with 0 meaning
                        ' absent. If a row is in ascending order, its nonzero entries are
                        ' renumbered after the swap so the panel follows the new drug order:
                        ' [1,2,3] becomes [2,1,3] and then [1,2,3]. A row already in a custom
                        ' order only has the two values swapped, so each drug keeps its place in
                        ' that panel.
                        AntibioticSwitchMin = 0
                        For PanelDrugNumber = 1 To UBound(LabDrugs)
                            If DrugPanels(AntibioticSwitch, PanelDrugNumber) > 0 Then
                                If DrugPanels(AntibioticSwitch, PanelDrugNumber) < AntibioticSwitchMin Then
                                    PanelOutOfOrder = True
                                    Exit For
                                Else
                                    AntibioticSwitchMin = DrugPanels(AntibioticSwitch, PanelDrugNumber)
                                End If
                            End If
                        Next
                        'Swap antibiotic assignments
                        Call SwapValues(DrugPanels(AntibioticSwitch, NCCLSNumber), DrugPanels(AntibioticSwitch, NCCLSNumber + 1))
                        ' The selective-reporting values are swapped but not renumbered.
                        Call SwapValues(DrugPanelsSelective(AntibioticSwitch, NCCLSNumber), DrugPanelsSelective(AntibioticSwitch, NCCLSNumber + 1))
                        'Renumber ordinal antibiotic positions
                        If Not PanelOutOfOrder Then
                            OrdinalPosition = 0
                            For PanelDrugNumber = 1 To UBound(LabDrugs)
                                If DrugPanels(AntibioticSwitch, PanelDrugNumber) > 0 Then
                                    OrdinalPosition = OrdinalPosition + 1
                                    If DrugPanels(AntibioticSwitch, PanelDrugNumber) > 0 Then
                                        DrugPanels(AntibioticSwitch, PanelDrugNumber) = OrdinalPosition
                                    End If
                                End If
                            Next
                        End If
                    Next


                    'Renumber the switched drugs in the special species-specific breakpoints
                    For AntibioticSwitch = 1 To UBound(ConfigFileSpeciesSpecificBreakpoints)
                        ' Species-specific breakpoints and profiles store drug positions, so the
                        ' two positions are exchanged in each.
                        With ConfigFileSpeciesSpecificBreakpoints(AntibioticSwitch)
                            Select Case .DrugNumber
                                Case NCCLSNumber
                                    .DrugNumber = NCCLSNumber + 1
                                Case NCCLSNumber + 1
                                    .DrugNumber = NCCLSNumber
                            End Select
                        End With
                    Next

                    'Change the profiles array
                    For AntibioticSwitch = 1 To UBound(ProfileNames)
                        For PanelDrugNumber = 1 To NumProfileDrugsTotal(AntibioticSwitch)
                            Select Case ProfileDrugs(AntibioticSwitch, PanelDrugNumber)
                                Case NCCLSNumber
                                    ProfileDrugs(AntibioticSwitch, PanelDrugNumber) = NCCLSNumber + 1
                                Case NCCLSNumber + 1
                                    ProfileDrugs(AntibioticSwitch, PanelDrugNumber) = NCCLSNumber
                            End Select
                        Next
                    Next

                    ' Both expert-rule sets get the same exchange of positions n and n + 1.
                    MoveAntibioticInRulesDown(ExpertRulesAlertCombined, NCCLSNumber)
                    MoveAntibioticInRulesDown(ExpertRulesAbxReporting, NCCLSNumber)

                    'Swap drug positions in the list of antibiotics configured for the data entry form
                    TempString1 = lstLocalAbxList.Items.Item(DrugNumber).ToString

                    ' The moved item lands on an index the upward-moving walk has already passed,
                    ' so it is not moved twice in one click.
                    lstLocalAbxList.Items.Item(DrugNumber) = lstLocalAbxList.Items.Item(DrugNumber + 1)
                    lstLocalAbxList.Items.Item(DrugNumber + 1) = TempString1
                    lstLocalAbxList.SetSelected(DrugNumber + 1, True)
                    lstLocalAbxList.SetSelected(DrugNumber, False)
                End If
            End If

        Next

        'Set index to min(MinimumSelectionIndex + 1, .ListCount - 1)
        If MinimumSelectionIndex < lstLocalAbxList.Items.Count - 2 Then
            ' When nothing moved, MinimumSelectionIndex still holds the last index, so the last
            ' item is selected.
            lstLocalAbxList.SelectedIndex = MinimumSelectionIndex + 1
        ElseIf lstLocalAbxList.Items.Count > 0 Then
            lstLocalAbxList.SelectedIndex = lstLocalAbxList.Items.Count - 1
        End If
    End Sub

    Private Sub RemoveAntibioticViaDeleteKey(ByVal s As Object, e As KeyEventArgs) Handles lstLocalAbxList.KeyDown
        ' Delete or Backspace in the local list removes the selected drug; SuppressKeyPress keeps
        ' the key from reaching the list.
        If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then
            e.SuppressKeyPress = True
            e.Handled = True
            RemoveAntibioticFromList()
        End If
    End Sub

    Private Sub cmdMoveLeft_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdMoveLeft.Click

        ' Same removal as the Delete key and a double-click on the local list.
        RemoveAntibioticFromList()

    End Sub

    Private Sub AddAntibioticViaEnterKey(ByVal s As Object, e As KeyEventArgs) Handles SearchableDataGridView.KeyDown
        ' Enter in the grid adds the current row through the add button's Click handler.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            e.Handled = True
            cmdMoveRight.PerformClick()
        End If
    End Sub

    Private Sub cmdMoveRight_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdMoveRight.Click

        ' Every add path (this button, Enter in the grid, double-clicks on the grid or the source
        ' list) ends in AddAntibioticToList.
        AddAntibioticToList()

    End Sub

    ''' <summary>
    ''' Mirror of cmdMoveDown_Click. It moves each selected drug below the first unselected item up
    ''' one position, walking from the top so that a block moves together. For example, with items 0
    ''' to 4 and items 2 and 3 selected, 2 swaps with 1 and then 3 swaps with 2, leaving 1 and 2
    ''' selected.
    ''' </summary>
    Private Sub cmdMoveUp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MoveUpButton.Click

        Dim TargetNCCLSNumber, MaximumSelection, NCCLSNumber, AntibioticSwitch, AntibioticSwitchMin, OrdinalPosition As Integer
        Dim AntibioticSwitchStart, DrugNumber, PanelDrugNumber As Integer
        Dim PanelOutOfOrder As Boolean
        Dim TempString1 As String

        'Find the position NCCLS antibiotic position at which to move the selected antibiotics
        'in the panels matrix
        TargetNCCLSNumber = lstLocalAbxList.Items.Count - 1
        ' The target is the first unselected item from the top. If every item is selected, it
        ' stays at the last index and nothing moves.
        For DrugNumber = 0 To lstLocalAbxList.Items.Count - 1
            If Not lstLocalAbxList.GetSelected(DrugNumber) Then
                TargetNCCLSNumber = DrugNumber
                Exit For
            End If
        Next

        'Find the number of the antibiotic in the panels matrix which is to be moved
        For DrugNumber = 0 To lstLocalAbxList.Items.Count - 1
            If lstLocalAbxList.GetSelected(DrugNumber) Then
                ' Selected items above the target are already at the top and stay where they are.
                If DrugNumber > TargetNCCLSNumber Then
                    If AntibioticSwitchStart = 0 Then
                        ' Holds the index of the first item moved, which is its smallest index;
                        ' when nothing moves it stays 0 and item 0 is selected at the end.
                        MaximumSelection = DrugNumber
                        AntibioticSwitchStart = 1
                    End If
                    ' List index i shows LabDrugs(i + 1), so this is the position that swaps with
                    ' the one before it.
                    NCCLSNumber = DrugNumber + 1

                    'Swap the antibiotics in the array of local antibiotics
                    Dim TempDrug As Drug = LabDrugs(NCCLSNumber)
                    LabDrugs(NCCLSNumber) = LabDrugs(NCCLSNumber - 1)
                    LabDrugs(NCCLSNumber - 1) = TempDrug

                    'Swap the rows and columns as necessary in the DrugPanels matrix
                    For AntibioticSwitch = 1 To NumPanels
                        'Swap drug positions in the panel rows if the first non-zero antibiotic
                        'in the row is not lower than the second non-zero antibiotic
                        'in the row.
                        PanelOutOfOrder = False
                        ' Same panel rule as in cmdMoveDown_Click: ascending rows are renumbered
                        ' after the swap, and custom-ordered rows only have the two values
                        ' exchanged.
                        AntibioticSwitchMin = 0
                        For PanelDrugNumber = 1 To UBound(LabDrugs)
                            If DrugPanels(AntibioticSwitch, PanelDrugNumber) > 0 Then
                                If DrugPanels(AntibioticSwitch, PanelDrugNumber) < AntibioticSwitchMin Then
                                    PanelOutOfOrder = True
                                    Exit For
                                Else
                                    AntibioticSwitchMin = DrugPanels(AntibioticSwitch, PanelDrugNumber)
                                End If
                            End If
                        Next

                        'Swap antibiotic assignments
                        Call SwapValues(DrugPanels(AntibioticSwitch, NCCLSNumber), DrugPanels(AntibioticSwitch, NCCLSNumber - 1))
                        ' The selective-reporting values are swapped but not renumbered.
                        Call SwapValues(DrugPanelsSelective(AntibioticSwitch, NCCLSNumber), DrugPanelsSelective(AntibioticSwitch, NCCLSNumber - 1))
                        'Renumber ordinal antibiotic positions
                        If Not PanelOutOfOrder Then
                            OrdinalPosition = 0
                            For PanelDrugNumber = 1 To UBound(LabDrugs)
                                If DrugPanels(AntibioticSwitch, PanelDrugNumber) > 0 Then
                                    OrdinalPosition = OrdinalPosition + 1
                                    If DrugPanels(AntibioticSwitch, PanelDrugNumber) > 0 Then
                                        DrugPanels(AntibioticSwitch, PanelDrugNumber) = OrdinalPosition
                                    End If
                                End If
                            Next
                        End If
                    Next

                    'Renumber the switched drugs in the special species-specific breakpoints
                    For AntibioticSwitch = 1 To UBound(ConfigFileSpeciesSpecificBreakpoints)
                        ' Species-specific breakpoints and profiles store drug positions, so
                        ' positions n and n - 1 are exchanged in each.
                        With ConfigFileSpeciesSpecificBreakpoints(AntibioticSwitch)
                            Select Case .DrugNumber
                                Case NCCLSNumber
                                    .DrugNumber = NCCLSNumber - 1
                                Case NCCLSNumber - 1
                                    .DrugNumber = NCCLSNumber
                            End Select
                        End With
                    Next

                    'Change the profiles array
                    For AntibioticSwitch = 1 To UBound(ProfileNames)
                        For PanelDrugNumber = 1 To NumProfileDrugsTotal(AntibioticSwitch)
                            Select Case ProfileDrugs(AntibioticSwitch, PanelDrugNumber)
                                Case NCCLSNumber
                                    ProfileDrugs(AntibioticSwitch, PanelDrugNumber) = NCCLSNumber - 1
                                Case NCCLSNumber - 1
                                    ProfileDrugs(AntibioticSwitch, PanelDrugNumber) = NCCLSNumber
                            End Select
                        Next
                    Next

                    'Renumber the switched drugs in the expert rules
                    MoveAntibioticsInRulesUp(ExpertRulesAlertCombined, NCCLSNumber)
                    ' Both expert-rule sets get the same exchange of positions n and n - 1.
                    MoveAntibioticsInRulesUp(ExpertRulesAbxReporting, NCCLSNumber)

                    'Swap drug positions in the list of antibiotics configured for the data entry form
                    TempString1 = lstLocalAbxList.Items.Item(DrugNumber).ToString
                    ' The moved item lands on an index the walk has already passed, so it is not
                    ' moved again in this click.
                    lstLocalAbxList.Items.Item(DrugNumber) = lstLocalAbxList.Items.Item(DrugNumber - 1)
                    lstLocalAbxList.Items.Item(DrugNumber - 1) = TempString1
                    lstLocalAbxList.SetSelected(DrugNumber - 1, True)
                    lstLocalAbxList.SetSelected(DrugNumber, False)
                End If
            End If
        Next
        'Set index to max(0, MaximumSelection - 1)
        If MaximumSelection >= 1 Then
            ' With the first moved item at index k, index k - 1, where that item now sits, becomes
            ' selected.
            lstLocalAbxList.SelectedIndex = MaximumSelection - 1
        ElseIf lstLocalAbxList.Items.Count > 0 Then
            lstLocalAbxList.SelectedIndex = 0
        End If

    End Sub

    Private Sub PanelsButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles PanelsButton.Click

        Try
            ' The dialog receives both panel arrays and the panel and reporting rules;
            ' RetrieveFormOptions copies its results back into them only when it returns OK.
            Using f As New AntibioticPanels(DrugPanels, DrugPanelsSelective, ExpertRulesAbxPanels, ExpertRulesAbxReporting)
                If FormHelper.ShowModalChild(Me, f, False, FormStartPosition.CenterParent) = System.Windows.Forms.DialogResult.OK Then
                    f.RetrieveFormOptions(DrugPanels, DrugPanelsSelective, ExpertRulesAbxPanels, ExpertRulesAbxReporting)
                End If
            End Using

        Catch ex As Exception
            ' Any exception is passed to SystemErrorHandler instead of propagating from the click.
            SystemErrorHandler(ex, "PanelsButton_Click", "frmAbxList", False, False, False)
        End Try

    End Sub

    ''' <summary>
    ''' Prints up to four sections: default disk breakpoints, disk species-specific breakpoints,
    ''' default MIC and Etest breakpoints, and their species-specific ones. Each section is sorted
    ''' and starts with a bold title and column headings. Nothing prints when there are no drugs or
    ''' when either dialog is cancelled.
    ''' </summary>
    Private Sub cmdPrintBreakpoints_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles PrintBreakpointsButton.Click
        'Purpose: This prints the antibiotic breakpoints defined by the user

        Dim YMargin As Integer
        Dim DiskBreakpoints, MicBreakpoints, IncludeHost As Boolean
        Dim ContPrinting As Boolean = False

        ' UBound 0 means no drugs are configured, so there is nothing to print.
        If UBound(LabDrugs) = 0 Then
            Exit Sub
        End If
        Try
            'Use the data field font to calculate the height of the line
            Using PreliminaryPrintFont As Font = ClinicalReportFormat.DataFieldsFont.Font
                'Set up the print document
                Using PrintingDocument As New PrintDocument
                    ' The document name is the current date in day-month-year form.
                    PrintingDocument.DocumentName = CDate(Now).ToString("d-MMM-yyyy")
                    PrintingDocument.DefaultPageSettings.Landscape = False
                    'Define the page margins and select a printer
                    Using PageSetupDialogBeforePrinting As New PageSetupDialog
                        PageSetupDialogBeforePrinting.Document = PrintingDocument
                        ' Margins are in hundredths of an inch, so 50 is half an inch on each side
                        ' before the page setup dialog lets the user change them.
                        With PageSetupDialogBeforePrinting.PageSettings.Margins
                            .Top = 50
                            .Bottom = 50
                            .Left = 50
                            .Right = 50
                        End With

                        If PageSetupDialogBeforePrinting.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            'The user clicked the Ok button on the page setup dialog

                            'Update the page margins from the page setup dialog
                            PrintingDocument.DefaultPageSettings = PageSetupDialogBeforePrinting.PageSettings
                            'Select a printer and print breakpoints
                            Using PrintDialogBeforePrinting As New PrintDialog
                                PrintDialogBeforePrinting.UseEXDialog = False
                                PrintDialogBeforePrinting.Document = PrintingDocument
                                ' Printing goes ahead only when the page setup and print dialogs
                                ' both return OK.
                                If PrintDialogBeforePrinting.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                    'The user selected a printer from the print dialog
                                    PrintingDocument.PrinterSettings = PrintDialogBeforePrinting.PrinterSettings

                                    'Calculate font heights and declare print attributes that vary between printers
                                    YMargin = PreliminaryPrintFont.Height

                                    ' Text is measured with a graphics object for the chosen
                                    ' printer, in inches, so column layout follows that printer.
                                    Dim GraphicsTemp As Graphics = PrintingDocument.PrinterSettings.CreateMeasurementGraphics
                                    GraphicsTemp.PageUnit = GraphicsUnit.Inch

                                    ' To use Generic Typographic to get every space measured 
                                    Dim GenericTypographic As StringFormat = StringFormat.GenericTypographic
                                    GenericTypographic.FormatFlags = GenericTypographic.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces

                                    'Assign page setup and measurements to a print container
                                    Dim PrintContainer As New PrintDataContainer(GraphicsTemp, PrintingDocument.DefaultPageSettings.Bounds, PreliminaryPrintFont, GenericTypographic, PrintingDocument.DefaultPageSettings.Margins.Top, PrintingDocument.DefaultPageSettings.Margins.Bottom, PrintingDocument.DefaultPageSettings.Margins.Left, PrintingDocument.DefaultPageSettings.Margins.Right, ClinicalReportFormat.LogoFile)

                                    ' The flags returned here decide which method groups below are
                                    ' printed.
                                    GetTestMethods(DiskBreakpoints, MicBreakpoints, IncludeHost)
                                    'Add data to the printer buffer
                                    PrintContainer.AddString(Resources.Laboratory & " = " & Laboratory.LaboratoryName, PrintDataContainer.Justification.Center, New Font(PreliminaryPrintFont, FontStyle.Bold), -1)
                                    PrintContainer.NewLine()
                                    PrintContainer.AddString(CDate(Now).ToInvarientString("d-MMM-yyyy   HH:mm"), PrintDataContainer.Justification.Center, New Font(PreliminaryPrintFont, FontStyle.Bold), -1)
                                    PrintContainer.NewLine()
                                    PrintContainer.NewLine()

                                    'Column widths
                                    Dim PrintRow As Single = PrintingDocument.DefaultPageSettings.Bounds.Width - PrintingDocument.DefaultPageSettings.Margins.Left - PrintingDocument.DefaultPageSettings.Margins.Right
                                    ' PrintRow is the width between the margins. With a width of
                                    ' 850 and margins of 50 it is 750, giving column widths of
                                    ' 125, 187.5 and 250, and a compound width of 250 + 187.5 -
                                    ' 125 = 312.5.
                                    Dim narrowHdrWidth As Single = PrintRow / 6
                                    Dim breakpointHdrWidth As Single = PrintRow / 4
                                    Dim codeHdrWidth As Single = PrintRow / 3
                                    Dim compoundHdrWidth As Single = (PrintRow / 3) + breakpointHdrWidth - (codeHdrWidth / 2)

                                    'Print the antibiotic panels and breakpoints
                                    If DiskBreakpoints Then
                                        'Generate Data for disk diffusion  antibiotic's panels and breakpoints
                                        Dim sortedabx As Drug() = LabDrugs.Skip(1).Where(Function(d) d.TestMethod = Drug.TestCodes.Disk).OrderBy(Function(d) d.DrugNameComplete).ToArray()

                                        ' Skip(1) leaves out the unused element 0. The title and
                                        ' headings are added only before the first drug, so an
                                        ' empty group prints nothing and leaves ContPrinting
                                        ' unchanged.
                                        For index As Integer = 0 To sortedabx.Count - 1
                                            If index = 0 Then
                                                ContPrinting = True
                                                PrintContainer.AddString(Resources.DiskDiffusionBreakpoints, PrintDataContainer.Justification.Left, New Font(PreliminaryPrintFont, FontStyle.Bold), -1)
                                                PrintContainer.NewLine()
                                                PrintContainer.AddString(Resources.Code, PrintDataContainer.Justification.Left, Nothing, codeHdrWidth)
                                                PrintContainer.AddString(Resources.AntibioticName, PrintDataContainer.Justification.OneThird_LeftJustified, Nothing, compoundHdrWidth)

                                                PrintContainer.AddString(Resources.Breakpoints, PrintDataContainer.Justification.ThreeFourths_LeftJustified, Nothing, breakpointHdrWidth)
                                                PrintContainer.NewLine()
                                                PrintContainer.AddPageBreak()
                                            End If

                                            Dim abx As Drug = sortedabx(index)
                                            With abx
                                                PrintContainer.AddString(.DrugCodeComplete, PrintDataContainer.Justification.Left, Nothing, codeHdrWidth)
                                                PrintContainer.AddString(.DrugNameComplete, PrintDataContainer.Justification.OneThird_LeftJustified, Nothing, compoundHdrWidth)
                                                PrintContainer.AddString(FormatBreakpoints(.LowBreakpointDefault, .HighBreakpointDefault, .TestMethod, "General", False), PrintDataContainer.Justification.ThreeFourths_LeftJustified, Nothing, breakpointHdrWidth)
                                                ' NewLine is added only between rows, so no blank
                                                ' line trails the group.
                                                If index < sortedabx.Count - 1 Then
                                                    PrintContainer.NewLine()
                                                End If
                                            End With

                                        Next

                                        ' Species-specific rows are kept for disk drugs and sorted
                                        ' by translated organism name, then drug name, then site
                                        ' of infection. They print only when disk breakpoints are
                                        ' printed.
                                        Dim SpecialBreakpoints() As SpecialBreakpoint = (From s As SpecialBreakpoint In ConfigFileSpeciesSpecificBreakpoints.Skip(1)
                                                                             Where LabDrugs(s.DrugNumber).TestMethod = Drug.TestCodes.Disk
                                                           Order By DynamicTranslator.Organism(MatchOrganismCodeQuick(s.OrganismCode)),
                                                                LabDrugs(s.DrugNumber).DrugName,
                                                                s.SiteOfInfection).ToArray

                                        For index As Integer = 0 To SpecialBreakpoints.Count - 1 'Organism, orgname, partial body site and drugs here
                                            If index = 0 Then
                                                ' A new page separates this section from any section
                                                ' printed before it.
                                                If ContPrinting Then
                                                    PrintContainer.NewPage()
                                                End If
                                                ContPrinting = True
                                                PrintContainer.AddString(Resources.DiskDiffusionSpeciesSpecificBreakpoints, PrintDataContainer.Justification.Left, New Font(PreliminaryPrintFont, FontStyle.Bold), -1)
                                                PrintContainer.NewLine()

                                                PrintContainer.AddString(Resources.Organism, PrintDataContainer.Justification.Left, Nothing, codeHdrWidth)
                                                PrintContainer.AddString(Resources.Antibiotic, PrintDataContainer.Justification.OneThird_LeftJustified, Nothing, codeHdrWidth)

                                                PrintContainer.AddString(Resources.Breakpoints, PrintDataContainer.Justification.TwoThirds_LeftJustified, Nothing, narrowHdrWidth)
                                                PrintContainer.AddString(Resources.SiteOfInfection, PrintDataContainer.Justification.Right, Nothing, narrowHdrWidth)
                                                PrintContainer.NewLine()
                                                PrintContainer.AddPageBreak()
                                            End If

                                            Dim sb As SpecialBreakpoint = SpecialBreakpoints(index)
                                            PrintContainer.AddString(DynamicTranslator.Organism(MatchOrganismCodeQuick(sb.OrganismCode)), PrintDataContainer.Justification.Left, Nothing, codeHdrWidth)
                                            PrintContainer.AddString(LabDrugs(sb.DrugNumber).DrugNameComplete, PrintDataContainer.Justification.OneThird_LeftJustified, Nothing, codeHdrWidth)

                                            ' Species-specific rows pass their own breakpoint type
                                            ' and whether an SDD range is present, while default
                                            ' rows pass "General" and False.
                                            PrintContainer.AddString(FormatBreakpoints(sb.LowSpecial, sb.HighSpecial, LabDrugs(sb.DrugNumber).TestMethod, sb.BreakpointType, Not String.IsNullOrEmpty(sb.SDD_Range)), PrintDataContainer.Justification.TwoThirds_LeftJustified, Nothing, narrowHdrWidth)
                                            PrintContainer.AddString(sb.SiteOfInfection, PrintDataContainer.Justification.Right, Nothing, narrowHdrWidth)
                                            If index < SpecialBreakpoints.Count - 1 Then
                                                PrintContainer.NewLine()
                                            End If
                                        Next
                                    End If

                                    'Generate Data for MIC antibiotic's panels and breakpoints
                                    If MicBreakpoints Then

                                        ' MIC and Etest drugs share one group, sorted by name and
                                        ' then method, so the two methods of the same drug print
                                        ' next to each other.
                                        Dim sortedabx As Drug() = LabDrugs.Skip(1).Where(Function(d) d.TestMethod = Drug.TestCodes.MIC OrElse
                                                                                              d.TestMethod = Drug.TestCodes.Etest) _
                                                                                .OrderBy(Function(d) d.DrugNameComplete) _
                                                                                .ThenBy(Function(d) d.TestMethod) _
                                                                                .ToArray()


                                        For index As Integer = 0 To sortedabx.Count - 1
                                            If index = 0 Then
                                                If ContPrinting Then
                                                    PrintContainer.NewPage()
                                                End If
                                                ContPrinting = True
                                                PrintContainer.AddString(Resources.MICBreakpoints, PrintDataContainer.Justification.Left, New Font(PreliminaryPrintFont, FontStyle.Bold), -1)
                                                PrintContainer.NewLine()
                                                PrintContainer.AddString(Resources.Code, PrintDataContainer.Justification.Left, Nothing, codeHdrWidth)
                                                PrintContainer.AddString(Resources.AntibioticName, PrintDataContainer.Justification.OneThird_LeftJustified, Nothing, compoundHdrWidth)
                                                PrintContainer.AddString(Resources.Breakpoints, PrintDataContainer.Justification.ThreeFourths_LeftJustified, Nothing, breakpointHdrWidth)
                                                PrintContainer.NewLine()
                                                PrintContainer.AddPageBreak()
                                            End If

                                            Dim abx As Drug = sortedabx(index)
                                            With abx
                                                PrintContainer.AddString(.DrugCodeComplete, PrintDataContainer.Justification.Left, Nothing, codeHdrWidth)
                                                PrintContainer.AddString(.DrugNameComplete, PrintDataContainer.Justification.OneThird_LeftJustified, Nothing, compoundHdrWidth)
                                                PrintContainer.AddString(FormatBreakpoints(.LowBreakpointDefault, .HighBreakpointDefault, .TestMethod, "General", False), PrintDataContainer.Justification.ThreeFourths_LeftJustified, Nothing, breakpointHdrWidth)
                                                If index < sortedabx.Count - 1 Then
                                                    PrintContainer.NewLine()
                                                End If
                                            End With

                                        Next

                                        ' The same organism, drug and site sort as the disk
                                        ' section, with the test method added so MIC and Etest
                                        ' rows of one drug stay together.
                                        Dim sortedSpecialBps As SpecialBreakpoint() = (From s As SpecialBreakpoint In ConfigFileSpeciesSpecificBreakpoints.Skip(1)
                                    Where LabDrugs(s.DrugNumber).TestMethod = Drug.TestCodes.MIC OrElse LabDrugs(s.DrugNumber).TestMethod = Drug.TestCodes.Etest
                                    Order By DynamicTranslator.Organism(MatchOrganismCodeQuick(s.OrganismCode)),
                                         LabDrugs(s.DrugNumber).DrugName,
                                         LabDrugs(s.DrugNumber).TestMethod,
                                         s.SiteOfInfection
                                    ).ToArray

                                        For index As Integer = 0 To sortedSpecialBps.Count - 1
                                            If index = 0 Then
                                                If ContPrinting Then
                                                    PrintContainer.NewPage()
                                                End If
                                                ContPrinting = True

                                                PrintContainer.AddString(Resources.MICspeciesSpecificBreakpoints, PrintDataContainer.Justification.Left, New Font(PreliminaryPrintFont, FontStyle.Bold), -1)

                                                PrintContainer.NewLine()

                                                PrintContainer.AddString(Resources.Organism, PrintDataContainer.Justification.Left, Nothing, codeHdrWidth)
                                                PrintContainer.AddString(Resources.Antibiotic, PrintDataContainer.Justification.OneThird_LeftJustified, Nothing, codeHdrWidth)

                                                PrintContainer.AddString(Resources.Breakpoints, PrintDataContainer.Justification.TwoThirds_LeftJustified, Nothing, narrowHdrWidth)
                                                PrintContainer.AddString(Resources.SiteOfInfection, PrintDataContainer.Justification.Right, Nothing, narrowHdrWidth)

                                                PrintContainer.NewLine()
                                                PrintContainer.AddPageBreak()
                                            End If

                                            Dim sb As SpecialBreakpoint = sortedSpecialBps(index)

                                            Dim mic As String
                                            If LabDrugs(sb.DrugNumber).TestMethod = Drug.TestCodes.MIC Then
                                                mic = String.Format(" {0}", Resources.MIC)
                                            Else
                                                mic = String.Format(" {0}", Resources.Etest)
                                            End If

                                            ' Organism
                                            PrintContainer.AddString(DynamicTranslator.Organism(MatchOrganismCodeQuick(sb.OrganismCode)), PrintDataContainer.Justification.Left, Nothing, codeHdrWidth)
                                            ' The drug column shows the complete name, which
                                            ' already carries the guideline, method and potency.
                                            PrintContainer.AddString(LabDrugs(sb.DrugNumber).DrugNameComplete, PrintDataContainer.Justification.OneThird_LeftJustified, Nothing, codeHdrWidth)

                                            PrintContainer.AddString(FormatBreakpoints(sb.LowSpecial, sb.HighSpecial, LabDrugs(sb.DrugNumber).TestMethod, sb.BreakpointType, Not String.IsNullOrEmpty(sb.SDD_Range)), PrintDataContainer.Justification.TwoThirds_LeftJustified, Nothing, narrowHdrWidth)
                                            PrintContainer.AddString(sb.SiteOfInfection, PrintDataContainer.Justification.Right, Nothing, narrowHdrWidth)
                                            If index < sortedSpecialBps.Count - 1 Then
                                                PrintContainer.NewLine()
                                            End If
                                        Next

                                    End If


                                    'Print the data
                                    Dim PD As New PrintHelperXY(PrintContainer)
                                    ' PrintHelperXY draws the collected container page by page
                                    ' through PrintPage. The completion handler is attached only
                                    ' outside batch mode, and Print sends the job to the printer
                                    ' chosen above.
                                    AddHandler PrintingDocument.PrintPage, AddressOf PD.Print_This_Page
                                    If Not BatchMode Then
                                        AddHandler PrintingDocument.EndPrint, AddressOf PrintLibrary.PrintCompleted_EventHandler
                                    End If

                                    PrintingDocument.Print()
                                    GraphicsTemp.Dispose()
                                End If
                            End Using
                        End If
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Errors are reported through SystemErrorHandler, and the cursor is reset in either
            ' case.
            SystemErrorHandler(ex, "cmdPrintBreakpoints_Click", "frmAbxList", False, False, False)
        Finally
            'Restore cursor
            Cursor = Cursors.Arrow
        End Try

    End Sub

    Private Sub cmdProfiles_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ProfilesButton.Click

        ' The profile editor is shown as a modal child, and nothing is read back from it here.
        Using f As New ProfileConfiguration
            FormHelper.ShowModalChild(Me, f, False, FormStartPosition.CenterParent)
        End Using

    End Sub

    ''' <summary>
    ''' Fills the local list from LabDrugs, checks the first drug's test method (disk when there are
    ''' none), fills the guideline combo, loads breakpoints for the selected guideline and builds
    ''' the search grid. Setting a radio button raises CheckedChanged before the source list exists,
    ''' so that CreateSearchView call returns early; the explicit call at the end builds the grid.
    ''' </summary>
    Private Sub frmAbxList_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Dim breakpointReference As String

        'Restore the form to its original (unmaximized) size
        MyBase.WindowState = System.Windows.Forms.FormWindowState.Normal


        'Display the antibiotics currently in the user's antibiotic profile
        Dim drugNumber As Integer

        For drugNumber = 1 To UBound(LabDrugs)
            ' Each line is the display code padded or cut to 14 characters, a tab and the local
            ' name, in LabDrugs order, so item i shows LabDrugs(i + 1).
            lstLocalAbxList.Items.Add(Strings.Left(LabDrugs(drugNumber).DrugCodeCompleteDisplay & Space(14), 14) & vbTab & LabDrugs(drugNumber).DrugName)

        Next
        'Display the number of antibiotics in the list
        NumberOfAntibioticsLabel.Text = Resources.NumberOfAntibiotics & " = " & UBound(LabDrugs)
        AntibioticSearchTextBox.Text = String.Empty
        'View the names of local antibiotics
        lblLocalAntibiotic.Text = String.Empty

        FillAntibioticGuidelines(Me.cmbAbxGuidelinesText)

        ' A length above 1 means at least one drug, since element 0 is unused.
        If LabDrugs.Length > 1 Then
            Select Case LabDrugs(1).TestMethod
                Case Drug.TestCodes.Disk
                    DiskOptionRadioButton.Checked = True
                Case Drug.TestCodes.MIC
                    MicOptionRadioButton.Checked = True
                Case Drug.TestCodes.Etest
                    EtestOptionRadioButton.Checked = True
            End Select
        Else
            DiskOptionRadioButton.Checked = True
        End If
        ' Uses the same combo-to-array mapping as cmbAbxGuidelinesText_Leave: combo index i reads
        ' BreakpointReferences(i + 1).
        breakpointReference = BreakpointReferences(cmbAbxGuidelinesText.SelectedIndex + 1).GuidelinesVariable
        LoadGlobalBreakpoints(breakpointReference)

        ' With disk checked, the grid lists every entry with its potency; with MIC or Etest it
        ' lists one row per name.
        Me.CreateSearchView(Me.DiskOptionRadioButton.Checked)

        ' Gives the grid the focus, so the Enter key can add a row at once.
        Me.SearchableDataGridView.Select()
    End Sub

    ''' <summary>
    ''' Stores the first drug's guideline and test method as the laboratory defaults, or "CLSI" and
    ''' disk when the list is empty, so the drug at position 1 decides these defaults.
    ''' </summary>
    Private Sub frmAbxList_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Update the Laboratory with guideline/break point/ab testing method
        With Laboratory
            If UBound(LabDrugs) >= 1 Then
                '' Store the breakpoint reference
                .BreakpointReference = LabDrugs(1).DrugGuideline
                '' Store the default test method
                .DefaultTestMethod = LabDrugs(1).TestMethod

            Else
                '' Store the breakpoint reference
                .BreakpointReference = "CLSI"
                '' Store the default test method
                .DefaultTestMethod = Drug.TestCodes.Disk

            End If
        End With
    End Sub

    Private Sub lstLocalAbxList_DoubleClick(sender As Object, e As EventArgs) Handles lstLocalAbxList.DoubleClick
        RemoveAntibioticFromList()
    End Sub

    Private Sub lstLocalAbxList_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles lstLocalAbxList.SelectedIndexChanged
        'Purpose: Enables editing of a user-defined antibiotic

        Dim DrugNumberPlusOne As Integer

        ' A SelectedIndex of -1 maps to element 0, the unused slot.
        DrugNumberPlusOne = lstLocalAbxList.SelectedIndex + 1

        With LabDrugs(DrugNumberPlusOne)
            'Display the name of the local drug being edited
            lblLocalAntibiotic.Text = .DrugNameComplete
            'Enable the edit user-defined antibiotic button if a user-defined antibiotic is selected
            If Strings.Left(.DrugCode, 1) = "X" Then
                ' Only codes starting with X whose second character is "_" or a digit from 1 to 9
                ' count as user-defined, matching the X_n and Xnn codes AddAntibioticToList
                ' creates. X_3 and X12 enable the button; X0 does not.
                If Mid(.DrugCode, 2, 1) = "_" OrElse Val(Mid(.DrugCode, 2, 1)) >= 1 Then
                    EditAntibioticButton.Enabled = True
                    Exit Sub
                End If
            End If
            EditAntibioticButton.Enabled = False
        End With

    End Sub

    Private Sub lstCalnevioAbxList_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles lstCalnevioAbxList.DoubleClick

        ' AddAntibioticToList takes the drug from the grid's current row and then sets this list's
        ' selection itself.
        cmdMoveRight_Click(cmdMoveRight, New EventArgs)

    End Sub

    ''' <summary>
    ''' Fills the grid from lstCalnevioAbxList. With potencies, every entry gets a row. Without them,
    ''' each name before "(" gets one row, compared without regard to case, carrying the code of its
    ''' first entry in list order. Row 0, the user-defined entry, is always kept whole.
    ''' </summary>
    Private Sub CreateSearchView(ByVal includePotencies As Boolean)
        ' Columns added without a type hold strings, so code stores Item2 as text.
        If Me.AbxDataTable.Columns.Count = 0 Then
            Me.AbxDataTable.Columns.Add("code")
            Me.AbxDataTable.Columns.Add("desc")
        Else
            ' Clear removes the rows but keeps the columns, so the grid stays bound to the same
            ' table.
            Me.AbxDataTable.Clear()
        End If

        Try

            ' Until LoadGlobalBreakpoints has filled the list there is nothing to show, and the
            ' table has already been emptied.
            If Me.lstCalnevioAbxList.Items.Count < 1 Then
                Exit Sub
            End If

            'Ensures that grid starts scrolled to top. Adding a blank at the top to stop this behaviour is a horrible hack.
            'Problem is that the grid property for scrolling is broken until the grid is rendered.
            For i As Integer = 0 To Me.lstCalnevioAbxList.Items.Count - 1
                Dim potencyText As String = Me.lstCalnevioAbxList.Items.Item(i).ToString.Trim
                Dim in_Pos As Integer = potencyText.IndexOf(ControlChars.Tab)
                If in_Pos > 0 Then
                    Me.lstCalnevioAbxList.Items.Insert(0, "")
                End If
                Exit For
            Next

            ' HashSet to have unique non-potency entries
            Dim antibioticSet As New HashSet(Of String)(System.StringComparer.InvariantCultureIgnoreCase)

            For i As Integer = 0 To Me.lstCalnevioAbxList.Items.Count - 1
                Dim selItem As Tuple(Of String, Integer)
                selItem = DirectCast(Me.lstCalnevioAbxList.Items.Item(i), Tuple(Of String, Integer))
                If i = 0 OrElse includePotencies Then
                    Dim nr As DataRow = Me.AbxDataTable.NewRow()
                    nr("desc") = selItem.Item1
                    nr("code") = selItem.Item2
                    Me.AbxDataTable.Rows.Add(nr)
                Else
                    Dim part As String = selItem.Item1
                    If part.Contains("(") Then
                        ' The part before "(" keeps any trailing space, so the grid text stays a
                        ' prefix that FindString in AddAntibioticToList matches back to the first
                        ' entry with that name.
                        part = part.Substring(0, part.IndexOf("("))
                    End If
                    If Not antibioticSet.Contains(part) Then
                        antibioticSet.Add(part)
                        Dim nr As DataRow = Me.AbxDataTable.NewRow()
                        nr("desc") = part
                        nr("code") = selItem.Item2
                        Me.AbxDataTable.Rows.Add(nr)
                    End If
                End If
            Next


            With Me.SearchableDataGridView

                ' Layout is set only when the grid is first bound; later calls only refill the
                ' bound table.
                If .DataSource Is Nothing Then

                    .DataSource = Me.AbxDataTable
                    .RowTemplate.Height = 20
                    .Visible = True
                    ' The code column is hidden; AddAntibioticToList reads the desc text from cell
                    ' 1.
                    .Columns(0).Width = 0
                    .Columns(0).Visible = False

                    ' The header of the code column is its name "code", 4 characters long, so the
                    ' desc column is 40 pixels narrower than the grid.
                    .Columns(1).Width = Me.SearchableDataGridView.Width - (Me.SearchableDataGridView.Columns(0).HeaderText.Length * 10)
                    .ScrollBars = ScrollBars.Vertical

                    .RowHeadersVisible = False
                    .ColumnHeadersVisible = False
                    .ReadOnly = True
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    .AllowUserToAddRows = False
                    .AllowUserToOrderColumns = False
                    .AllowUserToDeleteRows = False
                    .AllowUserToResizeRows = False
                    .MultiSelect = False
                    Me.SearchableDataGridView.CellBorderStyle = DataGridViewCellBorderStyle.None
                End If
                ' With CurrentCell cleared, nothing is added until the user picks a row.
                .ClearSelection()
                .CurrentCell = Nothing
            End With

            ' Re-applies the current search text to the refilled rows; the handler does not read
            ' its KeyEventArgs, so Nothing is passed.
            Me.txtAntibioticSearch_KeyUp(Me.AntibioticSearchTextBox, Nothing) ' To apply filtering  

        Catch ex As Exception
            SystemErrorHandler(ex, "CreateSearchView", "frmAbxList", False, False, False)
        End Try

    End Sub

    ''' <summary>
    ''' Shows a row only if every distinct non-blank search term begins some word of its desc text.
    ''' Words are compared ignoring case and accents in the current culture. For example, "amo cla"
    ''' shows "Amoxicillin/Clavulanic acid" but hides "Amoxicillin". An empty box shows every row,
    ''' and the first visible row is scrolled to the top.
    ''' </summary>
    Private Sub txtAntibioticSearch_KeyUp(sender As Object, e As KeyEventArgs) Handles AntibioticSearchTextBox.KeyUp
        Dim searchText As String() = Me.AntibioticSearchTextBox.Text.Split(" "c)
        Dim searchTerms As String() = searchText.Where(Function(term) Not String.IsNullOrWhiteSpace(term)).Distinct().ToArray
        ' CurrentCell is cleared before rows are hidden, because a bound DataGridView refuses to
        ' hide the row at its current position.
        Me.SearchableDataGridView.ClearSelection()
        Me.SearchableDataGridView.CurrentCell = Nothing
        Dim fi As Integer = -1
        For Each r As DataGridViewRow In Me.SearchableDataGridView.Rows
            ' Normalise the row values so e.g. AMOX-CLAV is considered to contain the search terms "amox" and "clav"
            Dim value As String = DatabaseHelper.NullSafeString(r.Cells("desc").Value).Replace("(", String.Empty).Replace(")", String.Empty).Replace("-", " ").Replace("/", " ")
            ' Parentheses are removed and hyphens and slashes become spaces before splitting, so
            ' each word can be matched separately.
            Dim rowComponents As List(Of String) = value.Split(" "c).Distinct().ToList()
            r.Visible = searchTerms.Count = 0 OrElse searchTerms.All(Function(searchTerm) rowComponents.Any(Function(rowComponent)
                                                                                                                If (rowComponent.Length < searchTerm.Length) Then
                                                                                                                    Return False
                                                                                                                End If
                                                                                                                Dim segment As String = rowComponent.Substring(0, searchTerm.Length)
                                                                                                                Return String.Compare(segment, searchTerm, Globalization.CultureInfo.CurrentCulture, Globalization.CompareOptions.IgnoreCase Or Globalization.CompareOptions.IgnoreNonSpace) = 0
                                                                                        End Function))
            ' Remembers the first row left visible, so the grid can scroll to it.
            If fi = -1 AndAlso r.Visible Then
                fi = r.Index
            End If
        Next
        If fi <> -1 Then
            ' FirstDisplayedScrollingRowIndex must name a visible row, and fi is only set to a row
            ' that was made visible.
            Me.SearchableDataGridView.FirstDisplayedScrollingRowIndex = fi
        End If
    End Sub

    Private Sub dgvSearch_DoubleClick(sender As Object, e As EventArgs) Handles SearchableDataGridView.DoubleClick
        ' A double-click on the grid adds its current row through the add button's Click handler.
        cmdMoveRight_Click(Me.cmdMoveRight, New EventArgs)
    End Sub

    Private Sub ExpertRulesButton_Click(sender As Object, e As EventArgs) Handles ExpertRulesButton.Click
        Using f As New ExpertRulesConfiguration(Laboratory.AMR_EngineConfig, False)
            ' The laboratory's AMR_EngineConfig is replaced with the dialog's result only when the
            ' dialog returns OK.
            If FormHelper.ShowModalChild(Me, f, False, FormStartPosition.CenterParent) = System.Windows.Forms.DialogResult.OK Then
                Laboratory.AMR_EngineConfig = f.RetrieveFormOptions()
            End If

        End Using
    End Sub

    ''' <summary>
    ''' All three method buttons share this handler. The button being cleared also raises
    ''' CheckedChanged, so only the newly checked one rebuilds the grid, showing potencies for disk
    ''' and one row per name for MIC and Etest.
    ''' </summary>
    Private Sub MethodRadioButtons_CheckedChanged(sender As Object, e As EventArgs) Handles DiskOptionRadioButton.CheckedChanged, MicOptionRadioButton.CheckedChanged, EtestOptionRadioButton.CheckedChanged
        Dim rb As RadioButton = CType(sender, RadioButton)
        If rb.Checked Then
            CreateSearchView(rb Is DiskOptionRadioButton)
        End If
    End Sub

End Class
End Namespace
