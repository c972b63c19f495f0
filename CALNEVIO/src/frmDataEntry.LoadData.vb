Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Office.Interop

Imports DAO

Namespace CALNEVIO
Partial Friend Class frmDataEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets Cancel to True only when the file is missing, cannot be opened or has no readable
    ''' structure. BacTrackFileOutOfDate is read and written: passing True skips the dictionary
    ''' entirely.
    ''' </summary>
    Private Sub LoadData(ByRef Cancel As Boolean, ByRef BacTrackFileOutOfDate As Boolean, ByRef GiveBacTrackOutOfDateMessage As Boolean)

        On Error GoTo errHandler

        Dim BacTrackFileName As String
        Dim strMsg As String
        Dim fHaveRisDictionary As Boolean
        Dim fHaveProfileDictionary As Boolean

        Dim rdbADOGlobal As DAO.Recordset

        Dim WorkingADOConnection As DAO.Database

        Dim I As Integer
        Dim J As Integer

        ' Four thresholds, indexes 0 to 3, each reset to 5 on every load.
        ReDim g_AnalysisAlerts.BacTrackUncommonPerct(3)
        For J = 0 To 3
            g_AnalysisAlerts.BacTrackUncommonPerct(J) = 5 '20030224 #867
        Next J 'BugFix

        m_CurrentPanelNumber = 0 'BugFix
        m_SelectiveAntibioticReporting = True '1/9/98

        'Added additional check for file existence
        If FileExists(DataEntryFileInfo.FilePath, DataEntryFileInfo.ah, True, False) = False Then

            MsgBox(DataEntryFileInfo.FilePath + DataEntryFileInfo.ah + vbCrLf & vbCrLf & modMiscellaneous.ivDictTranslate("The data file could not be opened."))
            Cancel = True
            Exit Sub
        End If

        ' Starts with UBound -1, so a structure read that adds nothing is caught below.
        Dim DataEntryFileFields(-1) As DataField

        If OpenDatabaseFile(WorkingADOConnection, rdbADOGlobal, 1, DataEntryFileInfo.FilePath, DataEntryFileInfo.ah, DataFileFormats.DBASEIII, False) Then

            GetDBaseFileStructure(rdbADOGlobal, DataEntryFileFields, m_NumDrugsInFile)

            'flag error if we failed to know the structure of the file
            If UBound(DataEntryFileFields) = -1 Then
                ' No columns were read, so there is nothing to map.
                rdbADOGlobal.Close()
                WorkingADOConnection.Close()
                Cancel = True
                Exit Sub
            Else
                'close the recordset
                rdbADOGlobal.Close()
                WorkingADOConnection.Close() '20030616
            End If

            rdbADOGlobal = Nothing '20030816 #587 close DAO recordset also
            WorkingADOConnection = Nothing

            ' Same upper bound as the file's column list, because every file column is placed
            ' exactly once, either matched or appended.
            ReDim DataEntryFields(UBound(DataEntryFileFields))
            ReDim m_FieldTextBoxNumber(UBound(DataEntryFields))

            ' Marks which file columns a lab field claimed, so the second pass appends only the
            ' rest.
            Dim FileFieldUsed(UBound(DataEntryFields)) As Boolean
            Dim Index As Integer
            Index = 0
            For I = 1 To UBound(g_LabDataFields)
                For J = 1 To UBound(DataEntryFields)
                    ' Each lab field takes only the first file column with the same dbName.
                    If g_LabDataFields(I).dbName = DataEntryFileFields(J).dbName Then
                        FileFieldUsed(J) = True
                        Index = Index + 1
                        DataEntryFields(Index) = g_LabDataFields(I)

                        ' Length and type come from the file, not the lab definition, so entry
                        ' follows the column as it actually exists.
                        DataEntryFields(Index).dbLength = DataEntryFileFields(J).dbLength
                        DataEntryFields(Index).dbType = DataEntryFileFields(J).dbType

                        'Do an extra check here to attempt to ensure that we have all Antibiotic fields in the right category
                        If (DataEntryFields(Index).Category = "OTHER" Or DataEntryFields(Index).Category = "") And IsAntibioticField(DataEntryFields(Index).dbName) Then
                            DataEntryFields(Index).Category = "MICROBIOLOGY"
                        End If

                        Exit For
                    End If
                Next J
            Next I

            ' Unmatched columns get their own dbName as description and a category chosen from
            ' their type.
            For J = 1 To UBound(DataEntryFields)
                If Not FileFieldUsed(J) Then
                    Index = Index + 1
                    DataEntryFields(Index) = DataEntryFileFields(J)
                    DataEntryFields(Index).Description = DataEntryFields(Index).dbName
                    DataEntryFields(Index).Human = True
                    If DataEntryFields(Index).dbType = FieldTypes.Antibiotic Then
                        DataEntryFields(Index).Category = "MICROBIOLOGY"
                    Else
                        DataEntryFields(Index).Category = "OTHER"
                    End If
                End If
            Next J
        Else
            Cancel = True
            Exit Sub
        End If

        ' Runs only after DataEntryFields is complete, since everything below reads the mapped
        ' field list.
        SetupAntibioticFields()

        'replace duplicate case statements with single function
        m_DataFileFieldNumber.FindStandardFields(DataEntryFields, 1)

        ' When this flag is off, the DataEntry rule copies are not rebuilt by this form.
        If g_IfUseExpertRulesDataEntry Then

            'check that some currently-used expert rules are still relevant with the current format file
            AdjustExpertRulesForDataFile(g_ExpertRulesAlertCombined, g_ExpertRulesAlertCombinedDataEntry, DataEntryFields, m_DataEntryDrugs)
            AdjustExpertRulesForDataFile(g_ExpertRulesAbxReporting, g_ExpertRulesAbxReportingDataEntry, DataEntryFields, m_DataEntryDrugs)
            AdjustExpertRulesForDataFile(g_ExpertRulesAbxInterpretation, g_ExpertRulesAbxInterpretationDataEntry, DataEntryFields, m_DataEntryDrugs)

        End If 'If IfUseExpertRulesDataEntry Then

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        If BacTrackFileOutOfDate = False Then
            ' Both flags are cleared here, so only a call between here and the check below can set
            ' them to True.
            g_RisDictionaryExists = False
            g_ProfileDictionaryExists = False
            Dim rstBacTrackDictTables As DAO.Recordset
            m_UsingBacTrack = False
            fHaveRisDictionary = False
            fHaveProfileDictionary = False
            ' The lab code is used as the file extension, so each laboratory has its own
            ' dictionary.
            BacTrackFileName = "BacTrack." & Laboratory.LaboratoryCode

            If FileExists(FindFilePath(g_ApplicationPath, BacTrackFileName), BacTrackFileName, True, False) Then

                If OpenAccessFile(FindFilePath(g_ApplicationPath, BacTrackFileName), BacTrackFileName, m_dbBacTrack_Lookup, True) Then

                    'check to see if there are RIS and Profile files in the this BacTrack dictionary
                    For I = 0 To m_dbBacTrack_Lookup.TableDefs.Count - 1

                        ' Table names are compared without regard to case.
                        If UCase(m_dbBacTrack_Lookup.TableDefs.Item(I).Name) = UCase(AdjustOutputRecordsetName("RISDICT", 1, 1)) Then fHaveRisDictionary = True '10/18/00

                        If UCase(m_dbBacTrack_Lookup.TableDefs.Item(I).Name) = UCase(AdjustOutputRecordsetName("ProfileSummary", 1, 1)) Then fHaveProfileDictionary = True '10/18/00

                    Next I

                    ' BacTrack needs both tables and a dictionary that passes the validity check;
                    ' any failure closes the database and marks it out of date.
                    If fHaveRisDictionary Then
                        If fHaveProfileDictionary Then
                            If CheckValidBacTrackDictionary(DataEntryFields, m_DataEntryDrugs, m_DataEntryCurrentDrugs, m_dbBacTrack_Lookup) Then

                                'I don't think we need a ReadOnly recordset here because we never do any updating of the dictionary
                                OpenAccessRecordset(m_dbBacTrack_Lookup, m_rstRisDictionary_Lookup, AdjustOutputRecordsetName("RISDICT", 1, 1), 2)
                                OpenAccessRecordset(m_dbBacTrack_Lookup, m_rstProfileDictionary_Lookup, AdjustOutputRecordsetName("ProfileSummary", 1, 1), 2)
                                rstBacTrackDictTables = m_rstProfileDictionary_Lookup

                                '20020222 #631
                                Dim NumRealDrugs As Integer

                                ' At most 8 default profile drugs, e.g. UBound 12 gives 8 and
                                ' UBound 5 gives 5.
                                If UBound(m_DataEntryDrugs) >= 8 Then
                                    NumRealDrugs = 8
                                Else
                                    NumRealDrugs = UBound(m_DataEntryDrugs)
                                End If
                                For I = 0 To UBound(g_NumProfileDrugsTotal)
                                    ' Only profiles with no drugs get the default list, drugs 1 to
                                    ' NumRealDrugs, all primary.
                                    If g_NumProfileDrugsTotal(I) = 0 Then
                                        g_NumProfileDrugsPrimary(I) = NumRealDrugs
                                        g_NumProfileDrugsTotal(I) = NumRealDrugs
                                        For J = 1 To g_NumProfileDrugsPrimary(I)
                                            g_ProfileDrugs(I, J) = J
                                        Next J
                                    End If
                                Next I

                                rstBacTrackDictTables = Nothing

                                If g_RisDictionaryExists Then
                                    ReDim g_BacTrackPerctSusceptible_Lookup(UBound(m_DataEntryCurrentDrugs))
                                End If
                                ' One slot per current drug; the column counts below have a fixed
                                ' size of 201 (0 to 200).
                                ReDim g_NumTestedByDrug_Lookup(UBound(m_DataEntryCurrentDrugs))
                                g_NumIsolatesByOrganismRIS_Lookup = 0
                                If g_ProfileDictionaryExists Then
                                    ReDim g_NumPatientsByColumn_Lookup(200)
                                End If
                                ReDim g_NumIsolatesByColumn_Lookup(200)


                                ' Unless both flags were set by the calls above, the database is
                                ' closed and BacTrack stays off.
                                If g_RisDictionaryExists And g_ProfileDictionaryExists Then
                                    m_UsingBacTrack = True
                                Else
                                    m_dbBacTrack_Lookup.Close()
                                    m_dbBacTrack_Lookup = Nothing
                                    g_RisDictionaryExists = False
                                    g_ProfileDictionaryExists = False
                                End If
                            Else
                                m_dbBacTrack_Lookup.Close()
                                BacTrackFileOutOfDate = True
                            End If

                        Else 'we have a profile summary table?

                            m_dbBacTrack_Lookup.Close()
                            BacTrackFileOutOfDate = True

                        End If 'we have a profile summary table?

                    Else 'we have a ris dictionary?

                        m_dbBacTrack_Lookup.Close()
                        BacTrackFileOutOfDate = True

                    End If 'we have a ris dictionary?

                End If 'valid access file


            End If 'FileExists(findfilepath...

        End If

        If BacTrackFileOutOfDate Then 'out of date
            'give a more informative message
            strMsg = modMiscellaneous.ivDictTranslate("The BacTrack dictionary is not up-to-date.") '"The BacTrack dictionary is not up-to-date."
            strMsg = strMsg & vbCrLf & vbCrLf & modMiscellaneous.ivDictTranslate("To use BacTrack, create the BacTrack dictionary again in the Data Analysis program.") '"To use BacTrack, create the BacTrack dictionary again in the Data Analysis program."
            ' Clears the flags so alerts do not use the dictionary when it was found out of date
            ' here or passed in as out of date.
            g_RisDictionaryExists = False
            g_ProfileDictionaryExists = False
            m_UsingBacTrack = False
        End If

        'at this point we know whether we can use BT or not
        CreateControls() '20020222 #632 add call to function for manipulating controls

        Exit Sub

errHandler:
        ' The error is reported and the sub returns; Cancel keeps whatever value it had.
        errMsg(Err, "LoadData", MODULE_NAME, False, False)
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Builds TheExpertRulesAdjusted from the rules whose fields and drugs exist in the data file,
    ''' renumbered 1 to n. Field and drug numbers are remapped from lab-list indexes to positions in
    ''' TheDataFileFields and TheDataFileDrugs.
    ''' </summary>
    Private Sub AdjustExpertRulesForDataFile(ByRef TheExpertRules() As ExpertRule, ByRef TheExpertRulesAdjusted() As ExpertRule, ByRef TheDataFileFields() As DataField, ByRef TheDataFileDrugs() As Drug)
        On Error GoTo errHandler

        Dim bStillValidCriteria As Boolean, RuleNumberAdjusted As Integer
        ' Sized to the full rule count first, then trimmed at the end to the rules kept.
        ReDim TheExpertRulesAdjusted(UBound(TheExpertRules))

        Dim I As Integer, J As Integer, K As Integer
        Dim fFoundCriteria As Boolean
        Dim fFoundDrugCriteria As Boolean '20010310 '20030507 #476 respondent enhancement changes
        Dim fCheckingCriteria As Boolean
        Dim fCheckingDrugCriteria As Boolean
        Dim iAntibioticCriteriaNum As Integer '20010523
        Dim i_Ab_index As Integer 'Respondent changes 20050503
        Dim iAntibioticCriteriaNumAgainst As Integer '20010523
        For I = 1 To UBound(TheExpertRules)
            With TheExpertRules(I)
                bStillValidCriteria = False

                'first, we check to see if the fields used in the rule are in the data file
                'we'll do all the multiple criteria at once
                'this means that the criteria can be expressed as:
                '(criteria1-  logical criteria1 - criteria2 - logical criteria2 - criteria3 - logical criteria3...
                '([1] or [2]) just take [1]
                '(X and [5] = 1 and [7] = 1 and [9] = 1)

                For J = 1 To UBound(.Criteria)
                    ' An AND rule stops at the first criterion whose field is missing, so
                    ' fFoundCriteria is left False.
                    fCheckingCriteria = True
                    fFoundCriteria = False
                    For K = 1 To UBound(TheDataFileFields)

                        'Need to check .dbName in TheDataFileFields(K) exists in .dbName of the field in VariableField
                        'this code should be bullet-proof because we will only proceed if all fields in all criteria exist in the data file

                        'this checks if the field used in the criteria is in the data file
                        If g_LabDataFields(.Criteria(J).VariableFieldNumber).dbName = TheDataFileFields(K).dbName Then

                            fFoundCriteria = True

                            '20010118
                            If (.OrCriteria) Then Exit For

                        End If

                    Next K

                    If Not .OrCriteria And Not fFoundCriteria Then Exit For
                    If .OrCriteria And fFoundCriteria Then Exit For

                Next J 'run through each variable criteria  in the rule

                'for OR criteria, if the criteria variables list has spaces with in it, we only need one referred
                'VariableField to meet the criteria
                If .OrCriteria AndAlso fFoundCriteria Then
                    bStillValidCriteria = True
                Else

                    'only proceed if we found at least one criteria or, not used correctly in selection file
                    '20050512
                    If (Not .OrCriteria) And (UBound(.Criteria) > 0) And (Not fFoundCriteria) Then
                        bStillValidCriteria = False
                    Else

                        For J = 1 To UBound(.DrugCriteriaSets)
                            For K = 1 To UBound(.DrugCriteriaSets(J).DrugCriteria)

                                ' Initialize the variable so that atleast one drug criteria id found
                                ' The rule will not still be valid it none is found in the right set
                                fCheckingDrugCriteria = True
                                fFoundDrugCriteria = False   '20030507 #476 respondent enhancement changes

                                For I_Ab_index = 1 To UBound(TheDataFileDrugs)

                                    ' A negative antibiotic number needs no drug in the file, but
                                    ' is only reached when the file has at least one drug.
                                    If .DrugCriteriaSets(J).DrugCriteria(K).AntibioticNumber < 0 Then
                                        fFoundDrugCriteria = True
                                        Exit For
                                    End If

                                    'check for antibiotic criteria
                                    If g_LabDrugs(.DrugCriteriaSets(J).DrugCriteria(K).AntibioticNumber).DrugCodeComplete = TheDataFileDrugs(I_Ab_index).DrugCodeComplete Then       '20030507 #476 respondent enhancement changes
                                        fFoundDrugCriteria = True  '20030507 #476 respondent enhancement changes
                                        If Not .OrCriteria Then Exit For '20010118
                                    End If
                                Next I_Ab_index

                                'If its OR Criteria, only one amongst all the drugs need to be found.
                                '20030507 #476 respondent enhancement changes
                                If (.OrCriteria AndAlso fFoundDrugCriteria) OrElse ((Not .OrCriteria) AndAlso (Not fFoundDrugCriteria)) Then Exit For
                            Next K 'Run through all the drug Criteria in the Criteria set
                            'if only 1 drug criteria set, and no drug criteria then set valid criteria to true
                            '20010310 Added OR
                            If (UBound(.DrugCriteriaSets(J).DrugCriteria) = 0) Or fFoundDrugCriteria Then
                                bStillValidCriteria = True
                                Exit For
                            End If
                            '20010621
                            If Not .OrCriteria And Not fFoundCriteria Then
                                bStillValidCriteria = False
                                Exit For
                            End If

                            'Upto here bStillValidCriteria gets a value if there is just one Criteria Set
                        Next J 'Run through all the Criteria Sets
                    End If
                End If

                If bStillValidCriteria Then
                    'add the rule in since it's still valid
                    RuleNumberAdjusted = RuleNumberAdjusted + 1

                    ' The copy keeps everything from the source rule except the number, which
                    ' becomes its position in the adjusted list.
                    TheExpertRulesAdjusted(RuleNumberAdjusted) = TheExpertRules(I)
                    'check the index in TheExpertRulesAdjusted
                    TheExpertRulesAdjusted(RuleNumberAdjusted).RuleNumber = RuleNumberAdjusted
                End If

                If bStillValidCriteria Then
                    'remove non-valid antibiotics for abx interp
                    'check the criteria
                    TheExpertRulesAdjusted(RuleNumberAdjusted).OrCriteria = .OrCriteria

                    ReDim TheExpertRulesAdjusted(RuleNumberAdjusted).Criteria(UBound(.Criteria))

                    For J = 1 To UBound(.Criteria)

                        For K = 1 To UBound(TheDataFileFields)

                            ' Criteria whose field is not in the file keep the default entry left
                            ' by the ReDim.
                            If g_LabDataFields(.Criteria(J).VariableFieldNumber).dbName = TheDataFileFields(K).dbName Then

                                TheExpertRulesAdjusted(RuleNumberAdjusted).Criteria(J) = .Criteria(J)

                                'if we found the correct index - got it!
                                TheExpertRulesAdjusted(RuleNumberAdjusted).Criteria(J).VariableFieldNumber = K

                                'set it as found (20010119
                                TheExpertRulesAdjusted(RuleNumberAdjusted).Criteria(J).CriteriaFoundInFile = True

                                'on the first occurrence
                                Exit For

                            End If

                        Next K
                    Next J
                    'then the drug criteria

                    ReDim TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(UBound(.DrugCriteriaSets))

                    For J = 1 To UBound(.DrugCriteriaSets)
                        ReDim TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(UBound(.DrugCriteriaSets(J).DrugCriteria))

                        K = 0 'Changed TheExpertRulesAdjusted(RuleNumberAdjusted) to TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J) - 20050328
                        For I_Ab_index = 1 To UBound(.DrugCriteriaSets(J).DrugCriteria)
                            For iAntibioticCriteriaNumAgainst = 1 To UBound(TheDataFileDrugs)

                                'check if there is a direct criteria
                                '20050512
                                If Not (.DrugCriteriaSets(J).DrugCriteria(I_Ab_index).AntibioticNumber > 0) Then
                                    K = K + 1
                                    TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K) = .DrugCriteriaSets(J).DrugCriteria(I_Ab_index)
                                    TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K).AntibioticNumber = _
                                        .DrugCriteriaSets(J).DrugCriteria(I_Ab_index).AntibioticNumber
                                    TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K).CriteriaFoundInFile = True
                                    Exit For
                                End If
                                If g_LabDrugs(.DrugCriteriaSets(J).DrugCriteria(I_Ab_index).AntibioticNumber).DrugCodeComplete = TheDataFileDrugs(iAntibioticCriteriaNumAgainst).DrugCodeComplete Then
                                    K = K + 1
                                    TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K) = .DrugCriteriaSets(J).DrugCriteria(I_Ab_index)
                                    TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K).AntibioticNumber = iAntibioticCriteriaNumAgainst
                                    TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K).CriteriaFoundInFile = True
                                    Exit For
                                End If
                            Next iAntibioticCriteriaNumAgainst


                            'check if there is a by range criteria
                            Dim m As Integer = 0
                            For iAntibioticCriteriaNum = 1 To UBound(.DrugCriteriaSets(J).DrugCriteria(I_Ab_index).AntibioticNumbers)
                                For iAntibioticCriteriaNumAgainst = 1 To UBound(TheDataFileDrugs)
                                    If Not (.DrugCriteriaSets(J).DrugCriteria(I_Ab_index).AntibioticNumbers(iAntibioticCriteriaNum) > 0) Then
                                        m = m + 1
                                        TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K).AntibioticNumbers(m) = _
                                            .DrugCriteriaSets(J).DrugCriteria(I_Ab_index).AntibioticNumbers(iAntibioticCriteriaNum)
                                        Exit For
                                    End If
                                    If g_LabDrugs(.DrugCriteriaSets(J).DrugCriteria(I_Ab_index).AntibioticNumbers(iAntibioticCriteriaNum)).DrugCodeComplete = _
                                            TheDataFileDrugs(iAntibioticCriteriaNumAgainst).DrugCodeComplete Then
                                        m = m + 1
                                        TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K).AntibioticNumbers(m) = _
                                            iAntibioticCriteriaNumAgainst
                                        Exit For
                                    End If
                                Next iAntibioticCriteriaNumAgainst
                            Next iAntibioticCriteriaNum
                            ' Trims the range list to the m entries matched.
                            ReDim Preserve TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K).AntibioticNumbers(m)
                        Next I_Ab_index
                        ' Trims the set to the K drug criteria kept.
                        ReDim Preserve TheExpertRulesAdjusted(RuleNumberAdjusted).DrugCriteriaSets(J).DrugCriteria(K)
                    Next J
                    'check the interpretations

                    K = 0
                    ReDim TheExpertRulesAdjusted(RuleNumberAdjusted).AbxChangeInterpretation(UBound(.AbxChangeInterpretation))
                    For J = 1 To UBound(.AbxChangeInterpretation)
                        For iAntibioticCriteriaNumAgainst = 1 To UBound(TheDataFileDrugs)
                            ' Positive numbers are remapped to file drug positions and dropped if
                            ' absent; other values are kept as they are when the file has any
                            ' drugs.
                            If .AbxChangeInterpretation(J) > 0 Then
                                If g_LabDrugs(.AbxChangeInterpretation(J)).DrugCodeComplete = TheDataFileDrugs(iAntibioticCriteriaNumAgainst).DrugCodeComplete Then

                                    K = K + 1
                                    TheExpertRulesAdjusted(RuleNumberAdjusted).AbxChangeInterpretation(K) = iAntibioticCriteriaNumAgainst
                                    Exit For
                                End If
                            Else 'other criteria, add them
                                K = K + 1
                                TheExpertRulesAdjusted(RuleNumberAdjusted).AbxChangeInterpretation(K) = .AbxChangeInterpretation(J)
                                Exit For
                            End If
                        Next iAntibioticCriteriaNumAgainst
                    Next J
                    ReDim Preserve TheExpertRulesAdjusted(RuleNumberAdjusted).AbxChangeInterpretation(K)

                    'check selective reporting
                    K = 0

                    ReDim TheExpertRulesAdjusted(RuleNumberAdjusted).AbxSelectiveReporting(UBound(.AbxSelectiveReporting))
                    For J = 1 To UBound(.AbxSelectiveReporting)
                        Select Case .AbxSelectiveReporting(J)
                            ' -2 and -1 are kept without looking for a drug; any other value must
                            ' match a drug in the file or it is dropped.
                            Case -2, -1
                                K = K + 1
                                TheExpertRulesAdjusted(RuleNumberAdjusted).AbxSelectiveReporting(K) = .AbxSelectiveReporting(J)


                            Case Else

                                For iAntibioticCriteriaNumAgainst = 1 To UBound(TheDataFileDrugs)

                                    If g_LabDrugs(.AbxSelectiveReporting(J)).DrugCodeComplete = TheDataFileDrugs(iAntibioticCriteriaNumAgainst).DrugCodeComplete Then

                                        K = K + 1
                                        TheExpertRulesAdjusted(RuleNumberAdjusted).AbxSelectiveReporting(K) = iAntibioticCriteriaNumAgainst
                                        Exit For
                                    End If
                                Next iAntibioticCriteriaNumAgainst

                        End Select

                    Next J

                    ReDim Preserve TheExpertRulesAdjusted(RuleNumberAdjusted).AbxSelectiveReporting(K)

                End If

                'next validity check

            End With

        Next I

        ' With no rule kept, the array ends with UBound 0.
        ReDim Preserve TheExpertRulesAdjusted(RuleNumberAdjusted)

        Exit Sub
errHandler:
        ' An error leaves TheExpertRulesAdjusted at its first size, not trimmed.
        errMsg(Err, "AdjustExpertRulesForDataFile", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub

End Class
End Namespace
