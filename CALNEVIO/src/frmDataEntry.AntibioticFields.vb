' Builds the form's list of antibiotic data entry drugs and adjusts the display when a text box
' gains focus. SetupAntibioticFields first matches each antibiotic field to a lab drug. It then
' resolves the remaining fields against the antibiotics table using the code, guideline, method
' and potency embedded in each field name. Finally it trims the shared m_ arrays to the number of
' drugs built and remaps species breakpoints to data entry drug indexes. m_DrugToField links each
' data entry drug back to its field. TextBoxGotFocus takes the focused box's Tag as the current
' field, calls AdjustDataEntryPosition and then shows or hides the value list and the search
' panels.
Option Strict Off
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace CALNEVIO
Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form

    'Module name

    Private Sub SetupAntibioticFields()

        'Define drug code lists for setup
        Dim intAntibioticNumber As Integer
        Dim intLabDrug, intIsolate, intField, intPanel, intNumAbx, intTestMethod As Integer
        Dim strErrDrugList As String = String.Empty
        Dim strDrugCode As String = String.Empty
        Dim strTempDefault, strGuideline, strMethodCode, strPotencyCheck As String
        Dim intTemp As Integer
        Dim booAllDefaults, booFirstFound, booDrugOK As Boolean
        Dim retrDrugList() As Integer = {}
        Dim retrWHON5List() As String = {}
        Dim retrWHON4List() As String = {}
        Dim retrWHOList() As String = {}
        Dim retrDrugInitEnglish() As String = {}
        Dim retrPotencyList() As String = {}

        ' Any run-time error jumps to ErrorHandler, which reports it and leaves the sub, so arrays
        ' resized up to that point stay partly filled.
        On Error GoTo ErrorHandler

        'Set up array to store data entry drugs (drugs with codes defined in the config table)
        ReDim m_DataEntryDrugs(m_NumDrugsInFile)
        ReDim m_DataEntryCurrentDrugs(m_NumDrugsInFile)
        ReDim g_BactrackComment(UBound(m_DataEntryDrugs))

        'Set up array to transfer data entry drugs to data fields
        ReDim m_DrugToField(m_NumDrugsInFile)

        'Set up array to store which panels each drug is in
        ReDim m_DataEntryDrugPanels(20, m_NumDrugsInFile)
        ReDim m_DataEntryDrugPanelsSelective(20, m_NumDrugsInFile)
        ReDim m_DataEntryDrugPanelsSelectiveCurrent(20, m_NumDrugsInFile)
        ReDim m_DrugNumberInPanelSequence(2, m_NumDrugsInFile)

        ' booFound marks the fields matched to a lab drug in the first pass, so the second pass
        ' only handles the rest; like DataEntryFields, it is used from index 1.
        Dim booFound(UBound(DataEntryFields)) As Boolean
        ' intIsolate counts data entry drugs across both passes, so each new drug takes the next
        ' slot, starting at 1.
        intIsolate = 0
        ' For each drug in the lab's list:
        For intLabDrug = 1 To UBound(g_LabDrugs)
            ' For each field (at least those of type antibiotic):
            For intField = 1 To UBound(DataEntryFields)
                If DataEntryFields(intField).dbType = FieldTypes.Antibiotic Then
                    ' A field matches a lab drug when its name equals the drug's full code; Exit
                    ' For stops at the first such field, so each lab drug fills at most one slot.
                    If DataEntryFields(intField).dbName = g_LabDrugs(intLabDrug).DrugCodeComplete Then
                        booFound(intField) = True
                        intIsolate = intIsolate + 1
                        m_DataEntryDrugs(intIsolate) = g_LabDrugs(intLabDrug)
                        ' Panel membership is copied from the lab drug's column to the new data
                        ' entry column for rows 1 to g_NumPanels only.
                        For intPanel = 1 To g_NumPanels
                            m_DataEntryDrugPanels(intPanel, intIsolate) = g_DrugPanels(intPanel, intLabDrug)
                            m_DataEntryDrugPanelsSelective(intPanel, intIsolate) = g_DrugPanelsSelective(intPanel, intLabDrug)
                            m_DataEntryDrugPanelsSelectiveCurrent(intPanel, intIsolate) = g_DrugPanelsSelective(intPanel, intLabDrug)
                        Next
                        m_DataEntryDrugPanels(0, intIsolate) = intIsolate
                        ' Row 0 of the panel table is left holding -1 for each drug matched in
                        ' this pass.
                        m_DataEntryDrugPanels(0, intIsolate) = -1
                        m_DrugToField(intIsolate) = intField
                        Exit For
                    End If
                End If
            Next
        Next
        ' The antibiotics list for the fields left over: one entry per record of the antibiotics
        ' table, so intAntibioticNumber below is the drug's position in that list.
        With g_rstAntibioticsTable
            intNumAbx = .RecordCount
            ' The arrays are sized RecordCount and filled from index 1, so slot 0 stays empty.
            ReDim retrDrugList(intNumAbx), retrWHON5List(intNumAbx), retrWHON4List(intNumAbx), retrWHOList(intNumAbx), retrDrugInitEnglish(intNumAbx), retrPotencyList(intNumAbx)
            ' MoveFirst is skipped on an empty table, where the loop below does not run at all.
            If intNumAbx > 0 Then .MoveFirst()
            For intAntibioticNumber = 1 To intNumAbx
                ' Val turns the formatted field into a number, so an empty or non-numeric
                ' ABX_NUMBER gives 0.
                retrDrugList(intAntibioticNumber) = Val(String.Format("{0}", .Fields("ABX_NUMBER").Value))
                retrWHON5List(intAntibioticNumber) = String.Format("{0}", .Fields("WHON5_CODE").Value)
                retrWHON4List(intAntibioticNumber) = String.Format("{0}", .Fields("WHON4_CODE").Value)
                retrWHOList(intAntibioticNumber) = String.Format("{0}", .Fields("WHO_CODE").Value)
                retrDrugInitEnglish(intAntibioticNumber) = String.Format("{0}", .Fields("ANTIBIOTIC").Value)
                retrPotencyList(intAntibioticNumber) = String.Format("{0}", .Fields("POTENCY").Value)
                .MoveNext()
            Next intAntibioticNumber
        End With
        ' For each data entry field of type antibiotic but not yet detected:
        For intField = 1 To UBound(DataEntryFields)
            ' Each remaining field name is read by position: characters 1-3 give the drug code, 5
            ' the guideline, 6 the method and, for disk tests, 7 onward the potency. For example,
            ' ABC_ND10 gives code ABC, guideline N, method D (0) and potency 10.
            If DataEntryFields(intField).dbType = FieldTypes.Antibiotic And Not booFound(intField) Then
                booDrugOK = False
                strDrugCode = Strings.Left(DataEntryFields(intField).dbName, 3)
                strGuideline = Mid(DataEntryFields(intField).dbName, 5, 1)
                strMethodCode = Mid(DataEntryFields(intField).dbName, 6, 1)
                strTempDefault = String.Empty
                ' A method letter other than D, M or E leaves intTestMethod as set for the
                ' previous field; only D sets a default potency, so M and E fields keep it empty.
                Select Case UCase(strMethodCode)
                    Case "D"
                        intTestMethod = 0
                        strTempDefault = Mid(DataEntryFields(intField).dbName, 7)
                    Case "M"
                        intTestMethod = 1
                    Case "E"
                        intTestMethod = 2
                End Select

                ' Codes starting with X get an entry built from the field alone, with no table
                ' lookup, no DrugGuideline assigned and zero breakpoint defaults.
                Select Case Strings.Left(strDrugCode, 1)
                    Case "X"
                        booDrugOK = True
                        intIsolate = intIsolate + 1
                        With m_DataEntryDrugs(intIsolate)
                            .DrugCode = strDrugCode
                            .DrugCodeCalnevio4 = .DrugCode
                            .DrugCodeDisplay = .DrugCode
                            .DiskPotency = strTempDefault
                            .TestMethod = intTestMethod
                            .DrugCodeComplete = DataEntryFields(intField).dbName
                            .DrugCodeCompleteDisplay = .DrugCodeComplete
                            .WhoListPosition = 0
                            .DrugNameEnglish = strDrugCode
                            .DrugName = strDrugCode
                            .OldNcclsNumber = 0
                            .LowBreakpointDefault = 0
                            .HighBreakpointDefault = 0
                        End With
                    Case Else
                        ' Every table row whose WHON5 code equals the field's code writes into the
                        ' same slot, which is allocated at the first match only. Later matches
                        ' overwrite it, so the last match wins unless a potency match stops the
                        ' scan first.
                        booFirstFound = True
                        For intAntibioticNumber = 1 To intNumAbx
                            If strDrugCode = retrWHON5List(intAntibioticNumber) Then
                                booDrugOK = True
                                If booFirstFound Then
                                    booFirstFound = False
                                    intIsolate = intIsolate + 1
                                End If
                                With m_DataEntryDrugs(intIsolate)
                                    .DrugCode = strDrugCode
                                    .DrugCodeCalnevio4 = retrWHON4List(intAntibioticNumber)
                                    ' A blank WHO code falls back to the field's own three-letter
                                    ' code for display.
                                    If retrWHOList(intAntibioticNumber) <> String.Empty Then
                                        .DrugCodeDisplay = retrWHOList(intAntibioticNumber)
                                    Else
                                        .DrugCodeDisplay = .DrugCode
                                    End If
                                    .DiskPotency = strTempDefault
                                    .DrugGuideline = GetGuidelines(strGuideline)
                                    .TestMethod = intTestMethod
                                    .DrugCodeComplete = DataEntryFields(intField).dbName
                                    .DrugCodeCompleteDisplay = MakeDrugCodeComplete(.DrugCodeDisplay, .DrugGuideline, .TestMethod, .DiskPotency, False)
                                    .WhoListPosition = intAntibioticNumber
                                    .DrugNameEnglish = StripParenth(retrDrugInitEnglish(intAntibioticNumber))
                                    .DrugName = ivAbxDictTranslate(.DrugNameEnglish)
                                    .OldNcclsNumber = retrDrugList(intAntibioticNumber)
                                    Dim strDefaultLowR As String = String.Concat(strGuideline, "_", strMethodCode, "R")
                                    Dim strDefaultHighS As String = String.Concat(strGuideline, "_", strMethodCode, "S")
                                    Select Case .TestMethod
                                        ' For disk tests, a low default of 1 or a high default of
                                        ' -1 is reset to 0; the other methods keep theirs.
                                        Case 0
                                            'Reset some defaults
                                            If .LowBreakpointDefault = 1 Then .LowBreakpointDefault = 0
                                            If .HighBreakpointDefault = -1 Then .HighBreakpointDefault = 0
                                        Case 1
                                        Case 2
                                    End Select
                                    ' The table potency is shortened to compare with the field's:
                                    ' 1000 or more keeps its first digit plus g (1000 gives 1g), 0
                                    ' gives empty, and other values keep their first three
                                    ' characters (30 gives 30, 1.25 gives 1.2).
                                    Select Case Val(retrPotencyList(intAntibioticNumber))
                                        Case Is >= 1000
                                            strPotencyCheck = Strings.Left(Trim(Str(Val(retrPotencyList(intAntibioticNumber)))), 1) & "g"
                                        Case 0
                                            strPotencyCheck = String.Empty
                                        Case Else
                                            strPotencyCheck = Strings.Left(Trim(Str(Val(retrPotencyList(intAntibioticNumber)))), 3)
                                    End Select
                                    ' When the field's potency equals the cleaned table potency,
                                    ' the current row is taken as the match and scanning stops.
                                    If strTempDefault = ValidateDBaseFieldName(strPotencyCheck) Then
                                        Exit For
                                    End If
                                End With
                            End If
                        Next intAntibioticNumber
                End Select
                ' Fields with no code definition still get a slot, so every antibiotic field has a
                ' drug. Their names are collected for the warning, and their display names are
                ' built from the quoted full code.
                If Not booDrugOK Then
                    intIsolate = intIsolate + 1
                    With m_DataEntryDrugs(intIsolate)
                        If strErrDrugList = String.Empty Then
                            strErrDrugList = DataEntryFields(intField).dbName
                        Else
                            strErrDrugList = strErrDrugList & ", " & DataEntryFields(intField).dbName
                        End If
                        .DrugCode = Strings.Left(DataEntryFields(intField).dbName, 3)
                        .DrugCodeCalnevio4 = .DrugCode
                        .DrugCodeDisplay = .DrugCode
                        .DrugGuideline = GetGuidelines(Mid(DataEntryFields(intField).dbName, 5, 1))
                        .DiskPotency = Mid(DataEntryFields(intField).dbName, 7)
                        .OldNcclsNumber = 0
                        .WhoListPosition = 0
                        Select Case Mid(DataEntryFields(intField).dbName, 6, 1)
                            Case "D"
                                .TestMethod = 0
                            Case "M"
                                .TestMethod = 1
                            Case "E"
                                .TestMethod = 2
                        End Select
                        .LowBreakpointDefault = 0
                        .HighBreakpointDefault = 0
                        ' DrugCodeComplete is rebuilt from the parts just parsed, with True as the
                        ' last argument, and the drug names reuse that result.
                        .DrugCodeComplete = MakeDrugCodeComplete(.DrugCode, .DrugGuideline, .TestMethod, .DiskPotency, True)
                        .DrugCodeCompleteDisplay = .DrugCodeComplete
                        .DrugNameEnglish = .DrugCodeComplete
                        .DrugName = .DrugCodeComplete
                        .DrugNameCompleteEnglish = MakeDrugNameComplete("""" & .DrugNameEnglish & """", .DrugGuideline, .TestMethod, .DiskPotency)
                        .DrugNameComplete = MakeDrugNameComplete("""" & .DrugName & """", .DrugGuideline, .TestMethod, .DiskPotency)
                    End With
                Else
                    With m_DataEntryDrugs(intIsolate)
                        ' For resolved drugs, the full names and the full code are rebuilt from
                        ' the stored parts; this replaces the raw field name stored earlier with
                        ' MakeDrugCodeComplete's result.
                        .DrugNameCompleteEnglish = MakeDrugNameComplete(.DrugNameEnglish, .DrugGuideline, .TestMethod, .DiskPotency)
                        .DrugNameComplete = MakeDrugNameComplete(.DrugName, .DrugGuideline, .TestMethod, .DiskPotency)
                        .DrugCodeComplete = MakeDrugCodeComplete(.DrugCode, .DrugGuideline, .TestMethod, .DiskPotency, True)
                        m_DrugToField(intIsolate) = intField
                    End With
                End If
                'Set up field pointer to drugs for transfer of data between data entry and data fields
                m_DrugToField(intIsolate) = intField
            End If
        Next intField
        ' From here m_NumDrugsInFile holds the count actually built; the Preserve resizes drop the
        ' unused tail slots and keep the filled ones.
        m_NumDrugsInFile = intIsolate
        ReDim Preserve m_DataEntryDrugs(m_NumDrugsInFile)
        ReDim Preserve m_DataEntryCurrentDrugs(m_NumDrugsInFile)
        ReDim Preserve m_DrugToField(m_NumDrugsInFile)
        ReDim Preserve m_DataEntryDrugPanels(20, m_NumDrugsInFile)
        'Set up array to store which drugs are in each panel
        For intPanel = 1 To g_NumPanels
            ' booAllDefaults is set when any drug has a nonzero entry for this panel. A panel with
            ' no such entry gets each drug's own index, so it lists every drug in order. For
            ' example, with four drugs and an empty panel 3, its column becomes 1, 2, 3, 4.
            booAllDefaults = False
            For intIsolate = 1 To UBound(m_DataEntryDrugs)
                If m_DataEntryDrugPanels(intPanel, intIsolate) <> 0 Then
                    booAllDefaults = True
                    Exit For
                End If
            Next
            If Not booAllDefaults Then
                For intIsolate = 1 To UBound(m_DataEntryDrugs)
                    m_DataEntryDrugPanels(intPanel, intIsolate) = intIsolate
                Next
            End If
        Next
        'Store the data entry species breakpoints
        ReDim m_DataEntrySpeciesBreakpoints(UBound(g_SpeciesBreakpoint))
        ' intTemp counts copied breakpoints. Each species breakpoint is copied once per data entry
        ' drug whose full code matches that of the lab drug it points to, and DrugNumber changes
        ' from the lab index to the data entry index.
        intTemp = 0
        For intField = 1 To UBound(g_SpeciesBreakpoint)
            For intIsolate = 1 To UBound(m_DataEntryDrugs)
                If m_DataEntryDrugs(intIsolate).DrugCodeComplete = g_LabDrugs(g_SpeciesBreakpoint(intField).DrugNumber).DrugCodeComplete Then
                    intTemp = intTemp + 1
                    With m_DataEntrySpeciesBreakpoints(intTemp)
                        .OrganismCode = g_SpeciesBreakpoint(intField).OrganismCode
                        .DrugCodeComplete = g_SpeciesBreakpoint(intField).DrugCodeComplete
                        .DrugNumber = intIsolate
                        .LowSpecial = g_SpeciesBreakpoint(intField).LowSpecial
                        .HighSpecial = g_SpeciesBreakpoint(intField).HighSpecial
                        .SiteOfInfection = g_SpeciesBreakpoint(intField).SiteOfInfection
                    End With
                End If
            Next
        Next
        ' Trimming to intTemp leaves only slot 0 when no breakpoint matched.
        ReDim Preserve m_DataEntrySpeciesBreakpoints(intTemp)
        ' A single warning lists all unresolved field names, separated by commas, after setup
        ' finishes.
        If strErrDrugList <> String.Empty Then
            warningMsg(ivDictTranslate("Code definitions were not found for the following antibiotics:") & vbCrLf & vbCrLf & _
                strErrDrugList)
        End If
        Exit Sub

ErrorHandler:
        errMsg(Err, "SetupAntibioticFields", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Sets the current field from the focused text box's Tag, then chooses which helper panels to
    ''' show for that field.
    ''' </summary>
    Private Sub TextBoxGotFocus()
        Dim strErrDescription As String
        On Error GoTo ErrorHandler

        ' These two lines run before the TextBox check, so any focus change shows the value list
        ' and hides the search grid.
        lstValueList.Visible = True
        dgvSearch.Visible = False

        If Not TypeOf Me.ActiveControl Is TextBox Then Exit Sub
        ' The Tag holds the field index as text, and Val gives 0 for an empty or non-numeric Tag;
        ' m_FieldTextBoxNumber then maps that field to its box number.
        m_CurrentDataEntryField = CInt(Val(Me.ActiveControl.Tag))
        m_CurrentTextBoxNumber = m_FieldTextBoxNumber(CInt(Val(Me.ActiveControl.Tag)))

        'Set the position of the displayed fields
        AdjustDataEntryPosition()

        ' An empty search box means the list is rebuilt for the new field; otherwise only the
        ' search text is cleared and the list stays as it was.
        If txtSearchValue.Text = String.Empty Then
            'Create table of possible field values
            AddTessFieldNames(DataEntryFields(m_CurrentDataEntryField).dbName, lstValueList)

            'Display possibilities in list box
            UpdateValueList(m_CurrentDataEntryField, DataEntryFields, DataEntryFields(m_CurrentDataEntryField).dbName, _
                            DataEntryFields(m_CurrentDataEntryField).dbType, ivFieldDictTranslate(DataEntryFields(m_CurrentDataEntryField).Description), _
                            lstValueList, CStr(ListLengthBox.SelectedItem), DataEntryFields(m_CurrentDataEntryField).dbLength, m_OriginType, False, m_DataEntryOrg.Code)
        Else
            txtSearchValue.Text = String.Empty
        End If

        ' Antibiotic fields use the selective reporting frame instead of the search panel.
        If IsAntibioticField(DataEntryFields(m_CurrentDataEntryField).dbName) Then
            pnlSearch.Visible = False
            fraSelectiveAntibioticReporting.Visible = True
        Else
            fraSelectiveAntibioticReporting.Visible = False
            ' The search panel appears only when the list has a non-blank first item; AndAlso
            ' keeps GetItemString from reading an empty list.
            If lstValueList.Items.Count >= 1 AndAlso VB6.GetItemString(lstValueList, 0) <> String.Empty Then
                pnlSearch.Visible = True
                pnlSearch.BringToFront()
            Else
                ' When there is no usable list, text box 11 or a panel placed in fraValidEntries
                ' shows the panel's container; any other field hides the panel.
                If m_CurrentTextBoxNumber = 11 Or pnlSearch.Parent.Name = "fraValidEntries" Then
                    pnlSearch.Parent.Visible = True
                Else
                    pnlSearch.Visible = False
                End If
            End If
        End If

        Select Case DataEntryFields(m_CurrentDataEntryField).dbName
            Case "ORGANISM"
                ListLengthBox.Visible = True
            Case "SPEC_TYPE"
                ' For SPEC_TYPE the length selector appears only when the country code is ARG or
                ' GlassMode is on.
                ListLengthBox.Visible = Laboratory.CountryCode = "ARG" OrElse Laboratory.GlassMode
            Case Else
                ListLengthBox.Visible = False
        End Select

        Exit Sub

ErrorHandler:
        strErrDescription = Err.Description
        errMsg(Err, "TextBoxGotFocus", MODULE_NAME, False, False)
        ' Resume Next reports the error and then continues with the statement after the failing
        ' one, so the rest of the panel setup still runs.
        Resume Next
        Resume

    End Sub

    ''' <summary>
    ''' Works in twips converted from pixel Top values, and caps the data entry picture at 90% of
    ''' the form height.
    ''' </summary>
    Private Sub AdjustDataEntryPosition()
        'Set the position of the displayed fields
        Dim y_location As Integer
        Dim y_oversize As Integer
        ' Field 0 means no field is current, so there is nothing to position.
        If m_CurrentDataEntryField = 0 Then Exit Sub
        Select Case DataEntryFields(m_CurrentDataEntryField).dbType
            Case FieldTypes.Antibiotic
                ' Antibiotic boxes sit one container deeper, so the grandparent's Top is also
                ' added to reach the same reference point as other fields.
                y_location = VB6.PixelsToTwipsY(CInt(Me.ActiveControl.Parent.Parent.Top)) + VB6.PixelsToTwipsY(CInt(Me.ActiveControl.Parent.Top)) + VB6.PixelsToTwipsY(CInt(Me.ActiveControl.Top))
            Case Else
                y_location = VB6.PixelsToTwipsY(CInt(Me.ActiveControl.Parent.Top)) + VB6.PixelsToTwipsY(CInt(Me.ActiveControl.Top))
        End Select
        y_oversize = VB6.PixelsToTwipsY(CInt(Me.picDataEntry.Top)) + y_location
        ' For example, on a form 1000 pixels high, a picture 950 pixels high is cut to 900, while
        ' a smaller picture is left unchanged.
        If (Me.picDataEntry.Height > (Me.Height * 0.9)) Then
            Me.picDataEntry.Height = Me.Height * 0.9
        End If
    End Sub
End Class
End Namespace
