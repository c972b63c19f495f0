' Turns one input text line or one database row into an array of field strings with the first
' field at index 1. It then either hands the array to ProcessNonHierarchicalRecord or, for the
' hierarchical formats, reads it as one patient, specimen, isolate, comment or drug line. Values
' go into the shared field table g_BacLinkFields and the drug table m_ImportAntibioticResults. The
' caller carries the running state between lines through the ByRef flags, LOCALDRUGCOUNT and
' l_PreviousLevelInHierarchy. When a line opens a new patient, specimen or isolate,
' CheckProcessIsolate runs first with the new level and the previous level; only then is the level
' updated and the new values stored. The last specimen and isolate keys live in Static locals, so
' they persist from call to call.
Imports System.Data.SQLite
Imports TorroTec
Imports TorroTec.DataManipulation

Namespace BacLink
Partial Module modImportRoutines
#Region "Process Generic Method"

    ' The levels of the records of the hierarchical formats, from the patient down to the isolate
    ' and its results.
    Private Const PatientLevel As Integer = 1
    Private Const SpecimenLevel As Integer = 2
    Private Const IsolateLevel As Integer = 3

    ''' <summary>
    ''' Must be called once per line, in file order, with the same ByRef variables each time,
    ''' because they hold the patient, specimen, isolate and drug count from earlier lines. Parse
    ''' selects the splitter: "DELIMITED", "FIXED", or any other value for a database row. A
    ''' database row is read from accessReader when one is given and from recordValues otherwise.
    ''' </summary>
    Private Sub ProcessGeneric(ByRef l_CancelConversion As Boolean,
                              ByVal DDDD As String,
                              ByVal CHECKQUOTES As Boolean,
                              ByRef l_NewPatient As Boolean,
                              ByRef l_NewSpecimen As Boolean,
                              ByRef l_FirstIsolate As Boolean,
                              ByRef l_PreviousLevelInHierarchy As Integer,
                              ByRef LOCALDRUGCOUNT As Integer,
                              ByRef LOCALVALUE() As String,
                              ByRef LOCALVALUE0() As String,
                              ByRef locRecordTestMethod As Integer,
                              accessReader As OleDb.OleDbDataReader,
                              recordValues As List(Of Object),
                              RECORDHIERARCHY As Boolean,
                              l_NarmsExcludeFieldNumber As Integer,
                              l_NarmsGenusFieldNumber As Integer,
                              l_NarmsSpeciesFieldNumber As Integer,
                              Parse As String,
                              sqliteInsertCmd As SQLiteCommand,
                              Optional rowNumber As Long = -1)

        ' A line is skipped only when the text is blank and there is neither a reader nor a value
        ' list; a blank DDDD is still processed when either source is present.
        If String.IsNullOrWhiteSpace(DDDD) AndAlso accessReader Is Nothing AndAlso recordValues Is Nothing Then
            Return
        End If

        Dim J As Integer
        Static l_Specimen As String = String.Empty
        Static l_Isolate As String = String.Empty
        ' The last specimen and isolate are kept from line to line of one file and forgotten
        ' while the file's first isolate is still open, so a new file does not match the last one.
        If l_FirstIsolate Then
            l_Specimen = String.Empty
            l_Isolate = String.Empty
        End If

        Select Case Parse
            Case "DELIMITED"
                ' The line is split on the configured delimiter, with CHECKQUOTES passed through,
                ' and the result fills LOCALVALUE; everything below reads the first field at
                ' LOCALVALUE(1).
                Misc.ParseDelimitedLine(DDDD, g_BaclinkConfig.ImportFile.FieldDelimiter, CHECKQUOTES, 0, LOCALVALUE, 0, True)
            Case "FIXED"
                ParseFixedColumns(DDDD, LOCALVALUE)
            Case Else 'DAO OR ADO
                If accessReader Is Nothing Then
                    ' The array is sized one larger than the value count so that value rvI lands
                    ' at index rvI + 1, which matches the text parsers. Three values give indexes
                    ' 0 to 3, with index 0 unused; a null or DBNull value leaves its slot Nothing.
                    ReDim LOCALVALUE(recordValues.Count)
                    Dim rvI As Integer

                    For rvI = 0 To recordValues.Count - 1
                        If recordValues(rvI) Is Nothing OrElse recordValues(rvI) Is DBNull.Value Then
                            Continue For
                        End If


                        ' A date becomes yyyyMMdd text; every other value is converted with
                        ' ToString and trimmed.
                        If recordValues(rvI).GetType() Is GetType(DateTime) Then
                            Dim DateTemp As DateTime = DatabaseHelper.NullSafeDate(recordValues(rvI))
                            LOCALVALUE(rvI + 1) = DateTemp.ToString("yyyyMMdd")
                        Else
                            LOCALVALUE(rvI + 1) = recordValues(rvI).ToString().Trim()
                        End If
                    Next
                Else
                    ' The same one-based layout applies here: column J goes to index J + 1, so a
                    ' reader with 5 columns gives indexes 0 to 5.
                    ReDim LOCALVALUE(accessReader.FieldCount)
                    ' Directly import all columns.

                    For J = 0 To accessReader.FieldCount - 1
                        If accessReader.GetFieldType(J) Is GetType(DateTime) Then
                            Dim DateTemp As DateTime = DatabaseHelper.NullSafeDate(accessReader.Item(J))
                            ' NullSafeDate returns DateTime.MinValue for an empty date, and that
                            ' case is written as an empty string rather than a formatted minimum
                            ' date.
                            If DateTemp <> DateTime.MinValue Then
                                LOCALVALUE(J + 1) = DateTemp.ToString(DateFormatStrings.YearMonthDayFormat)
                            Else
                                LOCALVALUE(J + 1) = String.Empty
                            End If
                        Else
                            ' A numeric row-index column is written in invariant form; a DBNull
                            ' value leaves the slot Nothing.
                            If accessReader.GetName(J) = DataManipulation.ManipulationLibrary.RowIndexColumnName AndAlso (accessReader.GetFieldType(J) Is GetType(Int32) OrElse accessReader.GetFieldType(J) Is GetType(Int64) OrElse accessReader.GetFieldType(J) Is GetType(Double)) Then
                                Dim val As Object = accessReader.Item(J)
                                If Not IsDBNull(val) Then
                                    Select Case accessReader.GetFieldType(J)
                                        Case GetType(Int32)
                                            LOCALVALUE(J + 1) = DatabaseHelper.NullSafeInt(val, -1).ToInvariant()
                                        Case GetType(Int64)
                                            LOCALVALUE(J + 1) = DatabaseHelper.NullSafeLong(val, 0).ToInvariant()
                                        Case GetType(Double)
                                            LOCALVALUE(J + 1) = DatabaseHelper.NullSafeDouble(val).ToInvariant("")
                                    End Select
                                End If
                            ElseIf accessReader.GetFieldType(J) Is GetType(String) Then
                                ' Only string columns are trimmed; the numeric and other types
                                ' below are written untrimmed.
                                LOCALVALUE(J + 1) = DatabaseHelper.NullSafeString(accessReader.Item(J)).Trim()
                            Else
                                ' For other columns, DBNull leaves the slot Nothing, the three
                                ' numeric types are written in invariant form, and any other type
                                ' uses its own ToString.
                                Dim val As Object = accessReader.Item(J)
                                If Not IsDBNull(val) Then
                                    Select Case accessReader.GetFieldType(J)
                                        Case GetType(Int32)
                                            LOCALVALUE(J + 1) = DatabaseHelper.NullSafeInt(val, -1).ToInvariant()
                                        Case GetType(Int64)
                                            LOCALVALUE(J + 1) = DatabaseHelper.NullSafeLong(val, 0).ToInvariant()
                                        Case GetType(Double)
                                            LOCALVALUE(J + 1) = DatabaseHelper.NullSafeDouble(val).ToInvariant("")
                                        Case Else
                                            LOCALVALUE(J + 1) = val.ToString()
                                    End Select
                                End If
                            End If
                        End If
                    Next
                End If
        End Select

        ' An upper bound of 1 means the array holds a single field. For example, a one-value row
        ' gives Length 2, so the line is dropped here before any format handling.
        If LOCALVALUE.Length - 1 = 1 Then
            Exit Sub
        End If

        ' Flat formats listed in StandardProcessingFormats pass the whole record and all running
        ' state to ProcessNonHierarchicalRecord; every other format is handled line by line in the
        ' Select below.
        If StandardProcessingFormats.Contains(g_BaclinkConfig.ImportFile.FileFormat) Then
            ProcessNonHierarchicalRecord(LOCALVALUE, LOCALVALUE0, LOCALDRUGCOUNT,
                                         locRecordTestMethod, RECORDHIERARCHY, l_FirstIsolate, l_NewSpecimen,
                                         l_NewPatient, l_NarmsGenusFieldNumber, l_NarmsExcludeFieldNumber, l_NarmsSpeciesFieldNumber,
                                         l_CancelConversion, sqliteInsertCmd)
        Else
            Select Case g_BaclinkConfig.ImportFile.FileFormat
                Case BacLinkInputFileFormats.Osiris
                    'CONVERSION OF OSIRIS STANDARD RECORD
                    Select Case LOCALVALUE(1)
                        ' Each line has a label in LOCALVALUE(1), in English or French, and its
                        ' value in LOCALVALUE(2). A patient-name line opens a new patient, and
                        ' CheckProcessIsolate receives PatientLevel together with the level of the
                        ' line before.
                        Case "Patient.Name", "Patient.Nom" 'PATIENT NAME
                            'this removes isolates to be linked with wrong patient
                            CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd, PatientLevel, l_PreviousLevelInHierarchy)
                            ' The level is updated only after CheckProcessIsolate, so the call
                            ' still sees the previous level.
                            l_PreviousLevelInHierarchy = PatientLevel
                            g_BacLinkFields(g_FieldNumber.LastName).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Patient.Code" 'PATIENT IDENTIFIER
                            ' The remaining patient and ward labels only fill fields of the
                            ' patient already opened; they do not change the hierarchy level.
                            g_BacLinkFields(g_FieldNumber.PatientNumber).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Patient.Date of Birth", "Patient.Date de naissance" 'DATE OF BIRTH
                            g_BacLinkFields(g_FieldNumber.DateOfBirth).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Patient.First", "Patient.Prénom" 'FIRST NAME
                            g_BacLinkFields(g_FieldNumber.FirstName).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Patient.Sex", "Patient.Sexe" 'GENDER
                            g_BacLinkFields(g_FieldNumber.Sex).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Ward Stay.Ward", "Séjour clinique.Service clinique" 'LOCATION
                            g_BacLinkFields(g_FieldNumber.Location).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Isolated Microorganism.Microorganism", "Germe isolé.Germe" 'ORGANISM
                            ' An organism line opens an isolate. The call, the level update and
                            ' the cleared first-isolate flag all come before the new organism
                            ' overwrites the previous one.
                            CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd, IsolateLevel, l_PreviousLevelInHierarchy)
                            l_PreviousLevelInHierarchy = IsolateLevel
                            l_FirstIsolate = False
                            g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Plate Image.System ID" 'SYSTEM ID - never used
                        Case "Antibiotic Result.Antibiotic", "Résultats des mesures.Antibiotique" 'ANTIMICROBIAL
                            ' A drug line takes the next slot only while the count is below
                            ' UBound, so the count never passes UBound. With UBound 3 and a count
                            ' of 3, a further drug line is ignored.
                            If LOCALDRUGCOUNT < UBound(m_ImportAntibioticResults) Then
                                LOCALDRUGCOUNT += 1
                                m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultDrugCode = LOCALVALUE(2)
                            End If
                        Case "Antibiotic Result.Diameter", "Résultats des mesures.Diamètre" 'ANTIBIOTIC RESULT DIAMETER
                            ' Result lines write into the slot of the latest drug line, so they
                            ' must follow it. The <= test lets them fill the last slot as well,
                            ' and diameter and raw results both set the method to 0.
                            If LOCALDRUGCOUNT <= UBound(m_ImportAntibioticResults) Then
                                m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestResult = LOCALVALUE(2)
                                m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestMethod = 0
                            End If
                        Case "Antibiotic Result.Raw RIS", "Résultats des mesures.RIS brut" 'ANTIBIOTIC RESULT QUALITATIVE
                            If LOCALDRUGCOUNT <= UBound(m_ImportAntibioticResults) Then
                                m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestQualResult = LOCALVALUE(2)
                                m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestMethod = 0
                            End If
                        Case "Antibiotic Result.Expert RIS", "Résultats des mesures.RIS expertisé" 'EXPERT RIS
                        Case "Antibiotic Result.Expert Comments", "Résultats des mesures.Commentaires du système expert" 'EXPERT COMMENTS
                        Case "Exam.Code", "Analyse.Code" 'PRELIMINARY ID
                            ' An exam-code line opens a specimen and becomes its specimen number;
                            ' later sample date and type lines fill that specimen.
                            CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd, SpecimenLevel, l_PreviousLevelInHierarchy)
                            l_PreviousLevelInHierarchy = SpecimenLevel
                            l_FirstIsolate = False
                            g_BacLinkFields(g_FieldNumber.SpecimenNumber).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Exam.Exam Date", "Analyse.Date d'analyse"":"
                            ' UNUSED
                        Case "Exam.Sample Date", "Analyse.Date du prélèvement" 'SPECIMEN COLLECTION DATE
                            g_BacLinkFields(g_FieldNumber.SpecimenDate).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Exam.Sample Type", "Analyse.Prélèvement" 'SPECIMEN TYPE/DESCRIPTION
                            g_BacLinkFields(g_FieldNumber.SpecimenType).ImportField.CurrentLocalValue = LOCALVALUE(2)
                        Case "Result.AST", "Résultat.Antibiogramme"
                            ' UNUSED
                        Case "Result.Clinician Comments", "Résultat.Commentaires pour le clinicien" 'CLINICIAN COMMENTS
                        Case "Result.Comment", "Résultat.Commentaires"
                            ' UNUSED
                        Case "Result.Validation Comments", "Résultat.Commentaires pour le laboratoire" 'VALIDATION COMMENTS

                    End Select

                Case BacLinkInputFileFormats.SensititreInterface

                    'CONVERSION OF SENSITITRE INTERFACE STANDARD RECORD

                    Dim MYSTRING_ARRAY(50) As String
                    Dim zz As String

                    ' The record type is the last character of the first field, so a first field
                    ' of "1O" selects the O case. H and L lines match a case but change nothing.
                    Select Case Right(LOCALVALUE(1), 1)
                        Case "H", "L"
                        Case "P"
                            CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd, PatientLevel, l_PreviousLevelInHierarchy)
                            l_PreviousLevelInHierarchy = PatientLevel
                            g_BacLinkFields(g_FieldNumber.PatientNumber).ImportField.CurrentLocalValue = LOCALVALUE(3)
                            ' Field 6 is split on "^": part 1 is stored as the last name and part
                            ' 2 as the first name, so "A^B" gives last name A and first name B.
                            Misc.ParseDelimitedLine(LOCALVALUE(6), "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                            g_BacLinkFields(g_FieldNumber.LastName).ImportField.CurrentLocalValue = MYSTRING_ARRAY(1)
                            g_BacLinkFields(g_FieldNumber.FirstName).ImportField.CurrentLocalValue = MYSTRING_ARRAY(2)
                            g_BacLinkFields(g_FieldNumber.DateOfBirth).ImportField.CurrentLocalValue = LOCALVALUE(8)
                            g_BacLinkFields(g_FieldNumber.Sex).ImportField.CurrentLocalValue = LOCALVALUE(9)
                        Case "O"
                            With g_BaclinkConfig.ImportFile
                                Dim l_TempDate As String
                                ' An O line whose key in LOCALVALUE(3) equals the last key in
                                ' l_Specimen changes nothing. Only a changed key opens a new
                                ' specimen and replaces the stored key.
                                If l_Specimen <> LOCALVALUE(3) Then
                                    CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd, SpecimenLevel, l_PreviousLevelInHierarchy)
                                    l_PreviousLevelInHierarchy = SpecimenLevel
                                    l_FirstIsolate = False
                                    l_Specimen = LOCALVALUE(3)
                                    ' MYSTRING_ARRAY is refilled by every split, so each value is
                                    ' copied out right after its own split and before the next
                                    ' one.
                                    Misc.ParseDelimitedLine(l_Specimen, "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                                    g_BacLinkFields(g_FieldNumber.SpecimenNumber).ImportField.CurrentLocalValue = MYSTRING_ARRAY(1)
                                    If g_BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.SensititreInterface Then
                                        Misc.ParseDelimitedLine(LOCALVALUE(5), "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                                        ' The date is part 7 of field 5.
                                        l_TempDate = MYSTRING_ARRAY(7)
                                    Else
                                        l_TempDate = LOCALVALUE(8)
                                    End If
                                    ' Only the first 8 characters of the date text are kept, so a
                                    ' 14-character value keeps characters 1 to 8.
                                    g_BacLinkFields(g_FieldNumber.SpecimenDate).ImportField.CurrentLocalValue = Left$(l_TempDate, 8)
                                    Misc.ParseDelimitedLine(LOCALVALUE(16), "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                                    ' Specimen type, location and department each come from part 1
                                    ' of fields 16, 28 and 30. The type is written to both
                                    ' SpecimenType and SpecimenTypeOriginal.
                                    g_BacLinkFields(g_FieldNumber.SpecimenType).ImportField.CurrentLocalValue = MYSTRING_ARRAY(1)
                                    If g_BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.SensititreInterface Then
                                        g_BacLinkFields(g_FieldNumber.SpecimenTypeOriginal).ImportField.CurrentLocalValue = MYSTRING_ARRAY(1)
                                    End If
                                    Misc.ParseDelimitedLine(LOCALVALUE(28), "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                                    g_BacLinkFields(g_FieldNumber.Location).ImportField.CurrentLocalValue = MYSTRING_ARRAY(1)
                                    Misc.ParseDelimitedLine(LOCALVALUE(30), "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                                    g_BacLinkFields(g_FieldNumber.Department).ImportField.CurrentLocalValue = MYSTRING_ARRAY(1)
                                End If
                            End With
                        Case "C"
                            With g_BaclinkConfig.ImportFile
                                If g_BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.SensititreInterface Then
                                    Misc.ParseDelimitedLine(LOCALVALUE(4), "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                                    ' Field 4 is split and part 1 names the kind of line. PRELIMID
                                    ' sets the organism from part 3. A later FINALID replaces it
                                    ' only when part 2 is not blank. Both write Organism and
                                    ' OrganismOriginal, and neither opens an isolate.
                                    Select Case MYSTRING_ARRAY(1)
                                        Case "PRELIMID"
                                            g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue = MYSTRING_ARRAY(3)
                                            g_BacLinkFields(g_FieldNumber.OrganismOriginal).ImportField.CurrentLocalValue = MYSTRING_ARRAY(3)
                                        Case "FINALID"
                                            If Trim$(MYSTRING_ARRAY(2)) <> "" Then
                                                g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue = MYSTRING_ARRAY(3)
                                                g_BacLinkFields(g_FieldNumber.OrganismOriginal).ImportField.CurrentLocalValue = MYSTRING_ARRAY(3)
                                            End If
                                    End Select
                                End If
                            End With
                        Case "R"
                            ' Field 3 is split first, and zz becomes the first three characters of
                            ' its part 7, trimmed.
                            Misc.ParseDelimitedLine(LOCALVALUE(3), "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                            With g_BaclinkConfig.ImportFile
                                If g_BaclinkConfig.ImportFile.FileFormat = BacLinkInputFileFormats.SensititreInterface Then
                                    'COLUMN 7
                                    zz = Trim$(Left$(MYSTRING_ARRAY(7), 3))

                                    ' For MIC lines, the drug code in part 5 must be taken before
                                    ' field 4 is split into the same array. The result is then
                                    ' part 1 of field 4, stored with method 1. No entry is added
                                    ' while the count is at UBound.
                                    If zz = "MIC" Then
                                        If LOCALDRUGCOUNT < UBound(m_ImportAntibioticResults) Then
                                            LOCALDRUGCOUNT = LOCALDRUGCOUNT + 1
                                            m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultDrugCode = MYSTRING_ARRAY(5)
                                            Misc.ParseDelimitedLine(LOCALVALUE(4), "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                                            m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestResult = MYSTRING_ARRAY(1)
                                            m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestMethod = 1
                                        End If
                                    ElseIf MYSTRING_ARRAY(4) = "BETA" Then
                                        If LOCALDRUGCOUNT < UBound(m_ImportAntibioticResults) Then
                                            LOCALDRUGCOUNT += 1
                                            m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultDrugCode = MYSTRING_ARRAY(4)
                                            Misc.ParseDelimitedLine(LOCALVALUE(4), "^", CHECKQUOTES, 0, MYSTRING_ARRAY, 0, True)
                                            m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestResult = MYSTRING_ARRAY(2)
                                            m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestMethod = -1
                                        End If
                                    End If
                                End If
                            End With

                    End Select

                ' The record type is the third character of the first field, because Mid is
                ' 1-based; a first field of "01P" selects the patient case. Every field is read
                ' from a fixed position.
                Case BacLinkInputFileFormats.MicroscanInterface

                    'CONVERSION OF MICROSCAN STANDARD RECORD
                    Select Case Mid(LOCALVALUE(1), 3, 1)
                        Case "P"
                            ' A P line opens a patient and fills the patient's number, names,
                            ' birth date, animal, sex, location and department from fields 3 to
                            ' 17.
                            CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd, PatientLevel, l_PreviousLevelInHierarchy)
                            l_PreviousLevelInHierarchy = PatientLevel
                            g_BacLinkFields(g_FieldNumber.PatientNumber).ImportField.CurrentLocalValue = LOCALVALUE(3)
                            g_BacLinkFields(g_FieldNumber.LastName).ImportField.CurrentLocalValue = LOCALVALUE(4)
                            g_BacLinkFields(g_FieldNumber.FirstName).ImportField.CurrentLocalValue = LOCALVALUE(5)
                            g_BacLinkFields(g_FieldNumber.DateOfBirth).ImportField.CurrentLocalValue = LOCALVALUE(6)
                            g_BacLinkFields(g_FieldNumber.Animal).ImportField.CurrentLocalValue = LOCALVALUE(13)
                            g_BacLinkFields(g_FieldNumber.Sex).ImportField.CurrentLocalValue = LOCALVALUE(7)
                            g_BacLinkFields(g_FieldNumber.Location).ImportField.CurrentLocalValue = LOCALVALUE(15)
                            g_BacLinkFields(g_FieldNumber.Department).ImportField.CurrentLocalValue = LOCALVALUE(17)
                        Case "B"
                            ' A B line opens a specimen but, unlike the specimen cases of the
                            ' other formats, leaves l_FirstIsolate unchanged.
                            CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd, SpecimenLevel, l_PreviousLevelInHierarchy)
                            l_PreviousLevelInHierarchy = SpecimenLevel
                            g_BacLinkFields(g_FieldNumber.SpecimenNumber).ImportField.CurrentLocalValue = LOCALVALUE(3)
                            g_BacLinkFields(g_FieldNumber.SpecimenType).ImportField.CurrentLocalValue = LOCALVALUE(8)
                            ' Field 21 sets the location only when it is not empty. The fallback
                            ' to field 20 at the end of this case applies only while Location is
                            ' still empty at that point.
                            If LOCALVALUE(21) <> "" Then
                                g_BacLinkFields(g_FieldNumber.Location).ImportField.CurrentLocalValue = LOCALVALUE(21)
                            End If
                            ' When field 9 is Y and field 8 gave no specimen type, the type
                            ' defaults to URINE.
                            Select Case LOCALVALUE(9)
                                Case "Y"
                                    If String.IsNullOrEmpty(LOCALVALUE(8)) Then
                                        g_BacLinkFields(g_FieldNumber.SpecimenType).ImportField.CurrentLocalValue = "URINE"
                                    End If
                            End Select
                            ' The specimen date is taken from field 10 as read, without trimming
                            ' it to 8 characters.
                            g_BacLinkFields(g_FieldNumber.SpecimenDate).ImportField.CurrentLocalValue = LOCALVALUE(10)
                            If g_BacLinkFields(g_FieldNumber.Location).ImportField.CurrentLocalValue = "" Then g_BacLinkFields(g_FieldNumber.Location).ImportField.CurrentLocalValue = LOCALVALUE(20)
                        Case "F"
                        Case "R"
                            ' An R line whose key in LOCALVALUE(3) equals l_Isolate only updates
                            ' the open isolate. A new key opens an isolate and is stored in
                            ' l_Isolate, which is cleared when l_FirstIsolate is set on entry.
                            If LOCALVALUE(3) <> l_Isolate Then
                                CheckProcessIsolate(RECORDHIERARCHY, l_FirstIsolate, l_NewPatient, l_NewSpecimen, LOCALDRUGCOUNT, locRecordTestMethod, l_CancelConversion, sqliteInsertCmd, IsolateLevel, l_PreviousLevelInHierarchy)
                                l_PreviousLevelInHierarchy = IsolateLevel
                                l_FirstIsolate = False
                                l_Isolate = LOCALVALUE(3)
                            End If
                            ' Organism and beta-lactamase are rewritten on every R line, even when
                            ' the line does not open a new isolate.
                            g_BacLinkFields(g_FieldNumber.Organism).ImportField.CurrentLocalValue = LOCALVALUE(13)
                            g_BacLinkFields(g_FieldNumber.BetaLactamase).ImportField.CurrentLocalValue = LOCALVALUE(15)
                            Dim l_StsResult As String = LOCALVALUE(17)
                            Dim l_GmsResult As String = LOCALVALUE(19)
                            ' The values in fields 17 and 19 become extra drug entries named StS
                            ' and GmS. They are added only when a value is exactly R or S and the
                            ' table still has room, and no test method is set for them.
                            Select Case l_StsResult
                                Case "R", "S"
                                    If LOCALDRUGCOUNT < UBound(m_ImportAntibioticResults) Then
                                        LOCALDRUGCOUNT += 1
                                        m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultDrugCode = "StS"
                                        m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestResult = l_StsResult
                                    End If
                            End Select
                            Select Case l_GmsResult
                                Case "R", "S"
                                    If LOCALDRUGCOUNT < UBound(m_ImportAntibioticResults) Then
                                        LOCALDRUGCOUNT += 1
                                        m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultDrugCode = "GmS"
                                        m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestResult = l_GmsResult
                                    End If
                            End Select
                        Case "M"
                            ' Each M line adds one drug when there is room. Its code is field 3 in
                            ' upper case, and its result is field 5.
                            If LOCALDRUGCOUNT < UBound(m_ImportAntibioticResults) Then
                                LOCALDRUGCOUNT += 1
                                m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultDrugCode = UCase(LOCALVALUE(3))
                                Dim STraw As String = LOCALVALUE(4)
                                m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestResult = LOCALVALUE(5)

                                ' N/R becomes an empty result and EBL is stored as R; every other
                                ' result is kept as read, and the method is set to 1.
                                Select Case m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestResult
                                    Case "N/R"
                                        m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestResult = ""
                                    Case "EBL"
                                        m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestResult = "R"
                                End Select

                                m_ImportAntibioticResults(LOCALDRUGCOUNT).ResultTestMethod = 1

                            End If
                            ' The hierarchy level is set to the isolate level after every M record,
                            ' even when the drug table was already full.
                            l_PreviousLevelInHierarchy = IsolateLevel
                    End Select

            End Select

        End If
    End Sub

#End Region

End Module
End Namespace
