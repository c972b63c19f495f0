Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports System.IO
Imports System.Text

Namespace CALNEVIO.CALSAZA.Library

    ''' <summary>
    ''' Builds submission records from a CALNEVIO isolate listing. Rows that share a sample key are
    ''' merged into one sample, with each row adding an isolate, and each sample is written as one
    ''' line.
    ''' </summary>
    Class CommonRoutines

#Region " Constants "

        '' This value defines the Surveillance Category Code for the CALSAZA_A module (i.e., although '5' can be used as the category code for CALSAZA_A samples
        '' that are submissions from non-ESP hospitals, this does not apply to direct report submissions such as these.
        Private Const SurveillanceCategory As Integer = 6

        ''' <summary>
        ''' This fixed facility code is written into every sample and is also the customer part of
        ''' the sample key.
        ''' </summary>
        Private Const TestFacilityCode As Integer = 1001
        ''' <summary>
        ''' A core field position greater than this means the column exists in the listing.
        ''' Otherwise the column is not read and the field keeps its default.
        ''' </summary>
        Private Const DefaultFieldPosition As Integer = 0

        Private Const VersionID As String = "W701"

        '' Define template for WTx variables
        Private Const WardTypeParameterTemplate As String = "@wt{0}"

#End Region

#Region " Subclasses "

        Private Class FieldNames
            Public Const PatientID As String = "PATIENT_ID"
            Public Const SpecimenDate As String = "SPEC_DATE"
            Public Const SpecimenType As String = "SPEC_TYPE"
            Public Const SpecimenID As String = "SPEC_NUM"
            Public Const Sex As String = "SEX"
            Public Const DOB As String = "DATE_BIRTH"
            Public Const WardType As String = "WARD_TYPE"
            Public Const PatientType As String = "PAT_TYPE"
            Public Const Ward As String = "WARD"
            Public Const DateData As String = "DATE_DATA"
            Public Const Organism As String = "ORGANISM"
            Public Const Country As String = "COUNTRY_A"
        End Class

        '' Ward types
        Private Class WardTypes
            ''' <summary>
            ''' Compared after upper-casing the ward type, so entries must be upper case. Any ward
            ''' type not listed, blank included, counts as outpatient (1).
            ''' </summary>
            Public Shared ReadOnly Inpatient As String()
            Shared Sub New()
                Inpatient = {"IN", "I", "INX", "ICU", "INT"}
            End Sub
        End Class

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Exports the isolates whose specimen date falls in the month of CALSAZA_Month; any day of
        ''' that month gives the same result. Always returns True, so failures surface only as
        ''' exceptions from reading or writing.
        ''' </summary>
        Public Shared Function SaveRecordset(ByVal accessFile As String, ByVal coreFieldPositions As CoreFieldPositions, _
                                             ByVal outputPath As String, ByVal outputFile As String, _
                                             ByVal databaseFields As DataField(), ByVal CALSAZA_Month As Date) As Boolean


            '' Read in data from access file
            Dim sampleRecords As List(Of CALNEVIO.CALSAZA.Components.Sample) = _
                ReadSamplesFromDatabase(accessFile, coreFieldPositions, databaseFields, CALSAZA_Month)

            '' Write data to file
            WriteSamplesToFile(outputPath, outputFile, sampleRecords)

            Return True

        End Function

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Each row is either merged into a sample already seen with the same key or starts a new
        ''' sample. Only rows whose organism has a CALSAZA_Organisms entry come back from the query.
        ''' </summary>
        Private Shared Function ReadSamplesFromDatabase(ByVal accessFile As String, ByVal coreFieldPositions As CoreFieldPositions, _
                                                        ByVal databaseFields As DataField(), ByVal CALSAZA_Month As Date) As List(Of Components.Sample)

            '' Declarations
            Dim sampleRecords As Dictionary(Of String, Components.Sample)
            Dim existingSample As CALNEVIO.CALSAZA.Components.Sample
            Dim strSQL As String

            '' Instantiate dictionary
            sampleRecords = New Dictionary(Of String, Components.Sample)

            '' Generate SQL query
            strSQL = GenerateSQL()

            '' Read in samples from database
            Using connection As New OleDbConnection(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source='{0}';", accessFile))
                Using cmd As New OleDbCommand(strSQL, connection)
                    ' OLE DB binds parameters by position, not by name, so they must be added in
                    ' placeholder order: start date, then end date.
                    AddCalsazaParameters(cmd, CALSAZA_Month)

                    connection.Open()

                    Using reader As OleDbDataReader = cmd.ExecuteReader()
                        While (reader.Read())

                            '' Check whether sample already exists
                            existingSample = FindExistingSample(sampleRecords, reader, coreFieldPositions)

                            '' If existing sample was found, update its antibiotic information;
                            '' otherwise, process the sample as a new entry
                            If (existingSample Is Nothing) Then
                                ProcessNewSample(sampleRecords, reader, coreFieldPositions)
                            Else
                                AppendIsolateData(existingSample, reader, coreFieldPositions)
                            End If

                        End While
                    End Using
                End Using
            End Using

            Return sampleRecords.Values.ToList()

        End Function

        ''' <summary>
        ''' outputPath and outputFile are joined with no separator, so outputPath must end with one.
        ''' An existing file is overwritten, and ASCII encoding turns any non-ASCII character into
        ''' "?".
        ''' </summary>
        Private Shared Sub WriteSamplesToFile(ByVal outputPath As String, ByVal outputFile As String, ByVal sampleRecords As List(Of Components.Sample))

            '' Generate the output file's fully qualified path
            Dim outputFullPath As String = Path.GetFullPath(String.Format("{0}{1}", outputPath, outputFile))

            '' Open output file for writing
            Using sw As New StreamWriter(outputFullPath, False, Encoding.ASCII)
                For Each sampleRecord As Components.Sample In sampleRecords
                    sw.WriteLine(sampleRecord.ToString())
                Next
            End Using

        End Sub

        ''' <summary>
        ''' Rebuilds the sample key from the current row. It must equal the key Sample.GetKey
        ''' returns for a sample built from the same row. Otherwise the row is not merged, and
        ''' adding the new sample can fail on a duplicate key. A missing specimen date leaves
        ''' Date.MinValue in the key.
        ''' </summary>
        Private Shared Function FindExistingSample(ByVal sampleRecords As Dictionary(Of String, Components.Sample), _
                                                   ByVal reader As OleDbDataReader, ByVal coreFieldPositions As CoreFieldPositions) As Components.Sample

            '' Declarations
            Dim CALSAZA_CustomerId As Integer = TestFacilityCode
            Dim patientId As String = String.Empty
            Dim collectionDate As Date = Nothing
            Dim CALSAZA_SpecimenCode As Integer = 0
            Dim specimenType As String
            Dim specimenNumber As String = String.Empty
            Dim sampleKey As String
            Dim specimenDateObj As Object

            '' Generate lookup key
            If (coreFieldPositions.PatientNumber > DefaultFieldPosition) Then patientId = reader(FieldNames.PatientID).ToString()
            If (coreFieldPositions.SpecimenDate > DefaultFieldPosition) Then
                specimenDateObj = reader(FieldNames.SpecimenDate)
                If ((specimenDateObj IsNot Nothing) AndAlso (Not IsDBNull(specimenDateObj))) Then collectionDate = CDate(specimenDateObj)
            End If
            If (coreFieldPositions.SpecimenType > DefaultFieldPosition) Then
                specimenType = reader(FieldNames.SpecimenType).ToString()
                CALSAZA_SpecimenCode = SpecimenCodes.MapSpecimenCode(specimenType)
                ' An unmapped specimen type (-1) is keyed as 0.
                If (CALSAZA_SpecimenCode = -1) Then CALSAZA_SpecimenCode = 0
            End If
            If (coreFieldPositions.SpecimenNumber > DefaultFieldPosition) Then specimenNumber = reader(FieldNames.SpecimenID).ToString()
            sampleKey = CALNEVIO.CALSAZA.Components.Sample.GetKey(CALSAZA_CustomerId, patientId, collectionDate, _
                                                              CALSAZA_SpecimenCode, specimenNumber)

            '' Determine whether sample with same key already exists
            If (sampleRecords.ContainsKey(sampleKey)) Then
                Return sampleRecords(sampleKey)
            Else
                Return Nothing
            End If

        End Function

        Private Shared Sub ReadBasicPatientData(ByVal basicPatientData As Components.Sample.BasicPatientDataSection, ByVal reader As OleDbDataReader, ByVal coreFieldPositions As CoreFieldPositions)

            '' Declarations
            Dim dateOfBirth As Date
            Dim hospitalStatus As Integer
            Dim wardType As String
            Dim patientType As String
            Dim CALSAZA_Code As Integer
            Dim location As String
            Dim dateObj As Object

            '' Surveillance Category Code
            '' Due to the nature of the Calnevio transfer as logic built into the CALSAZA_A module - the Surveillance Category Code is hardcoded here.
            basicPatientData.SetSurveillanceCategory(SurveillanceCategory)

            '' Facility Name/Other ID
            basicPatientData.SetFacilityCode(TestFacilityCode)

            '' P1 - Patient Number
            If (coreFieldPositions.PatientNumber > DefaultFieldPosition) Then
                basicPatientData.PatientID = reader(FieldNames.PatientID).ToString()
            End If

            '' SEX
            If (coreFieldPositions.Sex > DefaultFieldPosition) Then
                basicPatientData.Sex = reader(FieldNames.Sex).ToString()
            End If

            '' DOB
            If (coreFieldPositions.DateOfBirth > DefaultFieldPosition) Then
                dateObj = reader(FieldNames.DOB)
                If ((dateObj IsNot Nothing) AndAlso (Not IsDBNull(dateObj))) Then
                    dateOfBirth = CDate(dateObj)
                    basicPatientData.SetDateOfBirth(dateOfBirth)
                End If
            End If

            '' WTx - Hospital Status
            If (coreFieldPositions.LocationType > DefaultFieldPosition) Then
                wardType = reader(FieldNames.WardType).ToString().ToUpperInvariant()
                hospitalStatus = 1     '' Set initial value to 'Outpatient'

                '' Set appropriate value for hospital status
                If (WardTypes.Inpatient.Contains(wardType)) Then
                    hospitalStatus = 2     '' 'Inpatient'

                End If
                basicPatientData.SetHospitalStatus(hospitalStatus)


            End If

            '' PATx - Department
            If (coreFieldPositions.PatientType > DefaultFieldPosition) Then
                patientType = reader(FieldNames.PatientType).ToString()
                CALSAZA_Code = Departments.MapDepartment(patientType)
                If (CALSAZA_Code <> Departments.DefaultCALSAZACode) Then basicPatientData.SetDepartment(CALSAZA_Code)
            End If

            '' WRDx - Ward
            If (coreFieldPositions.Location > DefaultFieldPosition) Then
                location = reader(FieldNames.Ward).ToString()
                basicPatientData.Ward = location
            End If

        End Sub

        Private Shared Sub ReadSpecimenData(ByVal specimenData As Components.Sample.SpecimenDataSection, ByVal reader As OleDbDataReader, ByVal coreFieldPositions As CoreFieldPositions)

            '' Declarations
            Dim specimenType As String
            Dim CALSAZA_Code As Integer
            Dim specimenDateObj As Object
            Dim specimenDate As DateTime
            Dim organism As String
            Dim cultureResult As Boolean

            '' SCx - Specimen Source/Type
            If (coreFieldPositions.SpecimenType > DefaultFieldPosition) Then
                specimenType = reader(FieldNames.SpecimenType).ToString()
                CALSAZA_Code = Library.SpecimenCodes.MapSpecimenCode(specimenType)
                If (CALSAZA_Code <> -1) Then specimenData.SetSpecimenSource(CALSAZA_Code)
            End If

            '' DC - Date collected
            If (coreFieldPositions.SpecimenDate > DefaultFieldPosition) Then

                '' DATE RECEIVED
                '' There is no Date Received field in CALNEVIO, so we assign the specimen date to both fields.

                specimenDateObj = reader(FieldNames.SpecimenDate)
                ' Only a non-null date is stored. A null leaves both the collection and reception
                ' dates unset.
                If ((specimenDateObj IsNot Nothing) AndAlso (Not IsDBNull(specimenDateObj))) Then
                    specimenDate = CDate(specimenDateObj)
                    specimenData.SetSpecimenCollectionDate(specimenDate)
                    specimenData.SetSpecimenReceptionDate(specimenDate)

                End If
            End If

            '' CR - Culture Result
            If (coreFieldPositions.Organism > DefaultFieldPosition) Then
                organism = reader(FieldNames.Organism).ToString()
                ' An empty organism, or one in the negative set, gives a negative culture result.
                cultureResult = Library.BacterialCultureResult.DetermineCultureResult(organism)
                specimenData.SetBacterialCultureResult(cultureResult)
            End If

        End Sub

        ''' <summary>
        ''' Fills one isolate from a row: first the organism, then one test result per mapped
        ''' antibiotic that has a value. Stops when the drugs run out or the isolate has no free
        ''' test result slot.
        ''' </summary>
        Private Shared Sub ReadIsolateData(ByVal isolate As Components.Sample.BacterialTestDataSection.Isolate, ByVal reader As OleDbDataReader, ByVal coreFieldPositions As CoreFieldPositions)

            '' Declarations
            Dim organism As String
            Dim CALSAZA_Code As Integer
            Dim drugIndex As Integer
            Dim testResultIndex As Integer
            Dim isolateTestResult As Components.Sample.BacterialTestDataSection.Isolate.TestResult
            Dim labDrug As Drug
            Dim methodCode As TestMethods.TestMethodCode

            '' ORGx - Isolated Bacterium
            If (coreFieldPositions.Organism > DefaultFieldPosition) Then
                organism = reader(FieldNames.Organism).ToString()
                CALSAZA_Code = Library.Organisms.MapOrganismCode(organism)
                If (CALSAZA_Code <> Library.Organisms.DefaultCALSAZACode) Then isolate.SetIsolatedBacterium(CALSAZA_Code)
            End If

            '' Iterate through antibiotics looking for results
            drugIndex = 0
            ' drugIndex is incremented before use, so element 0 of g_AnalysisCurrentLabDrugs is
            ' never read. Drugs 1 to Count-1 are examined.
            testResultIndex = 0
            Do
                '' Increment drug index
                drugIndex += 1

                '' Exit loop if past all analyzed drugs
                If (drugIndex >= g_AnalysisCurrentLabDrugs.Count()) Then

                    ' -1 is the loop's stop signal. It is also produced when the isolate has no
                    ' free slot.
                    testResultIndex = -1

                Else

                    '' Retrieve next drug
                    Dim curDrug As CurrentDrug = g_AnalysisCurrentLabDrugs(drugIndex)

                    '' Check if drug is present in original file
                    If (curDrug.DrugFoundInFile) Then
                        labDrug = g_LabDrugs(curDrug.DrugNumber)

                        '' Get antibiotic code
                        CALSAZA_Code = Library.Antibiotics.MapAntibioticCode(labDrug.DrugCode)
                        If (CALSAZA_Code <> Antibiotics.DefaultCALSAZACode) Then

                            '' Get next empty test result for the isolate
                            testResultIndex = isolate.FindNextTestResultIndex()
                            ' No free slot ends the loop, and the remaining drugs are dropped for
                            ' this isolate.
                            If (testResultIndex <> -1) Then

                                '' Check whether a test result is present
                                Dim testResultString As String = reader(labDrug.DrugCodeComplete).ToString()
                                ' Drugs with an empty result in this row fill no test result.
                                If (Not String.IsNullOrEmpty(testResultString)) Then

                                    '' Reference test result and setup pass-by-reference variables
                                    isolateTestResult = isolate.TestResults(testResultIndex)
                                    methodCode = Library.TestMethods.MapTestMethod(labDrug.TestMethod)

                                    '' Process result according to its test method
                                    isolateTestResult.SetAntimicrobialAgent(Library.Antibiotics.MapAntibioticCode(labDrug.DrugCode))
                                    isolateTestResult.SetSusceptibilityTestMethod(CInt(methodCode))

                                    Select Case methodCode
                                        Case Library.TestMethods.TestMethodCode.DiskDiffusion

                                            '' Zone diameter and interpretation result
                                            Dim zoneDiameter As Single = modAnalysisRoutines.GetDrugResultValue(testResultString, labDrug.TestMethod)
                                            Dim rawInterpretation As String = modAnalysisRoutines.GetRawInterpretation(zoneDiameter, testResultString, _
                                                                                                   labDrug.TestMethod, curDrug.LowBreakPoint, _
                                                                                                   curDrug.HighBreakPoint)
                                            isolateTestResult.InterpretationRis = rawInterpretation
                                            Dim tmpZoneDiameter As Integer = 0
                                            ' Only whole-number zone diameters are stored. A value
                                            ' of 18 parses; 18.5 does not, so the zone is left
                                            ' unset while the interpretation is still kept.
                                            If (Integer.TryParse(zoneDiameter.ToString(), tmpZoneDiameter)) Then
                                                isolateTestResult.SetZoneDiameter(tmpZoneDiameter)
                                            End If

                                        Case Library.TestMethods.TestMethodCode.MIC, Library.TestMethods.TestMethodCode.Etest
                                            '' MIC/Etest value and interpretation result
                                            Dim micEtestValue As Single = modAnalysisRoutines.GetDrugResultValue(testResultString, labDrug.TestMethod)
                                            Dim rawInterpretation As String = modAnalysisRoutines.GetRawInterpretation(micEtestValue, testResultString, _
                                                                                                   labDrug.TestMethod, curDrug.LowBreakPoint, _
                                                                                                   curDrug.HighBreakPoint)
                                            isolateTestResult.InterpretationRis = rawInterpretation
                                            Dim extractedMicEtestValue As Decimal = ExtractMicEtestValue(testResultString)
                                            ' A value of 0 means the text was empty or unparsable,
                                            ' so neither sign nor value is set. For "<=0.5" the
                                            ' sign is "<=" and the value is 0.5.
                                            If (extractedMicEtestValue <> 0D) Then
                                                isolateTestResult.MicSign = ExtractMicEtestSign(testResultString)
                                                isolateTestResult.SetMicValue(ExtractMicEtestValue(testResultString))
                                            End If

                                        ' Other methods record only the agent and the method, with
                                        ' no value or interpretation.
                                        Case Library.TestMethods.TestMethodCode.Other


                                    End Select

                                End If

                            End If


                        End If

                    End If

                End If

            Loop While (testResultIndex <> -1)

        End Sub

        Private Shared Sub ReadOtherData(ByVal otherData As Components.Sample.OtherDataSection, ByVal reader As OleDbDataReader, ByVal coreFieldPositions As CoreFieldPositions)

            '' Declarations
            Dim specimenId As String
            Dim countryCode As String

            '' SPID - Specimen Identifier 
            If (coreFieldPositions.SpecimenNumber > DefaultFieldPosition) Then
                specimenId = reader(FieldNames.SpecimenID).ToString()
                otherData.SpecimenID = specimenId
            End If

            '' COUNTRY_ID - Country Identifier 
            If (coreFieldPositions.Country > DefaultFieldPosition) Then
                countryCode = reader(FieldNames.Country).ToString()
                otherData.CountryCode = countryCode
            End If

            '' VERID 
            otherData.VersionID = VersionID

        End Sub

        '' Generates an SQL query to grab data for a row
        Private Shared Function GenerateSQL() As String

            '' Declarations
            Dim wcDatabaseFile As String
            ' g_ApplicationCodePath must end with a separator because the file name is appended
            ' directly. The inner join excludes isolates whose ORGANISM has no CALSAZA_Organisms
            ' row. The date bound is half-open: the start is inclusive and the end is exclusive.
            Dim sqlQuery As String

            '' Generate the CALNEVIO codes path
            wcDatabaseFile = String.Format("{0}{1}", g_ApplicationCodePath, "CalnevioCodes.mdb")

            '' Generate SQL query
            sqlQuery = String.Format("SELECT iso.* FROM [IsolateListing_File_1_Org_1] iso INNER JOIN [{0}].CALSAZA_Organisms jorgs ON " & _
                                     "iso.ORGANISM = jorgs.CALNEVIO_Code" & _
                                     " WHERE iso.SPEC_DATE >= @specDateStart AND iso.SPEC_DATE < @specDateEnd", _
                                     Path.GetFullPath(wcDatabaseFile))

            Return sqlQuery

        End Function

        ''' <summary>
        ''' For a CALSAZA_Month anywhere in March, the range runs from 1 March to 1 April exclusive,
        ''' so all of the last day is included and the time part of CALSAZA_Month is ignored.
        ''' </summary>
        Private Shared Sub AddCalsazaParameters(ByVal cmd As OleDbCommand, ByVal CALSAZA_Month As Date)

            '' Compute start and end dates of month
            Dim startOfMonth As New Date(CALSAZA_Month.Year, CALSAZA_Month.Month, 1)
            Dim startOfNextMonth As Date = startOfMonth.AddMonths(1)

            '' Add parameters
            cmd.Parameters.AddWithValue("@specDateStart", startOfMonth)
            cmd.Parameters.AddWithValue("@specDateEnd", startOfNextMonth)

        End Sub

        ''' <summary>
        ''' Fills every section of a new sample from the row, using only the first isolate slot. The
        ''' key from GetKey must match the one FindExistingSample computes, because Add throws on a
        ''' key already present.
        ''' </summary>
        Private Shared Sub ProcessNewSample(ByVal sampleRecords As Dictionary(Of String, Components.Sample), _
                                            ByVal reader As OleDbDataReader, ByVal coreFieldPositions As CoreFieldPositions)

            '' Declarations
            Dim newSample As New Components.Sample
            Dim isolateIndex As Integer
            Dim sampleKey As String

            ''''''''''''''''''''''''''''''''''''''''''''
            '' Start reading from database
            ''''''''''''''''''''''''''''''''''''''''''''

            '' Basic Patient Data Section:
            ReadBasicPatientData(newSample.BasicPatientData, reader, coreFieldPositions)

            '' Specimen Data Section:
            ReadSpecimenData(newSample.SpecimenData, reader, coreFieldPositions)

            '' Bacterial Test Section:
            '' Retrieve antibiotic and other data for an isolate
            isolateIndex = newSample.BacterialTestData.FindNextIsolateIndex()
            If (isolateIndex <> -1) Then

                '' Read and affix isolate info
                ReadIsolateData(newSample.BacterialTestData.Isolates(isolateIndex), reader, coreFieldPositions)

            End If

            '' Other Data Section
            ReadOtherData(newSample.OtherData, reader, coreFieldPositions)

            ''''''''''''''''''''''''''''''''''''''''''''
            '' End reading from database
            ''''''''''''''''''''''''''''''''''''''''''''

            '' Fetch key
            sampleKey = newSample.GetKey()

            '' Add to dictionary
            sampleRecords.Add(sampleKey, newSample)

        End Sub

        ''' <summary>
        ''' Adds the row as another isolate of an existing sample. Patient and specimen fields of
        ''' this row are not read. When no isolate slot is free, the row is dropped without notice.
        ''' </summary>
        Private Shared Sub AppendIsolateData(ByVal thisSample As Components.Sample, ByVal reader As OleDbDataReader, ByVal coreFieldPositions As CoreFieldPositions)

            '' Declarations
            Dim isolateIndex As Integer

            ''''''''''''''''''''''''''''''''''''''''''''
            '' Start reading from database
            ''''''''''''''''''''''''''''''''''''''''''''

            '' Bacterial Test Section:
            '' Retrieve antibiotic and other data for an isolate
            isolateIndex = thisSample.BacterialTestData.FindNextIsolateIndex()

            If (isolateIndex = -1) Then
            Else

                '' Read and affix isolate info
                ReadIsolateData(thisSample.BacterialTestData.Isolates(isolateIndex), reader, coreFieldPositions)

            End If

        End Sub

        ''' <summary>
        ''' Two-character signs are tested before one-character ones, so "&lt;=2" yields "&lt;="
        ''' rather than "&lt;". Only a leading sign counts.
        ''' </summary>
        Private Shared Function ExtractMicEtestSign(ByVal testResultString As String) As String

            '' Handle empty string
            If (String.IsNullOrEmpty(testResultString)) Then Return String.Empty

            '' Test for and return '<='
            If (testResultString.StartsWith("<=")) Then
                Return "<="
            ElseIf (testResultString.StartsWith(">=")) Then
                '' Test for and return '>='
                Return ">="
            ElseIf (testResultString.StartsWith("<")) Then
                '' Test for and return '<'
                Return "<"
            ElseIf (testResultString.StartsWith(">")) Then
                '' Test for and return '>'
                Return ">"
            Else
                '' If no sign is found, return nothing
                Return ""
            End If

        End Function

        ''' <summary>
        ''' Returns 0 for empty or unparsable text, which callers treat as no value. For example,
        ''' "&gt;=32" gives 32. Replace removes every occurrence of the sign, not only the leading
        ''' one. Parsing uses the current culture's decimal separator.
        ''' </summary>
        Private Shared Function ExtractMicEtestValue(ByVal testResultString As String) As Decimal

            '' Empty string returns zero value
            If (Not String.IsNullOrEmpty(testResultString)) Then

                '' Determine the sign associated with the test result
                Dim sign As String = ExtractMicEtestSign(testResultString)

                '' Remove the sign (if any) and convert the result to a decimal value
                Dim valueWithPotentialSign As String = testResultString
                If (Not String.IsNullOrEmpty(sign)) Then
                    valueWithPotentialSign = testResultString.Replace(sign, String.Empty)
                End If
                Dim result As Decimal
                If (Decimal.TryParse(valueWithPotentialSign, result)) Then Return result
            End If

            Return 0D

        End Function

#End Region

    End Class

End Namespace
