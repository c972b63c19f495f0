' Reads one row of a flat import file into the shared field and antibiotic-result buffers, and
' decides when the isolate gathered so far must be written out. ProcessNonHierarchicalRecord first
' ignores rows with no mapped values. In multi-row mode it then compares the row with the stored
' previous row, and optionally with drugs already collected, to detect a new isolate; if it finds
' one, it flushes through CheckProcessIsolate before storing the row. It then copies mapped
' columns into CurrentLocalValue, applies per-format cleanups, resolves the test method with
' DetermineRecordTestMethod, and appends one antibiotic result per configured drug. The drug count
' passed by reference is the shared cursor into m_ImportAntibioticResults and is set back to zero
' whenever an isolate is flushed.
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.Text.RegularExpressions
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Called once per data row. CurrentRecord is indexed by configured column numbers,
    ''' PreviousRecord holds the first row of the isolate being gathered, and LOCALDRUGCOUNT is the
    ''' caller's count of results already stored for that isolate. Only ByRef arguments carry
    ''' changes back; l_NewPatient and l_NewSpecimen are local copies.
    ''' </summary>
    Private Sub ProcessNonHierarchicalRecord(ByRef CurrentRecord() As String, ByRef PreviousRecord() As String, ByRef LOCALDRUGCOUNT As Integer, locRecordTestMethod As Integer, RECORDHIERARCHY As Boolean,
                                             ByRef l_FirstIsolate As Boolean, l_NewSpecimen As Boolean,
                                             l_NewPatient As Boolean, l_NarmsGenusFieldNumber As Integer, l_NarmsExcludeFieldNumber As Integer, l_NarmsSpeciesFieldNumber As Integer, ByRef l_CancelConversion As Boolean, sqliteInsertCmd As SQLiteCommand)
        Dim I As Integer
        Dim LOCALSUBVALUE As Double
        Dim SIZE As Integer
        Dim DRUG As Integer
        Dim ALLSAME As Boolean
        Dim CHARPOS1 As Integer
        Dim CHARPOS2 As Integer
        Dim locField As Integer
        Dim locImportFieldNumber As Integer
        Dim l_UBnd As Integer
        Dim l_Importhierarchy As String

        'V5.6.0.6  Determine if there is anything on the record to be imported. 

        Dim l_RecordHasValues As Boolean
        l_RecordHasValues = False
        ' A row counts as having values if any mapped import column (number above zero and inside
        ' the row) is non-empty. Column numbers past the end of a short row are skipped rather
        ' than read.
        l_UBnd = UBound(g_BacLinkFields)
        For I = 1 To l_UBnd
            locImportFieldNumber = g_BacLinkFields(I).ImportField.LocalFieldNumber
            If locImportFieldNumber <= 0 Then Continue For
            If CurrentRecord.Length <= locImportFieldNumber Then Continue For
            If String.IsNullOrEmpty(CurrentRecord(locImportFieldNumber)) Then Continue For
            l_RecordHasValues = True
            Exit For
        Next

        ' Failing that, a non-empty numeric or qualitative result for any configured drug also
        ' makes the row worth processing.
        If Not l_RecordHasValues Then
            l_UBnd = UBound(g_ImportFileDrugs)
            For I = 1 To l_UBnd
                If g_ImportFileDrugs(I).DrugResultFieldNumber > 0 AndAlso
                        CurrentRecord.Length > g_ImportFileDrugs(I).DrugResultFieldNumber Then
                    If Not String.IsNullOrEmpty(CurrentRecord(g_ImportFileDrugs(I).DrugResultFieldNumber)) Then
                        l_RecordHasValues = True
                        Exit For
                    End If
                End If
                'V5.3.3.0
                If g_ImportFileDrugs(I).DrugQualResultFieldNumber > 0 AndAlso
                        CurrentRecord.Length > g_ImportFileDrugs(I).DrugQualResultFieldNumber Then
                    If Not String.IsNullOrEmpty(CurrentRecord(g_ImportFileDrugs(I).DrugQualResultFieldNumber)) Then
                        l_RecordHasValues = True
                        Exit For
                    End If
                End If
            Next
        End If

        ' Rows with nothing mapped are dropped entirely, so blank lines neither flush an isolate
        ' nor replace PreviousRecord.
        If Not l_RecordHasValues Then Exit Sub


        ' In multi-row mode, consecutive rows belong to one isolate until a mapped field differs
        ' from PreviousRecord. ALLSAME is set True when such a difference, or a repeated drug, is
        ' found, meaning the current row begins a new isolate.
        If g_BaclinkConfig.ImportFile.SingleRows = False Then
            ALLSAME = False
            l_UBnd = UBound(g_BacLinkFields)
            For I = 1 To l_UBnd
                'V5.3.4.1  Skip over 'test method' processing. If 'per drug' there is more than
                '          one test method per line
                If I = g_FieldNumber.TestMethod Then Continue For
                locField = g_BacLinkFields(I).ImportField.LocalFieldNumber
                If locField <= 0 Then Continue For
                l_Importhierarchy = g_BaclinkConfig.ImportFile.FileFormat

                If l_Importhierarchy = BacLinkInputFileFormats.MEDITECH Then
                    ' For MEDITECH the column whose local name is AST_PROC is left out of the
                    ' comparison, so rows differing only there stay in one isolate.
                    If g_BacLinkFields(I).ImportField.LocalFieldName <> "AST_PROC" Then
                        If CurrentRecord.Length > locField AndAlso PreviousRecord.Length > locField Then
                            If CurrentRecord(locField) <> PreviousRecord(locField) Then
                                'MEDITECH - If any field has  a value NOT SAME as previous then
                                '           set to new isolate
                                ALLSAME = True
                            End If
                        Else
                            ' When one row is too short to hold the column, it counts as a
                            ' difference only if the row that does hold it has a non-empty value
                            ' there. For example, a short current row with "E" in the previous row
                            ' is a change; both missing is not.
                            If (CurrentRecord.Length > locField AndAlso Not String.IsNullOrEmpty(CurrentRecord(locField))) OrElse
                                    (PreviousRecord.Length > locField AndAlso Not String.IsNullOrEmpty(PreviousRecord(locField))) Then
                                ALLSAME = True
                            End If
                        End If
                    End If
                Else
                    'V5.4.1.1  Skip processing if USA-FDH
                    If g_BaclinkConfig.CountryCode = "USA" AndAlso g_BaclinkConfig.LaboratoryCode = "FDH" AndAlso
                            {g_FieldNumber.Organism, g_FieldNumber.IsolateNumber, g_FieldNumber.SpecimenType, g_FieldNumber.Serotype, g_FieldNumber.BetaLactamase,
                             g_FieldNumber.ESBL, g_FieldNumber.MRSAScreeningTest, g_FieldNumber.InducibleClindamycin}.Contains(I) Then Continue For
                    If CurrentRecord.Length > locField AndAlso PreviousRecord.Length > locField Then
                        If CurrentRecord(locField) <> PreviousRecord(locField) Then
                            'Any other file type - ANY field has a value NOT SAME as previous then
                            '             set to new isolate
                            ALLSAME = True
                        End If
                    Else
                        If (CurrentRecord.Length > locField AndAlso Not String.IsNullOrEmpty(CurrentRecord(locField))) OrElse
                                (PreviousRecord.Length > locField AndAlso Not String.IsNullOrEmpty(PreviousRecord(locField))) Then
                            ALLSAME = True
                        End If
                    End If
                End If
                ' The first difference is enough; later fields are not examined.
                If ALLSAME Then Exit For
            Next

            'V5.6.0.6. Bcon -791
            'V5.7.0.2 Process if setting = false
            If g_BaclinkConfig.IfRepeatAntibioticThenNewIsolate AndAlso ALLSAME = False Then
                'Continue processing, if any Antibiotics have identical code/test method found.  Then assume
                '   the record should be processed as a separate record
                l_UBnd = UBound(g_ImportFileDrugs)
                ' Even when all fields match, a drug code already present among the LOCALDRUGCOUNT
                ' stored results makes the row a new isolate. With several test methods the row's
                ' test method must also match, so a MIC and a disk result for the same drug stay
                ' together.
                For I = 1 To l_UBnd
                    For DRUG = 1 To LOCALDRUGCOUNT
                        With m_ImportAntibioticResults(DRUG)

                            'V5.8.0.5. Skip drug processing if not a valid record
                            If g_ImportFileDrugs(I).DrugNameFieldNumber <> 0 AndAlso
                                    CurrentRecord.Length > g_ImportFileDrugs(I).DrugNameFieldNumber Then
                                ' MEDITECH codes have "*" removed because stored codes had it
                                ' removed when saved, so "AMP*" here matches a stored "AMP".
                                If .ResultDrugCode = If(g_BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.MEDITECH, CurrentRecord(g_ImportFileDrugs(I).DrugNameFieldNumber).Replace("*", String.Empty), CurrentRecord(g_ImportFileDrugs(I).DrugNameFieldNumber)) Then
                                    If m_NumTestMethods = 1 Then
                                        ALLSAME = True
                                    Else
                                        'Test method
                                        DetermineRecordTestMethod(locRecordTestMethod, CurrentRecord)
                                        If .ResultTestMethod = locRecordTestMethod.ToInvariant Then ALLSAME = True
                                    End If
                                End If
                            End If
                            ' Exit For leaves only the DRUG loop; the outer loop over drug columns
                            ' carries on, but ALLSAME stays True, so the flush below still runs.
                            If ALLSAME Then Exit For
                        End With
                    Next
                Next
            End If

            If ALLSAME = True Then
                'Need to Process
                Dim l_AllEmpty = False
                'V5.8.0.9 If all records are empty, assume that record has already been processed, so
                '       don't process the same isolate again.
                If Not g_BaclinkConfig.ImportFile.SingleRows Then
                    ' Element 0 is ignored. If every later column of PreviousRecord is empty, the
                    ' previous group is taken as already written and CheckProcessIsolate is
                    ' skipped, while PreviousRecord and the isolate are still reset below.
                    l_AllEmpty = Not PreviousRecord.Skip(1).Any(Function(v) Not String.IsNullOrEmpty(v))
                End If

                If Not l_AllEmpty Then
                    ' Writes out the isolate collected from earlier rows and resets LOCALDRUGCOUNT
                    ' to zero, so this row's drugs fill the buffer from slot 1.
                    CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd)
                End If

                ' PreviousRecord is only replaced here, so later rows are compared with the first
                ' row of their group, not with the row just before them.
                PreviousRecord = CType(CurrentRecord.Clone, String())
                ' Called after the flush and before this row's fields and drugs are stored below,
                ' so the reset cannot wipe the new row's values.
                ImportInitIsolate(True, True)
            End If
        End If


        ' Mapped columns are copied for every row, so in multi-row mode the last row of a group
        ' supplies the field values. A field whose column lies past the row's end keeps its
        ' earlier value.
        l_UBnd = UBound(g_BacLinkFields)
        For I = 1 To l_UBnd
            'V5.3.4.1
            If g_BacLinkFields(I).ImportField.LocalFieldNumber > 0 AndAlso
                    I <> g_FieldNumber.TestMethod AndAlso
                    CurrentRecord.Length > g_BacLinkFields(I).ImportField.LocalFieldNumber Then
                g_BacLinkFields(I).ImportField.CurrentLocalValue = CurrentRecord(g_BacLinkFields(I).ImportField.LocalFieldNumber)
            End If
        Next

        Select Case g_BaclinkConfig.ImportFile.FileFormat
            ' A Cerner specimen value such as "C URINE" is cut to "URINE" by Mid from position 3.
            Case BacLinkInputFileFormats.Cerner_Millennium

                'REMOVE LEADING "C " from Cerner Specimen Code VALUE
                If Left(g_BacLinkFields(g_FieldNumber.SpecimenType).ImportField.CurrentLocalValue, 2) = "C " Then
                    g_BacLinkFields(g_FieldNumber.SpecimenType).ImportField.CurrentLocalValue = Mid(g_BacLinkFields(g_FieldNumber.SpecimenType).ImportField.CurrentLocalValue, 3)
                End If
                ' InStr is 1-based and returns 0 when the character is absent, so removal happens
                ' only when a "(" is followed later by a ")".
                CHARPOS1 = InStr(g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue, "(")
                CHARPOS2 = InStr(g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue, ")")
                'REMOVE (P) from Cerner Organism VALUE
                If CHARPOS1 > 0 AndAlso CHARPOS2 > CHARPOS1 Then
                    ' Text before "(" and after ")" is joined with a space and trimmed, e.g. "E.
                    ' coli (P)" becomes "E. coli".
                    g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue = Trim(Left(g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue, CHARPOS1 - 1) & " " & Mid(g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue, CHARPOS2 + 1))
                End If

            ' The NARMS field numbers are indexes into g_BacLinkFields, not record columns. The
            ' organism is built from genus and species, e.g. "Salmonella" and "enterica" give
            ' "Salmonella enterica".
            Case BacLinkInputFileFormats.NARMS
                g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue = _
                    g_BacLinkFields(l_NarmsGenusFieldNumber).ImportField.CurrentLocalValue & " " & g_BacLinkFields(l_NarmsSpeciesFieldNumber).ImportField.CurrentLocalValue
                ' Only the exact text "True" becomes "X"; any other exclude value becomes empty.
                g_BacLinkFields(l_NarmsExcludeFieldNumber).ImportField.CurrentLocalValue =
                        IIf(g_BacLinkFields(l_NarmsExcludeFieldNumber).ImportField.CurrentLocalValue = "True", "X", "")

            Case "WHOAFRO-BACTERIOLOGYLAB"
                ' Only non-integer numeric ages are rewritten: "5" is left alone, while "5.0"
                ' differs from its whole-number text "5" and enters.
                If IsNumeric(g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue) AndAlso
                        CStr(Int(CDbl(g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue))) <> g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue Then
                    LOCALSUBVALUE = Val(g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue)
                    ' A zero value (Val("") is also 0) keeps its text unchanged, and negative ages
                    ' are blanked.
                    If (LOCALSUBVALUE = Val("")) OrElse (LOCALSUBVALUE = Val("0")) Then
                        'SKIP
                    ElseIf LOCALSUBVALUE < 0 Then
                        g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue = ""
                    ElseIf LOCALSUBVALUE >= 1 Then
                        ' Ages of one year or more are truncated, e.g. "2.7" becomes "2".
                        g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue = CStr(Int(CDbl(g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue)))
                    ElseIf LOCALSUBVALUE >= 0.08493150684931507 Then
                        ' Fractions from this threshold up to 1 become whole months, e.g. 0.5 × 12
                        ' gives "6m".
                        g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue = CStr(Int(CDbl(g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue) * 12)) & "m"
                    Else
                        ' Smaller fractions become whole days, e.g. 0.05 × 365 = 18.25 gives
                        ' "18d".
                        g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue = CStr(Int(CDbl(g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue) * 365)) & "d"
                    End If
                End If

            Case BacLinkInputFileFormats.TextDelimited

                'PROCESS SPECIAL FROM SENEGAL RE: SPECIMEN NO AND AGE
                If g_BaclinkConfig.CountryCode = "SEN" AndAlso g_BaclinkConfig.LaboratoryCode = "FAN" Then

                    '   SpecimenType IS EVERYTHING TO THE RIGHT OF THE LAST "/"

                    Dim locpos As Integer = 0

                    ' The specimen type is the text after the last "/" in the specimen number,
                    ' e.g. "1234/U" gives "U". A number without "/" yields an empty specimen type.
                    If InStr(g_BacLinkFields(g_FieldNumber.SpecimenNumber).ImportField.CurrentLocalValue, "/") > 0 Then
                        SIZE = Len(g_BacLinkFields(g_FieldNumber.SpecimenNumber).ImportField.CurrentLocalValue)
                        ' Scanning backwards from the end finds the last slash first. Mid is
                        ' 1-based, so locpos + 1 starts just after it.
                        For I = SIZE To 1 Step -1
                            If Mid(g_BacLinkFields(g_FieldNumber.SpecimenNumber).ImportField.CurrentLocalValue, I, 1) = "/" Then
                                locpos = I
                                Exit For
                            End If
                        Next
                        g_BacLinkFields(g_FieldNumber.SpecimenType).ImportField.CurrentLocalValue = Mid(g_BacLinkFields(g_FieldNumber.SpecimenNumber).ImportField.CurrentLocalValue, locpos + 1)
                    Else
                        g_BacLinkFields(g_FieldNumber.SpecimenType).ImportField.CurrentLocalValue = ""
                    End If

                    Dim locAge As String
                    locAge = g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue
                    ' Unit words are stripped or shortened once spaces are gone. Longer forms are
                    ' replaced before their prefixes ("ans" before "an", "mois" before "moi",
                    ' "jours" before "jour") so no stray letters remain: "3 ans" gives "3", "6
                    ' mois" gives "6m" and "10 jours" gives "10d".
                    locAge = Trim(locAge.Replace(" ", ""))
                    locAge = Trim(LCase(locAge).Replace("ans", ""))
                    locAge = Trim(LCase(locAge).Replace("an", ""))
                    locAge = Trim(LCase(locAge).Replace("nas", ""))
                    locAge = Trim(LCase(locAge).Replace("mois", "m"))
                    locAge = Trim(LCase(locAge).Replace("moi", "m"))
                    locAge = Trim(LCase(locAge).Replace("jours", "d"))
                    locAge = Trim(LCase(locAge).Replace("jour", "d"))
                    ' Slashes and question marks are then removed from what is left.
                    locAge = locAge.Replace("/", "")
                    locAge = locAge.Replace("?", "")
                    g_BacLinkFields(g_FieldNumber.Age).ImportField.CurrentLocalValue = locAge
                End If

        End Select

        'V5.7.0.3 process if the field  actually has a value
        If g_BacLinkFields(g_FieldNumber.TestMethod).ImportField.LocalFieldNumber > 0 AndAlso
                CurrentRecord.Length > g_BacLinkFields(g_FieldNumber.TestMethod).ImportField.LocalFieldNumber OrElse
                Not String.IsNullOrEmpty(g_BacLinkFields(g_FieldNumber.TestMethod).ImportField.LocalFixedValue) Then
            ' The condition groups as (mapped column inside the row) OrElse (fixed value set),
            ' since AndAlso binds tighter than OrElse. Otherwise locRecordTestMethod keeps the
            ' value it was passed in with.
            DetermineRecordTestMethod(locRecordTestMethod, CurrentRecord)
        End If

        l_UBnd = UBound(g_ImportFileDrugs)
        For I = 1 To l_UBnd
            ' The capacity check runs before any skip, so once LOCALDRUGCOUNT reaches the array's
            ' upper bound, the remaining drugs of this row are dropped.
            If LOCALDRUGCOUNT >= UBound(m_ImportAntibioticResults) Then Exit For
            'V5.0.6.1  Support for antibiotic files with variable sequences
            If g_BaclinkConfig.ImportFile.VariableSequence Then
                'Skip if no drug code or result found
                If g_ImportFileDrugs(I).DrugResultFieldNumber <= 0 OrElse
                        CurrentRecord.Length <= g_ImportFileDrugs(I).DrugResultFieldNumber OrElse
                                String.IsNullOrEmpty(CurrentRecord(g_ImportFileDrugs(I).DrugResultFieldNumber)) OrElse
                            g_ImportFileDrugs(I).DrugNameFieldNumber <= 0 OrElse
                                        CurrentRecord.Length <= g_ImportFileDrugs(I).DrugNameFieldNumber OrElse
                            String.IsNullOrEmpty(CurrentRecord(g_ImportFileDrugs(I).DrugNameFieldNumber)) Then

                    'V5.3.3.0
                    If Not (g_ImportFileDrugs(I).DrugQualResultFieldNumber > 0 AndAlso
                            CurrentRecord.Length > g_ImportFileDrugs(I).DrugQualResultFieldNumber AndAlso
                                    Not String.IsNullOrEmpty(CurrentRecord(g_ImportFileDrugs(I).DrugQualResultFieldNumber)) AndAlso
                            g_ImportFileDrugs(I).DrugNameFieldNumber > 0 AndAlso
                                        CurrentRecord.Length > g_ImportFileDrugs(I).DrugNameFieldNumber AndAlso
                            Not String.IsNullOrEmpty(CurrentRecord(g_ImportFileDrugs(I).DrugNameFieldNumber))) Then Continue For

                End If
            End If

            'NEXT ANTIBIOTIC
            LOCALDRUGCOUNT = LOCALDRUGCOUNT + 1

            ' In variable-sequence files a drug is counted only if its code column and either its
            ' result or qualitative result column are non-empty. The next free slot is filled, and
            ' a column outside the row leaves that member as the slot already held it.
            With m_ImportAntibioticResults(LOCALDRUGCOUNT)
                'V1.3.11.02 Read drug Code here, not in output_antibioticandresult, so same drug code can be used twice
                If g_ImportFileDrugs(I).DrugNameFieldNumber > 0 AndAlso
                        CurrentRecord.Length > g_ImportFileDrugs(I).DrugNameFieldNumber Then
                    .ResultDrugCode = CurrentRecord(g_ImportFileDrugs(I).DrugNameFieldNumber)
                End If
                If g_ImportFileDrugs(I).DrugResultFieldNumber > 0 AndAlso
                        CurrentRecord.Length > g_ImportFileDrugs(I).DrugResultFieldNumber Then
                    .ResultTestResult = CurrentRecord(g_ImportFileDrugs(I).DrugResultFieldNumber)
                End If
                If g_ImportFileDrugs(I).DrugMicModifierFieldNumber > 0 AndAlso
                        CurrentRecord.Length > g_ImportFileDrugs(I).DrugMicModifierFieldNumber Then
                    .ResultMicModifier = CurrentRecord(g_ImportFileDrugs(I).DrugMicModifierFieldNumber)
                End If

                'V5.7.0.2
                If g_ImportFileDrugs(I).DrugQualResultFieldNumber > 0 AndAlso
                        CurrentRecord.Length > g_ImportFileDrugs(I).DrugQualResultFieldNumber Then
                    .ResultTestQualResult = CurrentRecord(g_ImportFileDrugs(I).DrugQualResultFieldNumber)
                    ' A qualitative result stands in for the numeric result only when the numeric
                    ' one is empty.
                    If String.IsNullOrEmpty(.ResultTestResult) AndAlso Not String.IsNullOrEmpty(.ResultTestQualResult) Then
                        .ResultTestResult = .ResultTestQualResult
                    End If
                End If

                'Support for various "test methods" (Mic, disk etc.), even for troublesome Vitek 
                If (m_NumTestMethods = 1 AndAlso g_BaclinkConfig.ImportFile.FileFormat <> BacLinkInputFileFormats.Vitek_Observa) OrElse
                    g_BaclinkConfig.ImportFile.MultipleMethodsPerLine = True Then
                    ' The configured per-drug method applies when the file has a single test
                    ' method (except Vitek_Observa) or several methods per line. Otherwise the
                    ' row-level method applies, which is -1 when none was found.
                    .ResultTestMethod = g_ImportFileDrugs(I).DrugTestMethod.ToInvariant
                Else
                    .ResultTestMethod = locRecordTestMethod.ToInvariant
                End If

                'V5.7.0.9 MEDITECH, * indicates interpreted.  remove for match
                If g_BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.MEDITECH Then
                    ' Stored without "*" so the repeated-drug check above compares like with like.
                    .ResultDrugCode = .ResultDrugCode.Replace("*", String.Empty)
                End If

            End With

        Next

        ' In single-row mode each row is a complete isolate and is written out as soon as its
        ' drugs are stored.
        If g_BaclinkConfig.ImportFile.SingleRows Then
            CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd)
        End If
    End Sub

    ''' <summary>
    ''' Writes out the gathered isolate through ImportProcessIsolate and resets the shared drug
    ''' count. The ByRef arguments hand the reset count, test method and patient/specimen flags back
    ''' to the caller.
    ''' </summary>
    Private Sub CheckProcessIsolate(RECORDHIERARCHY As Boolean, l_FirstIsolate As Boolean,
                            ByRef l_NewPatient As Boolean, ByRef l_NewSpecimen As Boolean,
                            ByRef LOCALDRUGCOUNT As Integer, ByRef locRecordTestMethod As Integer, ByRef l_CancelConversion As Boolean, sqliteInsertCmd As SQLiteCommand,
                            Optional l_LevelInHierarchy As Integer = 0, Optional l_PreviousLevelInHierarchy As Integer = 0)

        Dim LOCALFORCENEWSPEC = False
        Dim LOCALNEWORGANISM As Integer = 0
        Dim LOCALNEWSPECSITE = False
        Dim LOCALSAMEORGSTOP = False
        Dim LOCALORGCURRENT = 0

        ' With these locals as initialised, the isolate is flushed here only when l_FirstIsolate
        ' is False and the record is at the level of the isolate gathered so far or above it, so
        ' the specimen and isolate records that follow their patient do not close it. Callers
        ' that give no levels (0 and 0) flush whenever l_FirstIsolate is False.
        If RECORDHIERARCHY Then
            'V5.0.0.6 if matching on onelinetables, either patient/organism changes then new isolate

            If l_LevelInHierarchy <= l_PreviousLevelInHierarchy AndAlso Not (LOCALNEWORGANISM > LOCALORGCURRENT OrElse l_FirstIsolate) OrElse LOCALFORCENEWSPEC Then
                ' In this branch the flags passed on are the False locals, and the test method is
                ' also set back to -1 for the next isolate.
                ImportProcessIsolate(LOCALNEWSPECSITE, LOCALSAMEORGSTOP, l_CancelConversion, sqliteInsertCmd)
                LOCALDRUGCOUNT = 0
                locRecordTestMethod = -1
            End If
        Else
            ' The non-hierarchical path always flushes and marks the next isolate as a new patient
            ' and specimen; locRecordTestMethod is not reset here.
            l_NewPatient = True
            l_NewSpecimen = True
            ImportProcessIsolate(l_NewPatient, l_NewSpecimen, l_CancelConversion, sqliteInsertCmd)
            LOCALDRUGCOUNT = 0
        End If

    End Sub
    ''' <summary>
    ''' Resolves the row's test method to an integer code. The text comes from the mapped column if
    ''' it lies inside the row, otherwise from the configured fixed value, otherwise it is empty.
    ''' </summary>
    Private Sub DetermineRecordTestMethod(ByRef locRecordTestMethod As Integer, LOCALVALUE() As String)
        Dim locValue As String

        'Get the TestMethod, for Vitek, 
        If g_BacLinkFields(g_FieldNumber.TestMethod).ImportField.LocalFieldNumber > 0 AndAlso
            LOCALVALUE.Length > g_BacLinkFields(g_FieldNumber.TestMethod).ImportField.LocalFieldNumber Then
            locValue = LOCALVALUE(g_BacLinkFields(g_FieldNumber.TestMethod).ImportField.LocalFieldNumber)
        ElseIf Not String.IsNullOrEmpty(g_BacLinkFields(g_FieldNumber.TestMethod).ImportField.LocalFixedValue) Then
            locValue = g_BacLinkFields(g_FieldNumber.TestMethod).ImportField.LocalFixedValue
        Else
            locValue = String.Empty
        End If

        'V5.7.2.0 Vitek Observa/Databeam TestMethod is just MIC or DISC
        Select Case g_BaclinkConfig.ImportFile.FileFormat
            ' For Vitek_Observa and Copernico any non-empty value means MIC and an empty one means
            ' DISK, so these formats always produce text to match.
            Case BacLinkInputFileFormats.Vitek_Observa, BacLinkInputFileFormats.Copernico
                If locValue <> "" Then
                    locValue = "MIC"
                Else
                    locValue = "DISK"
                End If
        End Select

        locRecordTestMethod = -1
        If Not String.IsNullOrEmpty(locValue) Then
            ' WhoMatching matches the text against the test method field, and its reply goes
            ' through Val, so a non-numeric reply becomes 0. An empty value leaves -1.
            locRecordTestMethod = CInt(Val(WhoMatching(locValue, New DictionaryInfoEntry() {}, New DictionaryInfoEntry() {}, String.Empty, g_FieldNumber.TestMethod, String.Empty, String.Empty, String.Empty, String.Empty, False, String.Empty, String.Empty, True)))
        End If
    End Sub

End Module
End Namespace
