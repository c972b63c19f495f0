Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports TorroTec
Imports System.Data.OleDb
Imports System.Math

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Relies on g_BacLinkFields and g_FieldNumber already being filled. It renames existing fields
    ''' to PrilaLia column names, hides demographics from import, and appends 22 PrilaLia fields. Each
    ''' call appends 22 more, so it should run once per fresh field set.
    ''' </summary>
    Public Sub GetPrilaLia_Fields()

        'Defines all fields to be imported

        Dim intEndFieldValue As Integer

        ' These hold the indexes of appended fields, computed from intEndFieldValue, so one value
        ' is shared by a field's definition and its code file calls.
        Dim intFarmType As Integer
        Dim intAnimalSpecies As Integer
        Dim intSpeciesProduct As Integer
        Dim intMarketCategory As Integer
        Dim BlankDictInfo1 As DictionaryInfo
        Dim BlankDictInfo2 As DictionaryInfo

        'Local field names in PrilaLia files
        With g_FieldNumber
            ' These strings must match the PrilaLia column headers exactly; a header spelled
            ' differently in the file will not map to the field.
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "ID_ANIMAL"
            g_BacLinkFields(.Laboratory).ImportField.LocalFieldName = "ID_LAB"
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "ID_SITE"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "SPECIMEN_DATE"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "SPECIMEN"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "ID_SAMPLE"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "MICROORG"
            g_BacLinkFields(.TestMethod).ImportField.LocalFieldName = "MET_AST"
            g_BacLinkFields(.IsolateNumber).ImportField.LocalFieldName = "ID_ISOLATE"

            ' Location type, specimen reason and serotype already exist in the array, so only
            ' their export code list and dictionary are replaced with the PrilaLia versions, each
            ' followed by a blank temp-file entry for the same field number.
            With g_BacLinkFields(.LocationType)
                .ImportField.LocalFieldName = "ORIGIN"
                .ExportField.CodeList = _
                    CreateCodeListDictInfo(TorroTec.CommonFields.Location.WardType, _
                        g_FieldNumber.LocationType, CodeListDictionaryConfiguration.FormModes.CodeList, _
                        PrilaLia_CodeListsAndDictionaries.Lists.LocationType, True)
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, _
                    g_FieldNumber.LocationType, New DictionaryInfoEntry() {New DictionaryInfoEntry()})
                .ExportField.CodeDictionary = _
                    CreateCodeListDictInfo(TorroTec.CommonFields.Location.WardType, _
                        g_FieldNumber.LocationType, CodeListDictionaryConfiguration.FormModes.CodeDictionary, _
                        PrilaLia_CodeListsAndDictionaries.Dictionaries.LocationType, True)
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, _
                    g_FieldNumber.LocationType, New DictionaryInfoEntry() {New DictionaryInfoEntry()})
            End With

            With g_BacLinkFields(.SpecimenReason)
                .ImportField.LocalFieldName = "REASON"
                .ExportField.CodeList = _
                    CreateCodeListDictInfo(TorroTec.CommonFields.Specimen.Reason, _
                        g_FieldNumber.SpecimenReason, CodeListDictionaryConfiguration.FormModes.CodeList, _
                        PrilaLia_CodeListsAndDictionaries.Lists.SpecimenReason, True)
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, _
                    g_FieldNumber.SpecimenReason, New DictionaryInfoEntry() {New DictionaryInfoEntry()})
                .ExportField.CodeDictionary = _
                    CreateCodeListDictInfo(TorroTec.CommonFields.Specimen.Reason, _
                        g_FieldNumber.SpecimenReason, CodeListDictionaryConfiguration.FormModes.CodeDictionary, _
                        PrilaLia_CodeListsAndDictionaries.Dictionaries.SpecimenReason, True)
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, _
                    g_FieldNumber.SpecimenReason, New DictionaryInfoEntry() {New DictionaryInfoEntry()})
            End With


            With g_BacLinkFields(.Serotype)
                .ImportField.LocalFieldName = "MICROORG_SEROTYPE"
                .ExportField.CodeList = _
                    CreateCodeListDictInfo(CommonFields.Microbiology.Serotype, _
                        g_FieldNumber.Serotype, CodeListDictionaryConfiguration.FormModes.CodeList, _
                        PrilaLia_CodeListsAndDictionaries.Lists.Serotype, True)
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, _
                    g_FieldNumber.Serotype, New DictionaryInfoEntry() {New DictionaryInfoEntry()})
                .ExportField.CodeDictionary = _
                    CreateCodeListDictInfo(CommonFields.Microbiology.Serotype, _
                        g_FieldNumber.Serotype, CodeListDictionaryConfiguration.FormModes.CodeDictionary, _
                        PrilaLia_CodeListsAndDictionaries.Dictionaries.Serotype, True)
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, _
                    g_FieldNumber.Serotype, New DictionaryInfoEntry() {New DictionaryInfoEntry()})
            End With

            ' intEndFieldValue is only used as a loop variable here; it is reassigned from the
            ' array count before being used as an index.
            For Each intEndFieldValue In New Integer() {.FirstName, .LastName, .FullName, .Sex, .DateOfBirth, .Age}

                'Make import description empty, since data should only be imported from coded files, not freetext in surveillance file
                'to avoid accidentally importing wrong pt demographic information or other data
                With g_BacLinkFields(intEndFieldValue).ImportField
                    ' Only the import side is switched off; the export settings of these
                    ' demographic fields are left as they were.
                    .IncludeInDisplay = False
                    .IncludeInExport = False
                End With
            Next

        End With 'g_FieldNumber
        'Add PrilaLia-specific fields to original array

        BlankDictInfo1 = New DictionaryInfo

        ' These two empty instances are passed to every appended field that has no PrilaLia code
        ' list or dictionary of its own.
        BlankDictInfo2 = New DictionaryInfo

        'Import fields for a base PrilaLia footprint
        intEndFieldValue = g_BacLinkFields.Count - 1

        ' The array's last index is read just before growing it, so the 22 new fields go to
        ' intEndFieldValue + 1 through intEndFieldValue + 22. For example, 60 existing fields (0
        ' to 59) give intEndFieldValue = 59, a new upper bound of 81, and new fields at 60 to 81.
        ' The 22 here must match the highest offset used below, or the last DefineBacLinkField
        ' call will write past the array.
        ReDim Preserve g_BacLinkFields(intEndFieldValue + 22)

        'FIELD_SURV_PROGRAM field in import file
        DefineBacLinkField(intEndFieldValue + 1, g_BacLinkFields, "", "Surveillance program", _
            TorroTec.VetFields.SurveillanceProgram, "TEXT", 100, "", BlankDictInfo1, BlankDictInfo2, True, True)

        'SPECIES field in import file
        intAnimalSpecies = intEndFieldValue + 2

        ' The same index is passed to DefineBacLinkField, both CreateCodeListDictInfo calls and
        ' both SaveUserCodesToTempFile calls, so the field and its code files stay keyed to one
        ' slot.
        DefineBacLinkField(intAnimalSpecies, g_BacLinkFields, "SPECIES", "Animal species", TorroTec.VetFields.AnimalSpecies, _
            "TEXT", 100, "", CreateCodeListDictInfo(TorroTec.VetFields.AnimalSpecies, intAnimalSpecies, _
                CodeListDictionaryConfiguration.FormModes.CodeList, PrilaLia_CodeListsAndDictionaries.Lists.AnimalSpecies, True), _
            CreateCodeListDictInfo(TorroTec.VetFields.AnimalSpecies, intAnimalSpecies, _
                CodeListDictionaryConfiguration.FormModes.CodeDictionary, PrilaLia_CodeListsAndDictionaries.Dictionaries.AnimalSpecies, True), _
            True, True)

        'Add empty dictionary entries for these fields, since we won and don't have code list file
        'values that are uniquely assigned to generic field names
        CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intAnimalSpecies, _
            New DictionaryInfoEntry() {New DictionaryInfoEntry()})
        ' A single blank entry is saved for both the code list and the code dictionary. Omitting
        ' either mode leaves that mode without a temp file for this index.
        CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intAnimalSpecies, _
            New DictionaryInfoEntry() {New DictionaryInfoEntry()})

        'SPECIES_PROD field in import file
        intSpeciesProduct = intEndFieldValue + 3

        DefineBacLinkField(intSpeciesProduct, g_BacLinkFields, "SPECIES_PROD", "Animal use", TorroTec.VetFields.AnimalType, _
            "TEXT", 100, "", CreateCodeListDictInfo(TorroTec.VetFields.AnimalType, intSpeciesProduct, _
                CodeListDictionaryConfiguration.FormModes.CodeList, PrilaLia_CodeListsAndDictionaries.Lists.AnimalType, True), _
            CreateCodeListDictInfo(TorroTec.VetFields.AnimalType, intSpeciesProduct, _
                CodeListDictionaryConfiguration.FormModes.CodeDictionary, PrilaLia_CodeListsAndDictionaries.Dictionaries.AnimalType, True), _
            True, True)

        'Add empty dictionary entries for these fields, since we won and don't have code list file
        'values that are uniquely assigned to generic field names
        CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intSpeciesProduct, _
            New DictionaryInfoEntry() {New DictionaryInfoEntry()})
        CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intSpeciesProduct, _
            New DictionaryInfoEntry() {New DictionaryInfoEntry()})

        'MARKET_CAT field in import file
        intMarketCategory = intEndFieldValue + 4

        DefineBacLinkField(intMarketCategory, g_BacLinkFields, "MARKET_CAT", "Market category", _
            TorroTec.VetFields.MarketCategory, _
            "TEXT", 100, "", CreateCodeListDictInfo(TorroTec.VetFields.MarketCategory, intMarketCategory, _
                CodeListDictionaryConfiguration.FormModes.CodeList, PrilaLia_CodeListsAndDictionaries.Lists.MarketCategory, True), _
            CreateCodeListDictInfo(TorroTec.VetFields.MarketCategory, intMarketCategory, _
                CodeListDictionaryConfiguration.FormModes.CodeDictionary, PrilaLia_CodeListsAndDictionaries.Dictionaries.MarketCategory, True), _
            True, True)

        'Add empty dictionary entries for these fields, since we won and don't have code list file
        'values that are uniquely assigned to generic field names
        CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intMarketCategory, _
            New DictionaryInfoEntry() {New DictionaryInfoEntry()})
        CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intMarketCategory, _
            New DictionaryInfoEntry() {New DictionaryInfoEntry()})

        'SPECIES_SCALE field in import file
        intFarmType = intEndFieldValue + 5

        DefineBacLinkField(intFarmType, g_BacLinkFields, "SPECIES_SCALE", "Farm type", TorroTec.CommonFields.Location.FarmType, _
            "TEXT", 50, "", CreateCodeListDictInfo(TorroTec.CommonFields.Location.FarmType, intFarmType, _
                CodeListDictionaryConfiguration.FormModes.CodeList, PrilaLia_CodeListsAndDictionaries.Lists.FarmType, True), _
            CreateCodeListDictInfo(TorroTec.CommonFields.Location.FarmType, intFarmType, _
                CodeListDictionaryConfiguration.FormModes.CodeDictionary, PrilaLia_CodeListsAndDictionaries.Dictionaries.FarmType, True), _
            True, True)

        'Add empty dictionary entries for these fields, since we won and don't have code list file
        'values that are uniquely assigned to generic field names
        CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intFarmType, _
            New DictionaryInfoEntry() {New DictionaryInfoEntry()})
        CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intFarmType, _
            New DictionaryInfoEntry() {New DictionaryInfoEntry()})

        'POOLED_SAMPLE field in import file
        DefineBacLinkField(intEndFieldValue + 6, g_BacLinkFields, "POOLED_SAMPLE", "Pooled sampling", _
            TorroTec.CommonFields.Specimen.PooledSampling, _
            "TEXT", 100, "", BlankDictInfo1, BlankDictInfo2, True, True)

        'YCOORD field in import file
        DefineBacLinkField(intEndFieldValue + 7, g_BacLinkFields, "YCOORD", "Latitude", _
            TorroTec.CommonFields.Location.Latitude, "TEXT", 30, "", BlankDictInfo1, BlankDictInfo2, True, True)

        'XCOORD field in import file
        DefineBacLinkField(intEndFieldValue + 8, g_BacLinkFields, "XCOORD", "Longitude", _
            TorroTec.CommonFields.Location.Longitude, "TEXT", 30, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 9, g_BacLinkFields, "ORIGIN_NOTES", "Origin notes", _
            TorroTec.CommonFields.PrilaLia.OriginNotes, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 10, g_BacLinkFields, "SPECIES_NOTES", "Species notes", _
            TorroTec.CommonFields.PrilaLia.SpeciesNotes, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 11, g_BacLinkFields, "SPECIES_SCALE_NOTES", "Species scale notes", _
            TorroTec.CommonFields.PrilaLia.SpeciesScaleNotes, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 12, g_BacLinkFields, "SPECIES_PROD_NOTES", "Species product notes", _
            TorroTec.CommonFields.PrilaLia.ProductionNotes, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 13, g_BacLinkFields, "MARKET_CAT_NOTES", "Market category notes", _
            TorroTec.CommonFields.PrilaLia.MarketCategoryNotes, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 14, g_BacLinkFields, "REASON_NOTES", "Specimen reason notes", _
            TorroTec.CommonFields.PrilaLia.SpecimenReasonNotes, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 15, g_BacLinkFields, "SPECIMEN_NOTES", "Specimen notes", _
            TorroTec.CommonFields.PrilaLia.SpecimenNotes, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 16, g_BacLinkFields, "RES_PHENOTYPE", "Resistance phenotype", _
            TorroTec.CommonFields.PrilaLia.ResistancePhenotype, "TEXT", _
            100, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 17, g_BacLinkFields, "CLONE_STRAIN", "Clone or strain code", _
            TorroTec.CommonFields.PrilaLia.StrainCode, "TEXT", _
            100, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 18, g_BacLinkFields, "STRAIN_NOTES", "Clone or strain notes", _
            TorroTec.CommonFields.PrilaLia.StrainNotes, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        ' This is the only added field that passes False for the last two arguments; copying a
        ' neighbouring call here would change that.
        DefineBacLinkField(intEndFieldValue + 19, g_BacLinkFields, "GUIDELINE", "Guideline", _
            TorroTec.CommonFields.PrilaLia.Guideline, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, False, False)

        DefineBacLinkField(intEndFieldValue + 20, g_BacLinkFields, "GUIDELINE_VERSION", "Guideline version", _
            TorroTec.CommonFields.PrilaLia.GuidelineVersion, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        DefineBacLinkField(intEndFieldValue + 21, g_BacLinkFields, "GUIDELINE_NOTES", "Guideline notes", _
            TorroTec.CommonFields.PrilaLia.GuidelineNotes, "TEXT", _
            256, "", BlankDictInfo1, BlankDictInfo2, True, True)

        'Define laboratries interpretation criteria in case we need to output the AST interpretation
        'in the final output file
        DefineBacLinkField(intEndFieldValue + 22, g_BacLinkFields, "INT_CRITERIA", "AST interpretation criteria", _
            TorroTec.CommonFields.PrilaLia.InterpretationCriteria, "TEXT", 100, "", BlankDictInfo1, _
            BlankDictInfo2, True, True)

        ' ReDim without Preserve drops any drug definitions left from an earlier format and leaves
        ' one default element at index 0; no drug columns are defined for PrilaLia here.
        ReDim g_ImportFileDrugs(0)
    End Sub

    ''' <summary>
    ''' Maps IXROVIO-Net column headers onto existing fields and appends one field for the reception
    ''' date. Like the PrilaLia routine, each call grows the array again.
    ''' </summary>
    Private Sub GetDalmeRixFields()

        Dim intEndFieldValue As Integer
        Dim BlankDictInfo1 As DictionaryInfo
        Dim BlankDictInfo2 As DictionaryInfo

        'Local field names in IXROVIO-Net files
        With g_FieldNumber
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "ID"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "Sex"
            g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = "Date of Birth"
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "Ward"
            g_BacLinkFields(.LocationType).ImportField.LocalFieldName = "Hospital Status"
            g_BacLinkFields(.Department).ImportField.LocalFieldName = "Department"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "Specimen ID"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Specimen Collection Date"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Specimen Source"
            ' One source column feeds both the specimen type and the original specimen type, and
            ' the next pair does the same for organism, so both fields read the same value.
            g_BacLinkFields(.SpecimenTypeOriginal).ImportField.LocalFieldName = "Specimen Source"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "Isolated bacterium"
            g_BacLinkFields(.OrganismOriginal).ImportField.LocalFieldName = "Isolated bacterium"
            g_BacLinkFields(.TestMethod).ImportField.LocalFieldName = "AST method"

            intEndFieldValue = g_BacLinkFields.Count - 1

            ' The array grows by exactly one slot, matching the single DefineBacLinkField call
            ' below.
            ReDim Preserve g_BacLinkFields(intEndFieldValue + 1)

            BlankDictInfo1 = New DictionaryInfo

            BlankDictInfo2 = New DictionaryInfo

            ' The width of 8 equals the eight characters of the YYYYMMDD pattern.
            DefineBacLinkField(intEndFieldValue + 1, g_BacLinkFields, "Specimen Reception Date", _
                "Date received", TorroTec.CommonFields.Specimen.DateReceived, _
                "DATE", 8, "YYYYMMDD", BlankDictInfo1, BlankDictInfo2, True, True)

            ' ReDim (1) creates elements 0 and 1 and discards earlier entries; only element 1 is
            ' filled, so element 0 keeps default values.
            ReDim g_ImportFileDrugs(1)
            With g_ImportFileDrugs(1)
                ' Drug names and results come as one drug per row: the name column, the merged
                ' result column and the SIR interpretation column.
                .DrugNameField = "Drug"
                .DrugResultField = "Merged Result"
                .DrugQualResultField = "SIR"
                .DrugTestMethod = -1
            End With

        End With 'g_FieldNumber

    End Sub


End Module
End Namespace
