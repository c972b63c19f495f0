' Sets up how QUARIVAN import files map onto the program's fields, in three stages that share
' global state. First it stores column header text on existing core entries of g_BacLinkFields,
' indexed through g_FieldNumber. For the three coded core fields it also attaches a code list and
' a code dictionary and saves a one-entry code set for each. Next it grows g_BacLinkFields by 40
' slots and defines the extra fields through DefineBacLinkField, eight of them with their own list
' and dictionary. Finally it rebuilds g_ImportFileDrugs, pairing each antimicrobial result header
' with a drug code.
Imports System.Data.SQLite
Imports TorroTec
Imports BacLink.Library_BacLink

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Takes no arguments and returns nothing; callers see its work only through the global
    ''' g_BacLinkFields and g_ImportFileDrugs arrays. g_BacLinkFields must already exist and be
    ''' large enough for the g_FieldNumber indices. Each run replaces the drug table outright but
    ''' sizes the field array from its current length.
    ''' </summary>
    Public Sub GetQuarivanFields()

        ' Inside this block a leading dot means a member of g_FieldNumber, used as the index of a
        ' core entry in g_BacLinkFields. The extra field definitions further down also sit inside
        ' the block but index the array with computed integers instead.
        With g_FieldNumber

            'Set the import names for those common BacLink core fields that will be passed directly to the database.
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "Identification number"
            ' Header strings are stored exactly as written, so case, spacing and any "(Dropdown)"
            ' suffix are part of the stored name.
            g_BacLinkFields(.Country).ImportField.LocalFieldName = "COUNTRY"
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "LOCATION"
            g_BacLinkFields(.LocationType).ImportField.LocalFieldName = "LOCATION TYPE (Dropdown)"
            ' A coded core field gets two infos built from the same common field name and field
            ' index, one in CodeList mode and one in CodeDictionary mode, each drawing on the
            ' matching QUARIVAN list or dictionary. Each info is followed by a save for that same
            ' mode and index.
            g_BacLinkFields(.LocationType).ExportField.CodeList = CreateCodeListDictInfo(CommonFields.Location.WardType, .LocationType, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.LocationType, True)
            ' The save receives a one-element array holding a newly constructed
            ' DictionaryInfoEntry, keyed by mode and field index, so the list and the dictionary
            ' of one field get separate saves.
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, .LocationType, {New DictionaryInfoEntry})
            g_BacLinkFields(.LocationType).ExportField.CodeDictionary = CreateCodeListDictInfo(CommonFields.Location.WardType, .LocationType, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.LocationType, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, .LocationType, {New DictionaryInfoEntry})
            ' Age and Sex are plain header mappings; only the "(Dropdown)" fields in this group
            ' get code lists.
            g_BacLinkFields(.Age).ImportField.LocalFieldName = "Age"
            g_BacLinkFields(.AgeCategory).ImportField.LocalFieldName = "Age category (Dropdown)"
            ' Age category takes its codes under the common patient-type field name, so the name
            ' passed to CreateCodeListDictInfo differs from the field being set. Only the index
            ' .AgeCategory ties the info to this entry.
            g_BacLinkFields(.AgeCategory).ExportField.CodeList = CreateCodeListDictInfo(CommonFields.Origin.PatientType, .AgeCategory, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.PatientType, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, .AgeCategory, {New DictionaryInfoEntry})
            g_BacLinkFields(.AgeCategory).ExportField.CodeDictionary = CreateCodeListDictInfo(CommonFields.Origin.PatientType, .AgeCategory, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.PatientType, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, .AgeCategory, {New DictionaryInfoEntry})
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "Sex"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Specimen date"
            g_BacLinkFields(.SpecimenReason).ImportField.LocalFieldName = "Reason (Dropdown)"
            g_BacLinkFields(.SpecimenReason).ExportField.CodeList = CreateCodeListDictInfo(CommonFields.Specimen.Reason, .SpecimenReason, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.SpecimenReason, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, .SpecimenReason, {New DictionaryInfoEntry})
            g_BacLinkFields(.SpecimenReason).ExportField.CodeDictionary = CreateCodeListDictInfo(CommonFields.Specimen.Reason, .SpecimenReason, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.SpecimenReason, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, .SpecimenReason, {New DictionaryInfoEntry})
            ' The remaining core fields are plain header mappings with no list or dictionary
            ' attached.
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Specimen type"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "SPECIMEN NUMBER"
            g_BacLinkFields(.Laboratory).ImportField.LocalFieldName = "LABORATORY"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "ORGANISM"
            g_BacLinkFields(.Serotype).ImportField.LocalFieldName = "Serotype"
            g_BacLinkFields(.TestMethod).ImportField.LocalFieldName = "AST METHOD (Dropdown)"
            g_BacLinkFields(.IsolateNumber).ImportField.LocalFieldName = "ISOL_NUM"

            ' These two empty DictionaryInfo instances are passed as the list and dictionary
            ' arguments of every extra field that has no codes. The same two objects are handed to
            ' all those calls rather than a new pair per field.
            Dim NewField As New DictionaryInfo
            Dim ParentDictionary As New DictionaryInfo
            ' coreFIELDS is the highest index in use, not the count. With 30 core entries (indices
            ' 0 to 29) it is 29, so the ReDim below sets the upper bound to 69 and the extras
            ' occupy 30 through 69.
            Dim coreFIELDS As Integer = g_BacLinkFields.Count - 1
            Dim intField As Integer


            'Define the extra QUARIVAN fields
            ReDim Preserve g_BacLinkFields(coreFIELDS + 40)

            ' The resize above uses Preserve, which keeps the core entries and the header names
            ' just assigned; a plain ReDim would discard them. Extra field n is placed at
            ' coreFIELDS + n.
            intField = coreFIELDS + 1
            ' Plain text extras pass the index, the array, a header in the style of the
            ' LocalFieldName values above, a readable label, a short code of at most ten
            ' characters, type "TEXT", length 100, an empty format, the shared empty list and
            ' dictionary, and two True flags.
            DefineBacLinkField(intField, g_BacLinkFields, "State", "State", "STATE", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 2
            DefineBacLinkField(intField, g_BacLinkFields, "province", "Province", "PROVINCE", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 3

            DefineBacLinkField(intField, g_BacLinkFields, "city", "City", "CITY", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 4
            DefineBacLinkField(intField, g_BacLinkFields, "district", "District", "DISTRICT", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 5

            ' Header and label differ here: the column "local administrative unit" is labelled
            ' "Region" with the code REGION.
            DefineBacLinkField(intField, g_BacLinkFields, "local administrative unit", "Region", "REGION", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 6
            DefineBacLinkField(intField, g_BacLinkFields, "Village", "Village", "VILLAGE", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)


            ' Coded extras keep their index in a named variable because the same value is needed
            ' in the definition, in both inline CreateCodeListDictInfo calls and in the two saves
            ' that follow.
            Dim intSPECIES As Integer = coreFIELDS + 7
            ' The fifth argument is a VetFields constant rather than a literal, and the same
            ' constant names both infos. The CodeList and CodeDictionary infos are built inline as
            ' the ninth and tenth arguments, replacing the shared empty pair.
            DefineBacLinkField(intSPECIES, g_BacLinkFields, "SPECIES (Dropdown)", "Animal species", VetFields.AnimalSpecies, "TEXT", 100, String.Empty, CreateCodeListDictInfo(VetFields.AnimalSpecies, intSPECIES, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.AnimalSpecies, True), CreateCodeListDictInfo(VetFields.AnimalSpecies, intSPECIES, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.AnimalSpecies, True), True, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intSPECIES, {New DictionaryInfoEntry})
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intSPECIES, {New DictionaryInfoEntry})

            Dim intANIMAL_TYPE As Integer = coreFIELDS + 8
            DefineBacLinkField(intANIMAL_TYPE, g_BacLinkFields, "Animal type (Dropdown)", "Animal use", VetFields.AnimalType, "TEXT", 100, String.Empty, CreateCodeListDictInfo(VetFields.AnimalType, intANIMAL_TYPE, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.AnimalType, True), CreateCodeListDictInfo("ANIM_TYPE", intANIMAL_TYPE, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.AnimalType, True), True, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intANIMAL_TYPE, {New DictionaryInfoEntry})
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intANIMAL_TYPE, {New DictionaryInfoEntry})

            intField = coreFIELDS + 9
            DefineBacLinkField(intField, g_BacLinkFields, "Breed", "Breed", "BREED", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 10
            ' Funding source is free text with no list, like the other extras that pass NewField
            ' and ParentDictionary.
            DefineBacLinkField(intField, g_BacLinkFields, "Funding source", "Funding source", "FUNDINGSRC", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            Dim intMARKET_CAT As Integer = coreFIELDS + 11
            DefineBacLinkField(intMARKET_CAT, g_BacLinkFields, "Market category (Dropdown)", "Market category", VetFields.MarketCategory, "TEXT", 100, String.Empty, CreateCodeListDictInfo(VetFields.MarketCategory, intMARKET_CAT, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.MarketCategory, True), CreateCodeListDictInfo(VetFields.MarketCategory, intMARKET_CAT, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.MarketCategory, True), True, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intMARKET_CAT, {New DictionaryInfoEntry})
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intMARKET_CAT, {New DictionaryInfoEntry})

            intField = coreFIELDS + 12
            ' The "Farm owner" column is stored under the label "Client" and the code CLIENT.
            DefineBacLinkField(intField, g_BacLinkFields, "Farm owner", "Client", "CLIENT", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 13
            DefineBacLinkField(intField, g_BacLinkFields, "Country soruce (If imported)", "Country of origin", "COUNTRYSRC", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 14
            DefineBacLinkField(intField, g_BacLinkFields, "Farm number", "Farm number", "FARM_NUM", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 15
            DefineBacLinkField(intField, g_BacLinkFields, "Farm size", "Farm size", "FARM_SIZE", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            Dim intFARM_TYP As Integer = coreFIELDS + 16
            ' Farm type takes its code and both infos from CommonFields.Location.FarmType, and its
            ' values from the QUARIVAN FarmType list and dictionary.
            DefineBacLinkField(intFARM_TYP, g_BacLinkFields, "Farming production type (Dropdown)", "Farm type", CommonFields.Location.FarmType, "TEXT", 100, String.Empty, CreateCodeListDictInfo(CommonFields.Location.FarmType, intFARM_TYP, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.FarmType, True), CreateCodeListDictInfo(CommonFields.Location.FarmType, intFARM_TYP, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.FarmType, True), True, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intFARM_TYP, {New DictionaryInfoEntry})
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intFARM_TYP, {New DictionaryInfoEntry})

            intField = coreFIELDS + 17
            DefineBacLinkField(intField, g_BacLinkFields, "Collected by", "Collected by", "COLL_BY", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 18
            ' Pooled sampling uses a CommonFields name as its code but receives only the shared
            ' empty list and dictionary, and no save call follows it.
            DefineBacLinkField(intField, g_BacLinkFields, "Pooled sampling", "Pooled sampling", CommonFields.Specimen.PooledSampling, "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            Dim intISOPRIMEDI As Integer = coreFIELDS + 19
            ' Primary isolation medium uses the literal "ISOPRIMEDI" for the field code and for
            ' both infos, so all three must be changed together.
            DefineBacLinkField(intISOPRIMEDI, g_BacLinkFields, "Media used_primary _isolation (Dropdown)", "Isolation - Primary medium", "ISOPRIMEDI", "TEXT", 100, String.Empty, CreateCodeListDictInfo("ISOPRIMEDI", intISOPRIMEDI, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.IsolationPrimaryMedium, True), CreateCodeListDictInfo("ISOPRIMEDI", intISOPRIMEDI, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.IsolationPrimaryMedium, True), True, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intISOPRIMEDI, {New DictionaryInfoEntry})
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intISOPRIMEDI, {New DictionaryInfoEntry})

            intField = coreFIELDS + 20
            ' The doubled quotes are the VB escape for a literal quote, so the stored header
            ' reads: If "other" media is used for primary isolation, please specify here:
            DefineBacLinkField(intField, g_BacLinkFields, "If ""other"" media is used for primary isolation, please specify here:", "Isolation - Other media", "ISOOTHMEDI", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 21
            DefineBacLinkField(intField, g_BacLinkFields, "Storage location", "Storage location", "STORAGELOC", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 22
            DefineBacLinkField(intField, g_BacLinkFields, "Storage number", "Storage number", "STORAGENUM", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 23
            ' The AST medium is free text, while the primary isolation medium above is coded.
            DefineBacLinkField(intField, g_BacLinkFields, "Media used_AST", "Antimicrobials - Media", "ASTMEDIA", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)


            Dim intHEALTH_STF As Integer = coreFIELDS + 24
            ' Health status, specimen quality and transport conditions get code lists even though
            ' their headers carry no "(Dropdown)" suffix. Whether a field is coded depends on the
            ' infos passed, not on the header text.
            DefineBacLinkField(intHEALTH_STF, g_BacLinkFields, "HEALTH STATUS", "Health status", "HEALTH_STS", "TEXT", 100, String.Empty, CreateCodeListDictInfo("HEALTH_STS", intHEALTH_STF, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.HealthStatus, True), CreateCodeListDictInfo("HEALTH_STS", intHEALTH_STF, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.HealthStatus, True), True, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intHEALTH_STF, {New DictionaryInfoEntry})
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intHEALTH_STF, {New DictionaryInfoEntry})

            intField = coreFIELDS + 25
            DefineBacLinkField(intField, g_BacLinkFields, "Raising system", "Raising system", "RAISINGSYS", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            Dim intSPEC_QUAL As Integer = coreFIELDS + 26
            DefineBacLinkField(intSPEC_QUAL, g_BacLinkFields, "Specimen quality", "Specimen quality", "SPEC_QUAL", "TEXT", 100, String.Empty, CreateCodeListDictInfo("SPEC_QUAL", intSPEC_QUAL, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.SpecimenQuality, True), CreateCodeListDictInfo("SPEC_QUAL", intSPEC_QUAL, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.SpecimenQuality, True), True, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intSPEC_QUAL, {New DictionaryInfoEntry})
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intSPEC_QUAL, {New DictionaryInfoEntry})

            Dim intTRANS_COND As Integer = coreFIELDS + 27
            DefineBacLinkField(intTRANS_COND, g_BacLinkFields, "TRANSPORT CONDITIONS TO THE LAB", "Transport conditions to the laboratory", "TRANS_COND", "TEXT", 100, String.Empty, CreateCodeListDictInfo("TRANS_COND", intTRANS_COND, CodeListDictionaryConfiguration.FormModes.CodeList, QUARIVAN_CodeListsAndDictionaries.Lists.TransportConditions, True), CreateCodeListDictInfo("TRANS_COND", intTRANS_COND, CodeListDictionaryConfiguration.FormModes.CodeDictionary, QUARIVAN_CodeListsAndDictionaries.Dictionaries.TransportConditions, True), True, True)
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, intTRANS_COND, {New DictionaryInfoEntry})
            CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, intTRANS_COND, {New DictionaryInfoEntry})

            intField = coreFIELDS + 28
            ' Counts such as the number of specimens are defined as TEXT of length 100 like the
            ' other free fields, so this code applies no numeric typing to them.
            DefineBacLinkField(intField, g_BacLinkFields, "Number of specimens", "Number of specimens", "NUM_SPECS", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 29
            DefineBacLinkField(intField, g_BacLinkFields, "Genotype", "Genotype", "GENOTYPE", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 30
            DefineBacLinkField(intField, g_BacLinkFields, "Incubation temperature - isolation", "Isolation - Incubation temperature", "ISOINCTEMP", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 31
            DefineBacLinkField(intField, g_BacLinkFields, "Other culture conditions - isolation", "Isolation - Other conditions", "ISOOTHCOND", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 32
            DefineBacLinkField(intField, g_BacLinkFields, "Enrichment", "Isolation - Enrichment", "ISOENRICH", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 33
            ' This is the only extra field of type DATE. Its length is 8 rather than 100, and it
            ' is the only extra given a format, "D/M/Y"; the others pass String.Empty.
            DefineBacLinkField(intField, g_BacLinkFields, "Isolation date", "Antimicrobials - Test date", "ASTTSTDATE", "DATE", 8, "D/M/Y", NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 34
            DefineBacLinkField(intField, g_BacLinkFields, "INCUBATION TEMPERATURE - AST", "Antimicrobials - Incubation temperature", "ASTINCTEMP", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 35
            DefineBacLinkField(intField, g_BacLinkFields, "OTHER CULTURE CONDITIONS - AST", "Antimicrobials - Other conditions", "ASTOTHCOND", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 36
            DefineBacLinkField(intField, g_BacLinkFields, "HISTORY OF TREATMENT/ ANTIMICROBIAL USE AT TIME OF COLLECTION", "Antimicrobial use", "ABX_USE", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + g_NumCoreExportFields
            DefineBacLinkField(intField, g_BacLinkFields, "SUSPECTED DISEASE SYNDROME", "Suspected disease", "DIS_SUSP", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 38
            ' The two animal counts are TEXT fields, like the specimen count above.
            DefineBacLinkField(intField, g_BacLinkFields, "Number of animals at risk", "Number of animals at risk", "NUM_AN_RSK", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 39
            DefineBacLinkField(intField, g_BacLinkFields, "Number of animals affected", "Number of animals affected", "NUM_AN_AFF", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

            intField = coreFIELDS + 40
            ' The last extra fills index coreFIELDS + 40, the upper bound set by the ReDim. Adding
            ' a field therefore means raising that bound as well.
            DefineBacLinkField(intField, g_BacLinkFields, "WATER TYPE", "Water type", "WATER_TYPE", "TEXT", 100, String.Empty, NewField, ParentDictionary, True, True)

        End With

        'Define the anti-biotic fields, clearing out any existing definition.
        ReDim g_ImportFileDrugs(21)

        ' The drug array was just recreated without Preserve, with upper bound 21, so it has 22
        ' slots. Entries 1 to 21 are filled here and slot 0 keeps its default value. Adding a drug
        ' needs a new pair below and a larger bound.
        g_ImportFileDrugs(1).DrugResultField = "AMP  (MIC or Zone)"
        ' Each entry pairs a result header, stored exactly as written including the varying spaces
        ' before the parenthesis, with a three-letter drug code.
        g_ImportFileDrugs(1).DrugCalnevioCode = "AMP"

        g_ImportFileDrugs(2).DrugResultField = "AZM  (MIC or Zone)"
        g_ImportFileDrugs(2).DrugCalnevioCode = "AZM"

        g_ImportFileDrugs(3).DrugResultField = "CTX (MIC or Zone)"
        g_ImportFileDrugs(3).DrugCalnevioCode = "CTX"

        g_ImportFileDrugs(4).DrugResultField = "CAZ (MIC or Zone)"
        g_ImportFileDrugs(4).DrugCalnevioCode = "CAZ"

        g_ImportFileDrugs(5).DrugResultField = "CHL (MIC or Zone)"
        g_ImportFileDrugs(5).DrugCalnevioCode = "CHL"

        g_ImportFileDrugs(6).DrugResultField = "CIP (MIC or Zone)"
        g_ImportFileDrugs(6).DrugCalnevioCode = "CIP"

        g_ImportFileDrugs(7).DrugResultField = "CLI (MIC or Zone)"
        g_ImportFileDrugs(7).DrugCalnevioCode = "CLI"

        g_ImportFileDrugs(8).DrugResultField = "COL  (MIC or Zone)"
        g_ImportFileDrugs(8).DrugCalnevioCode = "COL"

        g_ImportFileDrugs(9).DrugResultField = "ERY  (MIC or Zone)"
        g_ImportFileDrugs(9).DrugCalnevioCode = "ERY"

        g_ImportFileDrugs(10).DrugResultField = "GEN  (MIC or Zone)"
        g_ImportFileDrugs(10).DrugCalnevioCode = "GEN"

        g_ImportFileDrugs(11).DrugResultField = "LNZ  (MIC or Zone)"
        g_ImportFileDrugs(11).DrugCalnevioCode = "LNZ"

        g_ImportFileDrugs(12).DrugResultField = "MER  (MIC or Zone)"
        ' The code does not have to repeat the header prefix: the "MER" header maps to the code
        ' MEM.
        g_ImportFileDrugs(12).DrugCalnevioCode = "MEM"

        g_ImportFileDrugs(13).DrugResultField = "NAL  (MIC or Zone)"
        g_ImportFileDrugs(13).DrugCalnevioCode = "NAL"

        g_ImportFileDrugs(14).DrugResultField = "QDA  (MIC or Zone)"
        g_ImportFileDrugs(14).DrugCalnevioCode = "QDA"

        g_ImportFileDrugs(15).DrugResultField = "STR (MIC or Zone)"
        g_ImportFileDrugs(15).DrugCalnevioCode = "STR"

        g_ImportFileDrugs(16).DrugResultField = "SMX  (MIC or Zone)"
        g_ImportFileDrugs(16).DrugCalnevioCode = "SMX"

        g_ImportFileDrugs(17).DrugResultField = "TEC  (MIC or Zone)"
        g_ImportFileDrugs(17).DrugCalnevioCode = "TEC"

        g_ImportFileDrugs(18).DrugResultField = "TCY  (MIC or Zone)"
        g_ImportFileDrugs(18).DrugCalnevioCode = "TCY"

        g_ImportFileDrugs(19).DrugResultField = "TGC  (MIC or Zone)"
        g_ImportFileDrugs(19).DrugCalnevioCode = "TGC"

        g_ImportFileDrugs(20).DrugResultField = "TMP  (MIC or Zone)"
        g_ImportFileDrugs(20).DrugCalnevioCode = "TMP"

        g_ImportFileDrugs(21).DrugResultField = "VAN MIC or Zone)"
        g_ImportFileDrugs(21).DrugCalnevioCode = "VAN"

    End Sub

End Module
End Namespace
