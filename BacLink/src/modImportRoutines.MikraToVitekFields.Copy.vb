' Fills the shared tables g_BacLinkFields and g_ImportFileDrugs with the column names of several
' import and export layouts, one routine per layout. Most routines write a local column name into
' ImportField.LocalFieldName of the default fields, which they reach through the positions held in
' g_FieldNumber. Some routines also grow g_BacLinkFields and add layout-specific fields through
' DefineBacLinkField. Routines that touch the drug table first re-dimension g_ImportFileDrugs and
' then fill one entry naming the drug-name, result and qualitative-result columns. GetNarmsFields
' alone replaces the whole field array, while the others expect the default fields to be in place
' already.
Imports BacLink.modDatabaseRoutines
Imports TorroTec.CommonSub
Imports TorroTec.CALNEVIO_Constants
Imports TorroTec.CustLists
Imports TorroTec.LabInfo
Imports TorroTec
Imports System.Data.SQLite
Imports TorroTec.DataTypes
Imports TorroTec.CommonFields
Imports TorroTec.CommonFields.Microbiology

Namespace BacLink
Partial Module modImportRoutines

    '-------------------------------------------------------------------------------------------
#Region "Croatia-Mikra Fields"
    ''' <summary>
    ''' Sets up the mapping for the CROATIA-MIKRA-MDB and CROATIA-MIKRA-TXT sub-formats;
    ''' TheFileSubFormat is only read here, even though it is passed ByRef.
    ''' </summary>
    Private Sub GetCroatiaMikraFields(ByRef TheFileSubFormat As String)

        '---------------------------------------------------------------------------------------
        '--- preset field equivalents between BacLink default fields and local database fields
        '---------------------------------------------------------------------------------------
        Dim CR10 As Integer
        ' Upper bound of g_BacLinkFields before the three local fields are appended; the appended
        ' slots are counted from here.
        Dim ThePos As Integer
        ' The same two fresh DictionaryInfo instances are passed to every DefineBacLinkField call
        ' below.
        Dim TheDictionaryInfo As New DictionaryInfo
        Dim TheMatchDictionaryInfo As New DictionaryInfo

        '---------------------------------------------------------------------------------------
        '--- setup antibiotic field equivalents to default BacLink: drug full-name, zone size
        ' field and susceptibil field
        '---------------------------------------------------------------------------------------
        CR10 = 1
        ' ReDim without Preserve creates slots 0 and 1 with default members, discarding any drug
        ' mapping an earlier layout left; only slot 1 is filled below.
        ReDim g_ImportFileDrugs(CR10)

        '-------------------------------------------------------------------------------------------
        '--- setup default equivalent database field names
        '-------------------------------------------------------------------------------------------
        With g_FieldNumber
            ' These names are cleared because the table is shared, so any name that a previously
            ' loaded layout set on these fields is overwritten.
            g_BacLinkFields(.LastName).ImportField.LocalFieldName = ""
            g_BacLinkFields(.FirstName).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Institution).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Department).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Serotype).ImportField.LocalFieldName = ""
            g_BacLinkFields(.BetaLactamase).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Origin).ImportField.LocalFieldName = ""
            g_BacLinkFields(.TestMethod).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Age).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "spol"
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "odjel"

            ' A sub-format other than the two cases below leaves patient, specimen, organism and
            ' comment names as an earlier call set them, and leaves drug slot 1 with the defaults
            ' from the ReDim above.
            Select Case TheFileSubFormat
                Case "CROATIA-MIKRA-MDB"
                    g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "veza"
                    g_BacLinkFields(.FullName).ImportField.LocalFieldName = "prime"
                    ' The column name is built with Chr(240), so that one character is produced at
                    ' run time from the system ANSI code page and does not depend on how the
                    ' source file is encoded.
                    g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = "godina ro" & Chr(240) & "enja"
                    g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "broj"
                    g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "datum"
                    g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "materijal"
                    g_BacLinkFields(.Organism).ImportField.LocalFieldName = "IME"
                    g_BacLinkFields(.Comment).ImportField.LocalFieldName = "komentar"

                    ' Drug results in the database layout come from three columns per row: drug
                    ' name, numeric zone value and qualitative susceptibility.
                    With g_ImportFileDrugs(1)
                        .DrugNameField = "naziv"
                        .DrugResultField = "zona"
                        .DrugQualResultField = "osjetljivost"
                        .DrugTestMethod = 0
                    End With

                Case "CROATIA-MIKRA-TXT"
                    ' The text layout uses spaced header captions instead of the short database
                    ' column names, so the same default fields map to different strings.
                    g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "IDPacijenta"
                    g_BacLinkFields(.FullName).ImportField.LocalFieldName = "Prezime i ime"
                    g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = "Godina r"
                    g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "ID uzorka"
                    g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Datum uzorka"
                    g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Uzorak"
                    g_BacLinkFields(.Organism).ImportField.LocalFieldName = "Izolat"
                    g_BacLinkFields(.Comment).ImportField.LocalFieldName = "Komentar uzorka"

                    With g_ImportFileDrugs(1)
                        .DrugNameField = "Antibiotik"
                        .DrugResultField = "zona"
                        .DrugQualResultField = "Osjetljivost"
                        .DrugTestMethod = 0
                    End With
            End Select

            ' Both sub-formats supply only a combined name column, so the separate last and first
            ' names are left out of the export and the full name is exported instead.
            g_BacLinkFields(.LastName).ImportField.IncludeInExport = False
            g_BacLinkFields(.FirstName).ImportField.IncludeInExport = False
            g_BacLinkFields(.FullName).ImportField.IncludeInExport = True

            ' Widens the exported original-organism field to 40 characters for this layout.
            g_BacLinkFields(.OrganismOriginal).ExportField.dbLength = 40

        End With

        '------------------------------------------------------
        '-- define new fields for the Croatia-specific DB
        '------------------------------------------------------
        Dim Num As Integer = 3
        ' Read after the mappings above; the three new fields go directly after the current last
        ' slot.
        ThePos = UBound(g_BacLinkFields)
        ' Fields are appended only when the upper bound is exactly 31. For example, 31 becomes 34,
        ' with the new fields at 32, 33 and 34. A repeat call then sees 34 and adds nothing, and a
        ' table of any other size is left unchanged.
        If ThePos = 31 Then
            ReDim Preserve g_BacLinkFields(ThePos + Num)

            DefineBacLinkField(ThePos + 1, g_BacLinkFields, "Komentar rezultata", "Komentar rezultata", "KOMENT_REZ", "TEXT", 40, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

            ' A DATE field eight characters wide, matching the eight digits of the YYYYMMDD
            ' pattern.
            DefineBacLinkField(ThePos + 2, g_BacLinkFields, "Datum rodj", "Datum rodj", "DATUM_RODJ", "DATE", 8, "YYYYMMDD", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

            ' Stored under the shared hidden isolate-number field name instead of a
            ' layout-specific column, with a width of three characters.
            DefineBacLinkField(ThePos + 3, g_BacLinkFields, "ID Izolata", "ID Izolata", CommonFields.Hidden.IsolateNumber, "TEXT", 3, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)
        End If

    End Sub
#End Region

    '-------------------------------------------------------------------------------------------
#Region "NARMS Export Fields"
    ''' <summary>
    ''' Builds the NARMS layout from scratch. The field table is replaced with 27 fields at fixed
    ''' literal positions, and the single drug mapping is set at the end.
    ''' </summary>
    Private Sub GetNarmsFields()

        '-------------------------------------------------------------------------------------------
        '--- preset field equivalents between BacLink default fields and local database fields
        '-------------------------------------------------------------------------------------------
        Dim CR10 As Integer
        ' Fixed upper bound of the new field table; it is not derived from the existing array.
        Dim ThePos As Integer
        Dim TheDictionaryInfo As New DictionaryInfo
        Dim TheMatchDictionaryInfo As New DictionaryInfo

        '-------------------------------------------------------------------------------------------
        '--- setup antibiotic field equivalents to default BacLink: drug full-name, zone size field and susceptibility field
        '-------------------------------------------------------------------------------------------
        CR10 = 1
        ' Slots 0 and 1 are created fresh; only slot 1 receives the drug column names at the end
        ' of the routine.
        ReDim g_ImportFileDrugs(CR10)

        '-------------------------------------------------------------------------------------------
        '--- setup default equivalent database field names
        '-------------------------------------------------------------------------------------------
        ThePos = 27
        ' ReDim without Preserve drops every field defined before, including the defaults; slots 1
        ' to 27 are then filled one by one, and slot 0 keeps default values.
        ReDim g_BacLinkFields(ThePos)

        ' The name Sample_number is also used at slot 7; here it is paired with the common
        ' patient-ID field, there with SPECNUM.
        DefineBacLinkField(1, g_BacLinkFields, "Sample_number", "Patient number", CommonFields.Origin.PatientID, "TEXT", 20, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(2, g_BacLinkFields, "System", "System", "SYSTEM", "TEXT", 6, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(3, g_BacLinkFields, "Study", "Study", "STUDY", "TEXT", 10, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(4, g_BacLinkFields, "Year", "Year", "YEAR", "TEXT", 4, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(5, g_BacLinkFields, "Lab_section", "Lab_section", "LABSECTION", "TEXT", 5, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(6, g_BacLinkFields, "Isolate_number", "Isolate_number", CommonFields.Hidden.IsolateNumber, "TEXT", 2, "YYYYMMDD", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(7, g_BacLinkFields, "Sample_number", "Specimen number", "SPECNUM", "TEXT", 20, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(8, g_BacLinkFields, "Organism", "Organism", CommonFields.Microbiology.Organism, "TEXT", 3, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(9, g_BacLinkFields, "Genus", "Genus", "GENUS", "TEXT", 20, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(10, g_BacLinkFields, "Species", "Animal species", VetFields.AnimalSpecies, "TEXT", 30, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(11, g_BacLinkFields, "Serotype", "Serotype", CommonFields.Microbiology.Serotype, "TEXT", 30, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(12, g_BacLinkFields, "Phagetype", "Phagetype", "PHAGETYPE", "TEXT", 10, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        ' Dates in this layout use the M/D/Y pattern, as do slots 14 and 15.
        DefineBacLinkField(13, g_BacLinkFields, "Date_collected", "Specimen date", CommonFields.Specimen.SpecimenDate, "DATE", 8, "M/D/Y", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(14, g_BacLinkFields, "Date_cultured", "Date_cultured", "DATE_CULT", "DATE", 8, "M/D/Y", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(15, g_BacLinkFields, "Date_AST", "Date_AST", "DATE_AST", "DATE", 8, "M/D/Y", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(16, g_BacLinkFields, "Status", "Status", "STATUS", "TEXT", 15, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(17, g_BacLinkFields, "Category", "Category", "CATEGORY", "TEXT", 15, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(18, g_BacLinkFields, "Source_species", "Source_species", "SOURCESPEC", "TEXT", 20, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(19, g_BacLinkFields, "Product_class", "Product_class", "PROD_CLASS", "TEXT", 20, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(20, g_BacLinkFields, "Sample_type", "Sample_type", "SAMP_TYPE", "TEXT", 20, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(21, g_BacLinkFields, "Region", "Region", "REGION", "TEXT", 2, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(22, g_BacLinkFields, "Set", "Set", "SET", "TEXT", 2, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(23, g_BacLinkFields, "Size", "Size", "SIZE", "TEXT", 10, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(24, g_BacLinkFields, "Isolation_method", "Isolation_method", "ISOL_METH", "TEXT", 4, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(25, g_BacLinkFields, "Exclude", "Exclude", "EXCLUDE", "TEXT", 1, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(26, g_BacLinkFields, "PLATECFG", "Plate_configuration", "PLATECFG", "TEXT", 8, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        ' The only call in this routine that passes False for both trailing flags; every other
        ' field passes True, True.
        DefineBacLinkField(27, g_BacLinkFields, "TESTTYPE", "TESTTYPE", CommonFields.Microbiology.TestMethod, "TEXT", 1, "", TheDictionaryInfo, TheMatchDictionaryInfo, False, False)

        ' Each drug result is described by a TEST, RSLT and CONCL column, and the test method is
        ' set to -1, unlike the 0 used by both Croatian sub-formats.
        With g_ImportFileDrugs(1)
            .DrugNameField = "TEST"
            .DrugResultField = "RSLT"
            .DrugQualResultField = "CONCL"
            .DrugTestMethod = -1
        End With

    End Sub
#End Region

    '-------------------------------------------------------------------------------------------
#Region "Sirscan Fields"
    ''' <summary>
    ''' Maps the default fields to the French column captions of SIRscan export files. It neither
    ''' re-dimensions g_BacLinkFields nor touches g_ImportFileDrugs, so the drug mapping and any
    ''' appended fields stay as an earlier call left them. IncludeInExport is not reset here either,
    ''' so the LastName and FirstName flags that GetCroatiaMikraFields sets to False would persist
    ''' if it ran before this routine.
    ''' </summary>
    Private Sub GetSirScanFields()

        '-------------------------------------------------------------------------------------------
        '--- preset field equivalents between BacLink default fields and SIRscan export fields
        '-------------------------------------------------------------------------------------------
        With g_FieldNumber
            ' Names arrive split into last and first name, so the combined full-name field gets no
            ' column.
            g_BacLinkFields(.LastName).ImportField.LocalFieldName = "Nom du patient"
            g_BacLinkFields(.FirstName).ImportField.LocalFieldName = "Prenom"
            g_BacLinkFields(.FullName).ImportField.LocalFieldName = ""
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "Numero"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "Numero du prelevement"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "Sexe"
            g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = "Date de naissance"
            g_BacLinkFields(.Age).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "Service"
            g_BacLinkFields(.Department).ImportField.LocalFieldName = "" 'no field names in import file for these
            ' This caption is written with accented letters, while the other captions are not;
            ' matching against a file header needs this exact spelling.
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Date du prélèvement"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Prelevement"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "Germe"
            g_BacLinkFields(.Serotype).ImportField.LocalFieldName = "" 'no field names in import file for these
            g_BacLinkFields(.BetaLactamase).ImportField.LocalFieldName = "" 'no field names in import file for these
            g_BacLinkFields(.Comment).ImportField.LocalFieldName = "Texte libre prelevement"
            g_BacLinkFields(.Origin).ImportField.LocalFieldName = "" 'no field names in import file for these
            g_BacLinkFields(.TestMethod).ImportField.LocalFieldName = "" 'no field names in import file for these
        End With
    End Sub
#End Region

    '-------------------------------------------------------------------------------------------
#Region "Vitek Compact Fields"
    ''' <summary>
    ''' Maps the default fields to the English captions of Vitek Compact files, clears the drug
    ''' mapping and appends four layout-specific fields to the end of the table.
    ''' </summary>
    Private Sub GetVitekCompactFields()
        '-------------------------------------------------------------------------------------------
        '--- preset field equivalents between BacLink default fields and local database fields
        '-------------------------------------------------------------------------------------------
        Dim CR10 As Integer
        Dim TheDictionaryInfo As New DictionaryInfo
        Dim TheMatchDictionaryInfo As New DictionaryInfo

        '-------------------------------------------------------------------------------------------
        '--- setup antibiotic field equivalents to default BacLink: drug full-name, zone size
        ' field and susceptibil field
        '-------------------------------------------------------------------------------------------
        CR10 = 0
        ' With CR10 at zero the drug table has the single slot 0, and it is filled with empty
        ' names below.
        ReDim g_ImportFileDrugs(CR10)

        With g_FieldNumber
            g_BacLinkFields(.LastName).ImportField.LocalFieldName = ""
            g_BacLinkFields(.FirstName).ImportField.LocalFieldName = ""
            g_BacLinkFields(.FullName).ImportField.LocalFieldName = "Patient Name"
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "Patient ID"
            ' Widens the exported patient number to 20 characters for this layout.
            g_BacLinkFields(.PatientNumber).ExportField.dbLength = 20
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "Lab ID"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "Sex"
            g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Age).ImportField.LocalFieldName = "Age"
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "Patient Location"
            g_BacLinkFields(.Department).ImportField.LocalFieldName = "Department"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Collection Date"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Specimen Type"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "Organism Name"
            ' Isolate Number is the only isolate column mapped among these routines; the Croatian
            ' layout adds its own hidden isolate field instead.
            g_BacLinkFields(.IsolateNumber).ImportField.LocalFieldName = "Isolate Number"
            g_BacLinkFields(.Serotype).ImportField.LocalFieldName = ""
            g_BacLinkFields(.BetaLactamase).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Comment).ImportField.LocalFieldName = ""
            g_BacLinkFields(.Origin).ImportField.LocalFieldName = ""
            g_BacLinkFields(.TestMethod).ImportField.LocalFieldName = ""
            ' Besides having no source column, the test-method field is hidden from display for
            ' this layout.
            g_BacLinkFields(.TestMethod).ImportField.IncludeInDisplay = False

        End With

        ' All drug column names are empty and the method is -1; none of the three drug columns is
        ' named in this layout.
        With g_ImportFileDrugs(0)
            .DrugNameField = ""
            .DrugResultField = ""
            .DrugQualResultField = ""
            .DrugTestMethod = -1
        End With

        '-------------------------------------------------------------------------------------------
        '--- define new fields for the Vitek-specific DB
        '-------------------------------------------------------------------------------------------
        Dim TheCount As Integer
        Dim TheFields As Integer

        ' There is no size check here, unlike the Croatian routine, so every call appends four
        ' more slots. For example, an upper bound of 31 becomes 35 with the new fields at 32 to
        ' 35, and a second call would add 36 to 39.
        TheCount = 4
        TheFields = UBound(g_BacLinkFields)
        ReDim Preserve g_BacLinkFields(TheFields + TheCount)

        DefineBacLinkField(TheFields + 1, g_BacLinkFields, "Specimen Source", "Specimen Source", "SPEC_SRCE", "TEXT", 20, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        ' Testing dates use the same M/D/Y pattern and eight-character width as the NARMS date
        ' fields.
        DefineBacLinkField(TheFields + 2, g_BacLinkFields, "Testing Date", "Testing Date", "TEST_DATE", "DATE", 8, "M/D/Y", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        DefineBacLinkField(TheFields + 3, g_BacLinkFields, "Bio Number", "Bio Number", "BIONUMBER", "TEXT", 20, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

        ' The database column name is spelled PROBABILTY exactly as shown. The three-character
        ' width holds values up to 100.
        DefineBacLinkField(TheFields + 4, g_BacLinkFields, "Percent Probability", "Percent Probability", "PROBABILTY", "TEXT", 3, "", TheDictionaryInfo, TheMatchDictionaryInfo, True, True)

    End Sub
#End Region

End Module

End Namespace
