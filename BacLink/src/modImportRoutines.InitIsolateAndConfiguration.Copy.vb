' Prepares and shows the per-record state of an import. InitializeConfiguration blanks the global
' configuration and shrinks the shared field and code arrays. DefineStandardImportFields then
' rebuilds g_BacLinkFields with 36 fixed fields plus the test-method field. ImportInitIsolate
' clears field values before each isolate, depending on whether the patient or the specimen
' changed, and ImportScreenRecord copies the current converted values into two data tables for
' display. Loops over the shared arrays start at index 1, so slot 0 is never used, and field loops
' do nothing between InitializeConfiguration and the next DefineStandardImportFields.
Option Compare Binary
Option Explicit On
Option Strict On

Imports System.Data.OleDb
Imports System.IO
Imports BacLink.MainModule
Imports BacLink.clsDbFunctions
Imports TorroTec
Imports TorroTec.DynamicTranslator
Imports TorroTec.DateFormatStrings
Imports TorroTec.clsCalnevioDBFunctions
Imports TorroTec.clsExecuteSqlFunctions
Imports TorroTec.clsHtmlWriter
Imports TorroTec._DrugDictionary
Imports TorroTec.DictionaryProcessing
Imports TorroTec.DictionaryProcessing.OrganismDictionary
Imports TorroTec.DictionaryProcessing.SpecimenDictionary
Imports TorroTec.DictionaryProcessing.LocationDictionary
Imports TorroTec.DictionaryProcessing.AntibioticDictionary
Imports TorroTec.CountryFunctions
Imports TorroTec.IsoFunctions
Imports TorroTec.IsoFunctionsExtension

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Clears the per-isolate state before the next import row is read. Fields fall into three
    ''' tiers: organism fields are always blanked, specimen fields only when a new specimen starts,
    ''' and every other field only when a new patient starts, so patient and specimen values carry
    ''' over between isolates of the same specimen.
    ''' </summary>
    Private Sub ImportInitIsolate(ByRef locNewPatient As Boolean, ByRef locNewSpecimen As Boolean)
        '-----------------------------------------------------------
        'Initialize all bacteria-specific fields
        '-----------------------------------------------------------
        Dim locFieldIndex As Integer
        ' A new patient always implies a new specimen; because the parameter is ByRef, the caller
        ' also sees locNewSpecimen set to True.
        If locNewPatient Then locNewSpecimen = True

        With g_FieldNumber
            For locFieldIndex = 1 To UBound(g_BacLinkFields)
                ' Select Case takes the first Case that matches, so a field number listed in more
                ' than one branch follows the earliest of them.
                Select Case locFieldIndex
                    Case .Organism, .OrganismOriginal, .OrganismType, .Serotype, .BetaLactamase, .ESBL
                        g_BacLinkFields(locFieldIndex).ImportField.CurrentLocalValue = String.Empty

                    Case .SpecimenTypeOriginal
                        If locNewSpecimen Then
                            g_BacLinkFields(locFieldIndex).ImportField.CurrentLocalValue = String.Empty
                        End If

                    Case .SpecimenDate, .SpecimenNumber, .SpecimenReason, .SpecimenType, .SpecimenTypeNumber, .SpecimenTypeOriginal
                        If locNewSpecimen Then
                            g_BacLinkFields(locFieldIndex).ImportField.CurrentLocalValue = String.Empty
                        End If

                    ' Everything not listed above, such as patient and comment fields, keeps its
                    ' value until the patient changes.
                    Case Else
                        If locNewPatient Then
                            g_BacLinkFields(locFieldIndex).ImportField.CurrentLocalValue = String.Empty
                        End If

                End Select

            Next 'locFieldIndex

            ' ReDim without Preserve discards the previous results, so every entry starts at its
            ' default. With one row per result, the array is sized to the list of import-file
            ' drugs; otherwise a fixed upper bound of 105 is used.
            If g_BaclinkConfig.ImportFile.SingleRows Then
                ReDim m_ImportAntibioticResults(UBound(g_ImportFileDrugs))
            Else
                ReDim m_ImportAntibioticResults(105)
            End If

            ' When exactly one test method is configured, each result inherits it; with zero or
            ' several methods, each result gets "-1" instead.
            For locFieldIndex = 1 To UBound(m_ImportAntibioticResults)
                If m_NumTestMethods = 1 Then
                    m_ImportAntibioticResults(locFieldIndex).ResultTestMethod = CStr(m_SingleTestMethod)
                Else
                    m_ImportAntibioticResults(locFieldIndex).ResultTestMethod = "-1"
                End If
            Next 'locFieldIndex

            ' Only the result, MIC modifier and qualitative result are blanked, and other members
            ' of each export entry are kept. A blank result is what makes ImportScreenRecord skip
            ' the entry.
            For locFieldIndex = 1 To UBound(m_ExportAntibioticResults)
                m_ExportAntibioticResults(locFieldIndex).ResultTestResult = String.Empty
                m_ExportAntibioticResults(locFieldIndex).ResultMicModifier = String.Empty
                m_ExportAntibioticResults(locFieldIndex).ResultTestQualResult = String.Empty
            Next 'locFieldIndex

            ' Clearing these tracking numbers under the same conditions as the fields keeps them
            ' in step with the specimen and patient tiers above.
            If locNewSpecimen Then m_CurrentSpecimenNumber = String.Empty
            If locNewPatient Then m_CurrentPatientNumber = String.Empty
        End With
    End Sub

    ''' <summary>
    ''' Export database names in this set are displayed even when the import field is not marked for
    ''' display.
    ''' </summary>
    Private ReadOnly Property RequiredFields As HashSet(Of String)
    ''' <summary>
    ''' Fills ConversionSampleDataTable with one row per displayed field (description, raw local
    ''' value, converted value) and ConversionSampleAntibioticDataTable with the non-blank
    ''' antibiotic results, three per row. Any runtime error goes to SystemErrorHandler, which is
    ''' passed g_UserCancelConversion.
    ''' </summary>
    Private Sub ImportScreenRecord()
        On Error GoTo ErrorHandler

        Const NUM_ANTIBIOTICS_PER_ROW = 3


        'Display all of the standardized values for this record
        ConversionSampleDataTable.Rows.Clear()
        ' The antibiotic test method field is never listed in the field grid.
        For ControlNdx = 1 To UBound(g_BacLinkFields)

            If ControlNdx = g_FieldNumber.TestMethod Then Continue For

            With g_BacLinkFields(ControlNdx)
                If Not (.ImportField.IncludeInDisplay OrElse RequiredFields.Contains(g_BacLinkFields(ControlNdx).ExportField.dbName)) Then Continue For
                Dim newRow = ConversionSampleDataTable.NewRow
                ' The target column's MaxLength bounds each value, because a DataTable rejects
                ' strings longer than a column's MaxLength.
                newRow("FieldName") = LeftDoubleByte(DataField(.ImportField.CalnevioDescription), ConversionSampleDataTable.Columns("FieldName").MaxLength)
                newRow("LocalVal") = LeftDoubleByte(.ImportField.CurrentLocalValue, ConversionSampleDataTable.Columns("LocalVal").MaxLength)

                ' The converted value is shown according to the export column type: dates are
                ' formatted with ThreeLetterMonth, booleans become the localized Yes or No, and
                ' anything else is shown as text.
                Select Case .ExportField.dbType
                    Case "DATE"
                        ' An unset date equals Nothing, the default Date value, and is shown as an
                        ' empty cell rather than as the default date.
                        If .ImportField.CurrentCalnevioDate <> Nothing Then
                            newRow("CalnevioVal") = .ImportField.CurrentCalnevioDate.ToString(ThreeLetterMonth)
                        Else
                            newRow("CalnevioVal") = String.Empty
                        End If

                    Case "BOOLEAN"
                        If .ImportField.CurrentCalnevioBoolean Then
                            newRow("CalnevioVal") = TorroTec_Resources.Resources.Yes
                        Else
                            newRow("CalnevioVal") = TorroTec_Resources.Resources.No
                        End If

                    Case Else
                        ' Text is limited by the smaller of the export field length and the grid
                        ' column length; for example, the 3-character Organism field shows at most
                        ' 3 characters even in a wider column.
                        newRow("CalnevioVal") = LeftDoubleByte(.ImportField.CurrentCalnevioText, Math.Min(.ExportField.dbLength, ConversionSampleDataTable.Columns("CalnevioVal").MaxLength))

                End Select
                ConversionSampleDataTable.Rows.Add(newRow)
            End With
        Next 'ControlNdx

        Dim AntibioticCount As Integer = 0
        Dim rows = 5
        ConversionSampleAntibioticDataTable.Rows.Clear()
        'Load antibiotic results into the antibiotic data grid
        For locResultNdx = 1 To UBound(m_ExportAntibioticResults)
            With m_ExportAntibioticResults(locResultNdx)
                If String.IsNullOrWhiteSpace(.ResultTestResult) Then Continue For
                ' Non-blank results are laid out row by row, three per row: the running count
                ' gives the column by Mod and the row by integer division. For example, the fifth
                ' shown result has count 4, so it goes in column 1 of row 1, the second row.
                Dim col = AntibioticCount Mod NUM_ANTIBIOTICS_PER_ROW

                ' Column 0 always starts a new row, so by the time col is 1 or 2 the row at
                ' AntibioticCount \ 3 already exists.
                If col = 0 Then
                    Dim newRow = ConversionSampleAntibioticDataTable.NewRow
                    newRow.Item(col) = $"{.ResultDrugCode} = {.ResultTestResult}"
                    ConversionSampleAntibioticDataTable.Rows.Add(newRow)
                Else
                    Dim row = AntibioticCount \ NUM_ANTIBIOTICS_PER_ROW
                    Dim newRow = ConversionSampleAntibioticDataTable.Rows(row)
                    newRow.Item(col) = $"{.ResultDrugCode} = {.ResultTestResult}"
                End If
                AntibioticCount += 1

            End With
        Next 'locResultNdx
        ' Normal exit, which keeps control from falling into the error handler.
        Exit Sub

ErrorHandler:
        SystemErrorHandler(Err.Number, Err.Description, "ImportScreenRecord", MODULE_NAME, True, g_UserCancelConversion)
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Returns the global configuration and the shared arrays to an empty state before a
    ''' configuration is loaded or edited.
    ''' </summary>
    Public Sub InitializeConfiguration()
        '--------------------------------------------------------
        ' Initialize information for loading and editing
        ' configuration information
        '--------------------------------------------------------
        On Error GoTo ErrorHandler

        Dim Ndx As Integer

        With g_BaclinkConfig
            .Version = String.Empty
            .LaboratoryName = String.Empty
            .LaboratoryCode = String.Empty
            .CountryCode = String.Empty

            .SpecimenDate.DateFormat = String.Empty

            .MaleCodes = String.Empty
            .FemaleCodes = String.Empty
            .OtherSexCodes = String.Empty
            .UnknownSexCodes = String.Empty
            .IgnoredSexCodes = String.Empty

            .BetaPositiveCodes = String.Empty
            .BetaNegativeCodes = String.Empty
            .IgnoredBetaLactamaseCodes = String.Empty

            .DiskCodes = String.Empty
            .MicCodes = String.Empty
            .ETestCodes = String.Empty
            .IgnoredTestMethods = String.Empty

            .ResistantCodes = String.Empty
            .IntermediateCodes = String.Empty
            .SusceptibleCodes = String.Empty
            .IgnoredInterpretationCodes = String.Empty

            .UseAntibioticDictionary = False
            .ExportFile.FilterOrCriteria = False
            .IfRepeatAntibioticThenNewIsolate = False

            .SupplementalDataFieldList = String.Empty

            .DictionaryFileOrigin = String.Empty
            .DictionaryFileCodePage = Nothing

            ' Date fields and dictionaries are reset through their own helpers after the flat
            ' settings are cleared. The antibiotic dictionary is keyed by the literal "ANTIBIOTIC"
            ' rather than by a common-field name.
            InitializeDateField(.SpecimenDate)
            InitializeDateField(.BirthDate)

            InitializeDictionary(.LocationDictionary, CommonFields.Location.Ward)
            InitializeDictionary(.SpecimenDictionary, CommonFields.Specimen.SpecimenType)
            InitializeDictionary(.OrganismDictionary, CommonFields.Microbiology.Organism)
            InitializeDictionary(.AntibioticDictionary, "ANTIBIOTIC")

            With .ImportFile
                .FileFormat = String.Empty
                .DataFileLocation = String.Empty
                .DataFileName = String.Empty
                .DataTableName = String.Empty

                .FileOrigin = String.Empty
                .CodePage = Nothing
                .FieldDelimiter = String.Empty

                .Header = False
                .SingleRows = False
                .VariableSequence = False
                .Proprietary = False
                .ProprietaryFixed = False
                .MultipleMethodsPerLine = False
                ' HasAntibioticResults is the only import-file flag here that defaults to True.
                .HasAntibioticResults = True
                .TestGuidelines = String.Empty

                ' MethodTested holds three flags, at indices 0 to 2, and all of them are cleared.
                ReDim .MethodTested(2)
                For Ndx = 0 To 2
                    .MethodTested(Ndx) = False
                Next Ndx

            End With

            With .ExportFile
                .FileFormat = String.Empty
                .DataFileLocation = String.Empty
                .DataFileName = String.Empty
                .DataTableName = String.Empty
            End With

            ' Each code list is reduced to a single slot, which discards previously parsed codes.
            ReDim g_NHSNLocationTypes(0)
            ReDim m_BETACODES(0)
            ReDim m_ESBLCODES(0)
            ReDim m_InducibleClindamycinCodes(0)
            ReDim m_DISKCODES(0)
            ReDim m_MICCODES(0)
            ReDim m_ETESTCODES(0)
            ReDim m_RESISTANTCODES(0)
            ReDim m_INTERMEDIATECODES(0)
            ReDim m_SUSCEPTIBLECODES(0)

        End With

        ' After g_FieldNumber is reset and g_BacLinkFields is shrunk to slot 0, the loops in
        ' ImportInitIsolate and ImportScreenRecord have nothing to visit until
        ' DefineStandardImportFields runs.
        g_FieldNumber = Nothing
        ReDim g_BacLinkFields(0)
        ReDim g_ImportFileDrugs(0)
        ReDim g_Criteria(0)
        ReDim g_Locations(0)
        ReDim g_Institutions(0)
        ReDim g_Departments(0)

        ' File.Delete raises no error when the file is absent, but a missing folder ends up in the
        ' error handler below.
        File.Delete(g_TemporaryFilesPath & g_ValidEntriesTempFile)
        Exit Sub

ErrorHandler:
        ' Configuration errors are reported with both trailing flags False, unlike the import
        ' screen, which passes the cancel flag.
        SystemErrorHandler(Err.Number, Err.Description, "InitializeConfiguration", MODULE_NAME, False, False)
        Exit Sub
        Resume

    End Sub


    ''' <summary>
    ''' Rebuilds g_BacLinkFields with the standard fields at fixed positions 1 to 36. Each field is
    ''' given a label, a common-field name, a database type, a length and, for dates, a format, and
    ''' the import-file drug list is cleared.
    ''' </summary>
    Public Sub DefineStandardImportFields()
        '--------------------------------------------------------
        'Initialize record of BacLink/CALNEVIO fields
        '--------------------------------------------------------
        Dim locAntibioticDictionaryRecord As DictionaryInfo = Nothing
        Dim locLocationDictionaryRecord As DictionaryInfo = Nothing

        ' An upper bound of 37 gives slots 0 to 37: slot 0 is unused, slots 1 to 36 hold the fixed
        ' fields, and the test-method field must land at an index no higher than 37.
        ReDim g_BacLinkFields(37)
        ReDim g_ImportFileDrugs(0)

        DefineBacLinkField(1, g_BacLinkFields, "", "Country", CommonFields.Hidden.Country_A, "TEXT", 3, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(2, g_BacLinkFields, "", "Laboratory", CommonFields.Hidden.Laboratory, "TEXT", 10, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(3, g_BacLinkFields, "", "Origin", CommonFields.Hidden.Origin, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(4, g_BacLinkFields, "", "Identification number", CommonFields.Origin.PatientID, "TEXT", 12, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(5, g_BacLinkFields, "", "Last name", CommonFields.Origin.LastName, "TEXT", 30, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(6, g_BacLinkFields, "", "First name", CommonFields.Origin.FirstName, "TEXT", 20, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(7, g_BacLinkFields, "", "Full name", CommonFields.Origin.FullName, "TEXT", 30, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, False)
        DefineBacLinkField(8, g_BacLinkFields, "", "Sex", CommonFields.Origin.Sex, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        ' Date fields carry "D/M/Y" as their format; only the data-entry date at position 36 uses
        ' "TODAY".
        DefineBacLinkField(9, g_BacLinkFields, "", "Date of birth", CommonFields.Origin.DateOfBirth, "DATE", 8, "D/M/Y", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(10, g_BacLinkFields, "", "Age", CommonFields.Origin.Age, "TEXT", 3, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(11, g_BacLinkFields, "", "Age category", CommonFields.Origin.PatientType, "TEXT", 3, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(12, g_BacLinkFields, "", "Location", CommonFields.Location.Ward, "TEXT", 20, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(13, g_BacLinkFields, "", "Institution", CommonFields.Location.Institution, "TEXT", 10, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(14, g_BacLinkFields, "", "Department", CommonFields.Location.Department, "TEXT", 15, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(15, g_BacLinkFields, "", "Location type", CommonFields.Location.WardType, "TEXT", 3, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(16, g_BacLinkFields, "", "Admission date", CommonFields.Location.DateOfAdmission, "DATE", 8, "D/M/Y", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(17, g_BacLinkFields, "", "Specimen number", CommonFields.Specimen.SpecimenNumber, "TEXT", 12, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(18, g_BacLinkFields, "", "Specimen date", CommonFields.Specimen.SpecimenDate, "DATE", 8, "D/M/Y", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(19, g_BacLinkFields, "", "Specimen type", CommonFields.Specimen.SpecimenType, "TEXT", 15, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(20, g_BacLinkFields, "", "Local specimen code", CommonFields.Specimen.LocalSpecimenCode, "TEXT", 30, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(21, g_BacLinkFields, "", "Specimen type (Numeric)", CommonFields.Hidden.SpecimenTypeNumeric, "TEXT", 3, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(22, g_BacLinkFields, "", "Reason", CommonFields.Specimen.Reason, "TEXT", 3, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(23, g_BacLinkFields, "", "Isolate number", CommonFields.Hidden.IsolateNumber, "TEXT", 10, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(24, g_BacLinkFields, "", "Organism", CommonFields.Microbiology.Organism, "TEXT", 3, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(25, g_BacLinkFields, "", "Local organism code", CommonFields.Microbiology.LocalOrganismCode, "TEXT", 40, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(26, g_BacLinkFields, "", "Organism type", CommonFields.Hidden.OrganismType, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(27, g_BacLinkFields, "", "Serotype", CommonFields.Microbiology.Serotype, "TEXT", 40, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(28, g_BacLinkFields, "", "MRSA", CommonFields.Microbiology.MRSA, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(29, g_BacLinkFields, "", "VRE", CommonFields.Microbiology.VRE, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(30, g_BacLinkFields, "", "Beta-lactamase", CommonFields.Microbiology.BetaLactamase, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(31, g_BacLinkFields, "", "ESBL", CommonFields.Microbiology.ESBL, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(32, g_BacLinkFields, "", "Carbapenem resistance", CommonFields.Microbiology.CarbapenemResistance, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(33, g_BacLinkFields, "", "MRSA screening test", CommonFields.Microbiology.MrsaScreeningTest, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(34, g_BacLinkFields, "", "Inducible clindamycin resistance", CommonFields.Microbiology.InducibleClindamycinResistance, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)
        DefineBacLinkField(35, g_BacLinkFields, "", "Comment", CommonFields.Other.Comment, "TEXT", 30, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, True)
        DefineBacLinkField(36, g_BacLinkFields, "", "Date of data entry", CommonFields.Hidden.DateOfDataEntry, "DATE", 8, "TODAY", locAntibioticDictionaryRecord, locLocationDictionaryRecord, False, True)

        ' The test-method field is placed at g_NumCoreExportFields rather than at a literal
        ' position, so that value must stay between 1 and 37 for the array sized above. This
        ' definition and Full name are the only ones whose final argument is False.
        DefineBacLinkField(g_NumCoreExportFields, g_BacLinkFields, "", "Antibiotic test method", CommonFields.Microbiology.TestMethod, "TEXT", 1, "", locAntibioticDictionaryRecord, locLocationDictionaryRecord, True, False)

    End Sub


End Module
End Namespace
