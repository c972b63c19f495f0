' Builds a laboratory configuration for ECDC TESSy (EARSS) antimicrobial-resistance reporting, or
' brings an existing one up to date. For a new laboratory it resets defaults and asks for a
' breakpoint guideline. It then fills the shared drug list and panel-membership arrays for three
' test methods, optionally adds a cefoxitin disk with special breakpoints for organism code sau,
' and recomputes breakpoints and profile names. Both paths then merge the TESSy module's data
' fields into the shared field list, ahead of the antibiotic fields, and set up the hospital
' department code table. Its results are the state it leaves in shared arrays, the Departments
' table and the Laboratory object, and it returns True only when it reaches the end.
Namespace CALNEVIO
Partial Friend Class MDICalnevio
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only after every step finishes; declining a prompt, cancelling a dialog or a
    ''' run-time error all return the default False. UpdateEarssLab chooses the path: True updates
    ''' the loaded laboratory and False creates a new one. Although it is passed ByRef, it is only
    ''' read here.
    ''' </summary>
    Private Function CreateUpdateLabEarss(ByRef UpdateEarssLab As Boolean) As Boolean
        Dim drugCount As Integer
        Dim userCancelled As Boolean
        Dim FoundBreakpoint As Boolean
        Dim lowBreak As Integer
        Dim highBreak As Integer
        Dim KnownCarb As Boolean
        Dim KnownPCR_McA As Boolean
        Dim knownPBP2 As Boolean
        Dim drugNum As Integer
        Dim j As Integer
        Dim i As Integer

        Dim Msg As String = ""
        Dim defaultLaboratoryCode As String = ""
        Dim defaultCountryCode As String = ""
        Dim defaultLaboratoryName As String = ""

        Dim Testcode As String = ""
        Dim TestMethod As Integer
        Dim storeAllMethods As Boolean

        Dim Guideline As String = ""
        Dim DiskpotencyStr As String = ""
        Dim defaultValue As String = ""
        Dim lastDrugNum As Integer

        Dim CefoxitinTesting As String = ""
        Dim TestmethodStr As String = ""

        Dim TessyFields() As DataField = {}
        Dim FoundField As Boolean
        Dim emptyField As New DataField

        Dim TableList() As CodeText = {}
        Dim FoundDefault As Boolean

        Dim updateType As String = ""
        Dim drug As New Drug

        ' Any run-time error jumps to ErrHandler, which clears the antibiotic table filter before
        ' reporting, so a failure during the filtered lookups below does not leave the shared
        ' recordset filtered.
        On Error GoTo ErrHandler

        'Save the current laboratory location
        defaultCountryCode = Laboratory.CountryCode
        ' These values are captured before CreateNewLabDefault and the dialogs run, so the
        ' new-laboratory path can write the location back at its end.
        defaultLaboratoryCode = Laboratory.LaboratoryCode
        defaultLaboratoryName = Laboratory.LaboratoryName

        If UpdateEarssLab Then
            'Updating a previous lab
            'Ask user if wants to update
            updateType = "2010"

            Msg = Laboratory.LaboratoryName & vbCr & vbCr
            Msg = Msg & "Do you want to update this laboratory with the most recent ECDC TESSy AMR data fields and codes?"
            Msg = Msg & vbCr & vbCr
            Select Case updateType
                Case "2001"
                    Msg = Msg & "This routine will not modify your antibiotic list." & vbCr
                    Msg = Msg & "To include additional antibiotics, go to 'Laboratory configuration', 'Antibiotics'."
                Case "2004"
                    Msg = Msg & "This routine will add:" & vbCr
                    Msg = Msg & "    S. pneumoniae serotype" & vbCr
                    Msg = Msg & "    PBP2a agglutination (EARSS_PBP2)" & vbCr
                    Msg = Msg & "    Cefoxitin disk for MRSA screening"
                Case "2010"
                    'added carbapenemase 7/5/2011
                    'Check if user already has fields.  If so, inform and return
                    For drugNum = 1 To UBound(g_LabDataFields)
                        With g_LabDataFields(drugNum)
                            Select Case .dbName
                                Case "CARBAPENEM"
                                    KnownCarb = True
                                Case "EARSS_MECA", "MECA_PCR"
                                    KnownPCR_McA = True
                                Case "EARSS_PBP2", "PBP2A_AGGL"
                                    knownPBP2 = True
                            End Select
                        End With
                    Next drugNum

                    ' When all three fields already exist, the message is rebuilt from the
                    ' laboratory name alone and shown for information. The method then returns
                    ' False whichever button is pressed, so nothing is changed.
                    If KnownCarb AndAlso KnownPCR_McA AndAlso knownPBP2 Then
                        Msg = Laboratory.LaboratoryName & vbCr & vbCr
                        Msg = Msg & "Your laboratory is up-to-date." & vbCr
                        Msg = Msg & "No modifications are required."
                        MsgBox(Msg, MsgBoxStyle.OkCancel, ivDictTranslate("Update a TESSy laboratory"))

                        Return False
                    End If

                    ' Only the missing fields are listed. For example, a laboratory that has
                    ' CARBAPENEM and EARSS_MECA but no PBP2a field sees just the latex
                    ' agglutination line.
                    Msg = Msg & "This routine will add:" & vbCr
                    If KnownCarb = False Then Msg = Msg & "    Carbapenemase" & vbCr
                    If KnownPCR_McA = False Then Msg = Msg & "    PCR for MecA" & vbCr
                    If knownPBP2 = False Then Msg = Msg & "    PBP2a latex agglutination" & vbCr

                    Dim response As MsgBoxResult
                    ' Yes falls through to the TESSy field merge further down; No leaves the
                    ' laboratory untouched.
                    response = MsgBox(Msg, MsgBoxStyle.YesNo, ivDictTranslate("Update a TESSy laboratory"))
                    If response = MsgBoxResult.No Then
                        Return False
                    End If
            End Select

        Else
            'Create a new EARSS laboratory default file
            CreateNewLabDefault(False)

            'Set institution code length to EARSS length
            Dim countryCodeFound As Boolean = False
            ' Only the first INSTITUT field is shortened to 6 characters; the flag stops the scan
            ' once it is found.
            For drugNum = 1 To UBound(g_LabDataFields)
                With g_LabDataFields(drugNum)
                    Select Case .dbName
                        Case "INSTITUT"
                            .dbLength = 6
                            countryCodeFound = True
                    End Select
                End With
                If countryCodeFound Then Exit For
            Next drugNum

            Using dlg As New frmGetConfigurationDetail
                dlg.LoadForm("GUIDELINES", Guideline)
                FormHelper.ShowModalChild(Me, dlg)
                dlg.RetrieveFormOptions(Guideline)
            End Using
            ' The dialog writes the chosen guideline back into Guideline. An empty value means the
            ' user cancelled, so the method stops before any drug array is resized.
            If Guideline <> String.Empty Then
                ' The mapped guideline is used both as each drug's guideline and, below, as the
                ' column name looked up in the antibiotics table.
                Guideline = GetGuidelines(Guideline)
            Else
                userCancelled = True
                Return False
            End If

            'Extra room for up to 3 drug methods
            lastDrugNum = 36
            ' Sized for 36 drugs times 3 test methods, which is 108 slots, since at most one entry
            ' per drug and method is stored. The arrays are trimmed to the real count after the
            ' loop.
            ReDim g_LabDrugs(lastDrugNum * 3)

            ReDim g_DrugPanels(g_NumPanels, lastDrugNum * 3)
            ReDim g_DrugPanelsSelective(g_NumPanels, lastDrugNum * 3)
            ReDim g_ExpertRulesAbxPanels(g_NumPanels)

            'UPDATED 10/26/01 - For each method
            '   Updated to load all default antibiotics
            For TestMethod = 0 To 2
                For drugNum = 1 To lastDrugNum

                    ' Flags are reset for every drug. storeAllMethods keeps the drug in the
                    ' method-2 pass, and the other flags pick the panels it joins.
                    storeAllMethods = False

                    Dim disk As Boolean = False
                    Dim sir As Boolean = False
                    Dim agar As Boolean = False
                    Dim mic As Boolean = False
                    Dim compForm3 As Boolean = False
                    Dim compForm1 As Boolean = False
                    Dim ndm1 As Boolean = False

                    Select Case drugNum
                        Case 1
                            'AMK
                            Testcode = "AMK"
                            mic = True
                            compForm3 = True
                            compForm1 = True

                        Case 2
                            'AMX
                            Testcode = "AMX"
                            mic = True
                            compForm3 = True
                            agar = True

                        Case 3
                            'AMP
                            Testcode = "AMP"
                            mic = True
                            compForm3 = True
                            agar = True

                        Case 4
                            'CTX
                            Testcode = "CTX"
                            storeAllMethods = True
                            sir = True
                            mic = True
                            compForm3 = True

                        Case 5
                            'FOX
                            Testcode = "FOX"
                            disk = True

                        Case 6
                            'CAZ
                            Testcode = "CAZ"
                            mic = True
                            compForm3 = True
                            compForm1 = True

                        Case 7
                            'CRO
                            Testcode = "CRO"
                            storeAllMethods = True
                            sir = True
                            mic = True
                            compForm3 = True


                        Case 8
                            'CIP
                            Testcode = "CIP"
                            storeAllMethods = True
                            disk = True
                            sir = True
                            mic = True
                            compForm3 = True
                            compForm1 = True
                            ndm1 = True
                        Case 9
                            'CLI
                            Testcode = "CLI"
                            disk = True
                            sir = True
                        Case 10
                            'ERY
                            Testcode = "ERY"
                            disk = True
                            sir = True
                            agar = True

                        Case 11
                            'FUS
                            Testcode = "FUS"
                            disk = True

                        Case 12
                            'GEN
                            Testcode = "GEN"
                            disk = True
                            mic = True
                            compForm3 = True
                            agar = True
                            compForm1 = True
                            ndm1 = True

                        Case 13
                            'GEH
                            Testcode = "GEH"
                            agar = True
                        Case 14
                            'IPM
                            Testcode = "IPM"
                            mic = True
                            compForm3 = True
                            compForm1 = True
                            ndm1 = True

                        Case 15
                            'LVX
                            Testcode = "LVX"
                            sir = True
                            compForm3 = True
                            compForm1 = True
                            ndm1 = True
                        Case 16
                            'LNZ
                            Testcode = "LNZ"
                            disk = True
                            agar = True

                        Case 17
                            'MEM
                            Testcode = "MEM"
                            mic = True
                            compForm3 = True
                            compForm1 = True
                            ndm1 = True

                        Case 18
                            'MET
                            Testcode = "MET"
                            disk = True

                        Case 19
                            'MFX
                            Testcode = "MFX"
                            sir = True

                        Case 20
                            'NAL
                            Testcode = "NAL"
                            mic = True

                        Case 21
                            'NET
                            Testcode = "NET"
                            mic = True

                        Case 22
                            'NOR
                            Testcode = "NOR"
                            sir = True
                            mic = True

                        Case 23
                            'OFX
                            Testcode = "OFX"
                            mic = True
                            compForm3 = True

                        Case 24
                            'OXA
                            Testcode = "OXA"
                            storeAllMethods = True
                            sir = True
                            disk = True

                        Case 25
                            'PEN
                            Testcode = "PEN"
                            storeAllMethods = True
                            sir = True

                        Case 26
                            'PIP
                            Testcode = "PIP"
                            mic = True
                            compForm1 = True

                        Case 27
                            'TZP
                            Testcode = "TZP"
                            mic = True
                            compForm3 = True
                            compForm1 = True

                        Case 28
                            'QDA
                            Testcode = "QDA"
                            agar = True

                        Case 29
                            'RIF
                            Testcode = "RIF"
                            disk = True
                            sir = True

                        Case 30
                            'STR
                            Testcode = "STR"
                            disk = True
                            agar = True

                        Case 31
                            'TEC
                            Testcode = "TEC"
                            agar = True

                        Case 32
                            'TCY
                            Testcode = "TCY"
                            disk = True
                            sir = True
                            mic = True
                            agar = True

                        Case 33
                            'TOB
                            Testcode = "TOB"
                            mic = True
                            compForm3 = True
                            compForm1 = True

                        Case 34
                            'SXT
                            Testcode = "SXT"
                            mic = True
                            compForm3 = True
                            agar = True

                        Case 35
                            'VAN
                            Testcode = "VAN"
                            storeAllMethods = True
                            disk = True
                            sir = True
                            agar = True

                        Case 36
                            'DOR
                            Testcode = "DOR"
                            ndm1 = True
                    End Select


                    'Check that drug is available
                    If TestMethod = 0 Then
                        With g_rstAntibioticsTable
                            ' The table column for the EUCAST guideline is named EUCAST, so the
                            ' "EUCST" value is mapped to it. Any other guideline is used as the
                            ' column name unchanged.
                            Select Case Guideline
                                Case "EUCST"
                                    defaultValue = "EUCAST"
                                Case Else
                                    defaultValue = Guideline
                            End Select


                            ' A drug counts as available under a guideline when its row has X in
                            ' that guideline's column. The first matching row supplies the
                            ' potency, formatted through String.Format so a DBNull value becomes
                            ' an empty string.
                            .Filter = "[WHON5_CODE]='" & Testcode & "' AND [" & defaultValue & "]='X'"
                            If .RecordCount >= 1 Then
                                DiskpotencyStr = String.Format("{0}", .Fields("Potency").Value)
                            Else

                                ' If the guideline is not CLSI, use the CLSI entry to determine the disk potency.
                                If Guideline <> "CLSI" Then
                                    .Filter = "[WHON5_CODE]='" & Testcode & "' AND [CLSI]='X'"
                                    If .RecordCount >= 1 Then
                                        DiskpotencyStr = String.Format("{0}", .Fields("Potency").Value)
                                    End If
                                End If
                            End If
                            ' The filter is cleared so later users of the shared recordset see all
                            ' rows.
                            .Filter = String.Empty
                        End With
                    Else
                        DiskpotencyStr = String.Empty
                    End If

                    ' Every drug is stored for methods 0 and 1, but for method 2 only the six
                    ' flagged with storeAllMethods (CTX, CRO, CIP, OXA, PEN, VAN) are stored. That
                    ' gives 36 + 36 + 6 = 78 entries.
                    If Not (TestMethod = 2) Or storeAllMethods Then

                        'store database codes
                        drugCount += 1

                        With g_LabDrugs(drugCount)
                            .DrugCode = Testcode
                            .DiskPotency = DiskpotencyStr
                            .DrugGuideline = Guideline
                            .TestMethod = TestMethod

                            ' The complete code combines drug code, guideline, method and potency.
                            ' GetAntibioticNumber matches on it later when checking whether the
                            ' cefoxitin disk is already present.
                            .DrugCodeComplete = MakeDrugCodeComplete(.DrugCode, .DrugGuideline, .TestMethod, .DiskPotency, True)

                            ' In Visual Basic, -1 is True. Panel flags are set for every test
                            ' method a drug is stored for, so GEN, for example, joins panels 1, 5,
                            ' 6, 7, 9 and 10 in both its method-0 and method-1 entries.
                            If disk Then
                                g_DrugPanels(1, drugCount) = -1
                            End If
                            If sir Then
                                g_DrugPanels(3, drugCount) = -1
                            End If
                            If agar Then
                                g_DrugPanels(5, drugCount) = -1
                            End If
                            ' A drug with either the MIC or the compForm3 flag joins both panels 6
                            ' and 7.
                            If mic Or compForm3 Then
                                g_DrugPanels(6, drugCount) = -1
                                g_DrugPanels(7, drugCount) = -1
                            End If
                            If compForm1 Then
                                g_DrugPanels(9, drugCount) = -1
                                g_DrugPanels(10, drugCount) = -1
                            End If
                        End With

                    End If
                Next drugNum
            Next TestMethod

            ' Trims the drug list to the entries actually written, 78 with the fixed list above.
            ' The panel, selective-panel, expert-rule and profile arrays are sized to match.
            ReDim Preserve g_LabDrugs(drugCount)
            ReDim Preserve g_DrugPanels(20, drugCount)
            ReDim Preserve g_DrugPanelsSelective(20, UBound(g_LabDrugs))
            ReDim Preserve g_ExpertRulesAbxPanels(20)

            ReDim Preserve g_ProfileDrugs(30, drugCount)

            ' UpdateEarssLab is False on this path, so the cefoxitin prompt is always shown when a
            ' new laboratory is created.
            If UpdateEarssLab = False Or updateType <> "2001" Then
                'Give user the option of the cefoxitin disk method
                Using dlg As New frmGetConfigurationDetail
                    dlg.LoadForm("CEFOXITIN", CefoxitinTesting)
                    FormHelper.ShowModalChild(Me, dlg)
                    dlg.RetrieveFormOptions(CefoxitinTesting)
                End Using
                ' An empty option counts as a cancel. The drug list and breakpoints are still
                ' finished, but the method then returns False before restoring the location and
                ' adding fields.
                If CefoxitinTesting <> String.Empty Then
                    If CefoxitinTesting <> "NOT TESTED" Then
                        'Update the laboratory configuration
                        'Add cefoxitin disk for detection of MRSA
                        With drug
                            .DrugCode = "FOX"
                            .DrugGuideline = Guideline
                            .TestMethod = 0
                            ' Each option fixes the disk potency and the LowSpecial/HighSpecial
                            ' pair stored for organism code sau. For example, MH30 gives a 30ug
                            ' disk with 20 and 19.
                            Select Case CefoxitinTesting
                                Case "ISO10"
                                    .DiskPotency = "10ug"
                                    lowBreak = 18
                                    highBreak = 17
                                Case "MH10"
                                    .DiskPotency = "10ug"
                                    lowBreak = 15
                                    highBreak = 14
                                Case "MH30"
                                    .DiskPotency = "30ug"
                                    lowBreak = 20
                                    highBreak = 19
                            End Select

                            .DrugCodeComplete = MakeDrugCodeComplete(.DrugCode, .DrugGuideline, .TestMethod, .DiskPotency, True)
                            Dim DrugExists As Boolean = False

                            ' A result of 0 is treated as not found. Any other value is the drug's
                            ' index, which is used below as the breakpoint's DrugNumber.
                            drugNum = GetAntibioticNumber(.DrugCodeComplete)
                            DrugExists = (drugNum <> 0)
                            If DrugExists = False Then

                                ' A cefoxitin disk that is not already listed is appended at the
                                ' end. Each panel array grows by one column so the new drug has
                                ' panel slots.
                                ReDim Preserve g_LabDrugs(UBound(g_LabDrugs) + 1)
                                ReDim Preserve g_DrugPanels(g_NumPanels, UBound(g_LabDrugs))
                                ReDim Preserve g_DrugPanelsSelective(g_NumPanels, UBound(g_LabDrugs))
                                ReDim Preserve g_ExpertRulesAbxPanels(g_NumPanels)

                                With g_LabDrugs(UBound(g_LabDrugs))
                                    .DrugCode = drug.DrugCode
                                    .DiskPotency = drug.DiskPotency
                                    .DrugGuideline = drug.DrugGuideline
                                    .TestMethod = drug.TestMethod
                                    .DrugCodeComplete = drug.DrugCodeComplete
                                End With
                                ' drugNum now points at the appended entry, so the breakpoint
                                ' added below refers to it.
                                drugNum = UBound(g_LabDrugs)
                                '&&Updated 2/2/09 -- this wasn't getting updated before; new antibiotics were set to Unicode until the program was reset
                                GetDrugInformation(g_LabDrugs)
                            Else
                                'Check if custom breakpoint for fox in sau
                                For i = 1 To UBound(g_SpeciesBreakpoint)
                                    With g_SpeciesBreakpoint(i)
                                        If .DrugCodeComplete = drug.DrugCodeComplete And .OrganismCode = "sau" Then
                                            .LowSpecial = lowBreak
                                            .HighSpecial = highBreak
                                            FoundBreakpoint = True
                                            Exit For
                                        End If
                                    End With
                                Next i
                            End If

                            ' FoundBreakpoint is False both for a newly appended drug and for an
                            ' existing drug with no sau entry. In either case a new breakpoint row
                            ' is appended that points at drugNum.
                            If Not FoundBreakpoint Then
                                ReDim Preserve g_SpeciesBreakpoint(UBound(g_SpeciesBreakpoint) + 1)
                                With g_SpeciesBreakpoint(UBound(g_SpeciesBreakpoint))
                                    .OrganismCode = "sau"
                                    .DrugNumber = drugNum
                                    .DrugCodeComplete = drug.DrugCodeComplete
                                    .LowSpecial = lowBreak
                                    .HighSpecial = highBreak
                                End With
                            End If

                        End With
                    End If
                Else
                    userCancelled = True
                End If
            End If

            'Update the laboratory configuration
            GetDrugInformation(g_LabDrugs)

            ' The first stored drug supplies the laboratory's guideline and default test method,
            ' which is 0 from the method-0 pass. An empty list falls back to CLSI.
            If UBound(g_LabDrugs) >= 1 Then
                Laboratory.BreakpointReference = g_LabDrugs(1).DrugGuideline
                Laboratory.DefaultTestMethod = g_LabDrugs(1).TestMethod
            Else
                Laboratory.BreakpointReference = "CLSI"
            End If

            ' The wait cursor is shown only while UpdateBreakpoints runs.
            Me.Cursor = Cursors.WaitCursor
            UpdateBreakpoints()
            Me.Cursor = Cursors.Arrow

            SetProfileNames()

            ' A cancelled cefoxitin prompt exits here with False. Breakpoints and profile names
            ' are already rebuilt, but the location is not restored and the TESSy fields are not
            ' merged.
            If userCancelled Then Exit Function

            'Restore original location information
            Laboratory.CountryCode = defaultCountryCode
            Laboratory.LaboratoryCode = defaultLaboratoryCode
            Laboratory.LaboratoryName = defaultLaboratoryName

        End If

        'Add new fields
        If (ReadModuleFields("ECDC TESSy AMR", TessyFields)) Then
            For drugNum = 1 To UBound(TessyFields)
                FoundField = False

                Dim tessyField As DataField
                tessyField = TessyFields(drugNum)

                For j = 1 To UBound(g_LabDataFields)
                    ' The name match ignores case, but the two alias checks below compare exactly.
                    If StrComp(tessyField.dbName, g_LabDataFields(j).dbName, CompareMethod.Text) = 0 Then
                        FoundField = True
                        Exit For
                    End If

                    'Adjust to laboratory list names for compatibility
                    Select Case tessyField.dbName
                        Case "MECA_PCR"
                            'EARSS_MECA u/07
                            If g_LabDataFields(j).dbName = "EARSS_MECA" Then
                                FoundField = True
                            End If
                        Case "PBP2A_AGGL"
                            'EARSS_PBP2  u/07
                            If g_LabDataFields(j).dbName = "EARSS_PBP2" Then
                                FoundField = True
                            End If
                    End Select

                    If FoundField Then Exit For
                Next j

                If FoundField = False Then
                    ' Relies on fields 1 to g_NumLabDataFields_WithoutAbx being the non-antibiotic
                    ' fields, with the antibiotic fields after them. The count is raised first so
                    ' that it names the insert slot.
                    g_NumLabDataFields_WithoutAbx = g_NumLabDataFields_WithoutAbx + 1
                    ReDim Preserve g_LabDataFields(UBound(g_LabDataFields) + 1)

                    'Insert after the last non-antibiotic field
                    For j = UBound(g_LabDataFields) To g_NumLabDataFields_WithoutAbx + 1 Step -1
                        g_LabDataFields(j) = g_LabDataFields(j - 1)
                    Next j

                    ' The slot is cleared before DefineDataField fills it from the TESSy field's
                    ' properties, so nothing from the shifted entry carries over.
                    g_LabDataFields(g_NumLabDataFields_WithoutAbx) = emptyField
                    With tessyField
                        DefineDataField(g_NumLabDataFields_WithoutAbx, g_LabDataFields, .dbName, .dbLength, .dbType, .Description, .Category, .CodeList.DictListType, .CodeList.DictFileInfo.FilePath, .CodeList.DictFileInfo.SheetName, .CodeList.DictFieldNameCalnevioCode, .CodeList.DictFieldNameDescription, .Human, .Animal, .Food, .IsolateListing)
                    End With
                End If
            Next drugNum
        End If

        ' The default department list is built for a new laboratory and for a "2001" update. With
        ' the "2010" type set on the update path, it is skipped and no departments change.
        If (UpdateEarssLab = False) Or updateType = "2001" Then
            ReDim TableList(12)
            For drugNum = 1 To UBound(TableList)
                With TableList(drugNum)
                    Select Case drugNum
                        Case 1
                            .Code = "sur"
                            .Text = "Surgery"
                        Case 2
                            .Code = "med"
                            .Text = "Internal medicine"
                        Case 3
                            .Code = "inf"
                            .Text = "Infectious diseases"
                        Case 4
                            .Code = "obg"
                            .Text = "Obstetrics/Gynecology"
                        Case 5
                            .Code = "icu"
                            .Text = "Intensive care unit"
                        Case 6
                            .Code = "eme"
                            .Text = "Emergency"
                        Case 7
                            .Code = "uro"
                            .Text = "Urology"
                        Case 8
                            .Code = "hao"
                            .Text = "Haematology/Oncology"
                        Case 9
                            .Code = "pdn"
                            .Text = "Pediatric/Neonatal"
                        Case 10
                            .Code = "pni"
                            .Text = "Pediatric/Neonatal ICU"
                        Case 11
                            .Code = "oth"
                            .Text = "Other"
                        Case 12
                            .Code = "xxx"
                            .Text = "Unknown"

                    End Select
                    ' Code is the stored value; TextDisplay holds the translated form of the
                    ' English Text.
                    .TextDisplay = ivDictTranslate(.Text)
                End With
            Next drugNum
        End If

        If Not UpdateEarssLab Then
            'Copy array
            ReDim Departments(12)
            For drugNum = 1 To UBound(TableList)
                Departments(drugNum) = TableList(drugNum)
            Next drugNum
        Else
            'Update table
            If updateType = "2001" Then
                ' Appends each default department whose code is missing, keeping the laboratory's
                ' existing entries and their order.
                For drugNum = 1 To UBound(TableList)
                    FoundDefault = False
                    For i = 1 To UBound(Departments)
                        If Departments(i).Code = TableList(drugNum).Code Then
                            FoundDefault = True : Exit For
                        End If
                    Next i
                    If Not FoundDefault Then
                        'Add default code
                        ReDim Preserve Departments(UBound(Departments) + 1)
                        Departments(UBound(Departments)) = TableList(drugNum)
                    End If
                Next drugNum
            End If
        End If

        'Save completion status
        CreateUpdateLabEarss = True

        Exit Function

ErrHandler:
        ' Clears any filter left by the lookups so the shared recordset is usable after an error.
        ' errMsg then reports the error, and the method returns False.
        g_rstAntibioticsTable.Filter = String.Empty
        errMsg(Err, "CreateUpdateLabEarss", MODULE_NAME, False, False)
        Exit Function
        Resume

    End Function

End Class
End Namespace
