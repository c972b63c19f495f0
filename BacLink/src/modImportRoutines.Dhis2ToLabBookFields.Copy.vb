' Sets up how four laboratory export layouts are read. Each routine points existing entries of the
' shared g_BacLinkFields array, chosen through the index members of g_FieldNumber, at the column
' headings of one source file. It then grows that array for any layout-specific fields and
' rebuilds g_ImportFileDrugs to say where antibiotic results sit. The DHIS2 routine describes a
' wide layout with one result column per drug, each paired with a three-letter code. The other
' three describe a long layout in which a single entry names the drug-name, result and
' second-result columns. All four work only by changing these module-level arrays, so the last
' routine run decides the drug layout, and g_BacLinkFields must already hold every index
' g_FieldNumber supplies.
Imports TorroTec

Namespace BacLink
Partial Module modImportRoutines

    ''' <summary>
    ''' Maps a DHIS2 event export onto the BacLink fields, appends one extra "State" field and lists
    ''' 54 per-drug result columns with their codes.
    ''' </summary>
    Sub GetHispIndiaDhis2Fields()

        Dim iNumFields As Integer
        ' Number of extra fields appended for this layout; it sizes the resize and must equal the
        ' number of DefineBacLinkField calls, here one.
        Dim via As Integer = 1
        Dim dictData As DictionaryInfo = Nothing
        Dim dictMeaning As DictionaryInfo = Nothing

        ' Count minus one is the array's upper bound: a 40-element array gives 39, so resizing to
        ' 39 + 1 opens exactly one new slot, index 40.
        iNumFields = g_BacLinkFields.Count - 1

        ' Each member of g_FieldNumber is an index into g_BacLinkFields, so these lines only set
        ' the source heading of fields that already exist; nothing is added to the array here.
        With g_FieldNumber
            'now assign the disk file field names to the BacLink field names
            g_BacLinkFields(.Laboratory).ImportField.LocalFieldName = "Organisation unit"
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "Tracked entity instance"
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "Location"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Sample type"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Event date"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "Gender"
            ' The single "Age / DOB" column is read into the date-of-birth field; no separate Age
            ' heading is set for this layout.
            g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = "Age / DOB"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "AMR Id"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "Organism"
            g_BacLinkFields(.Department).ImportField.LocalFieldName = "Hospital department"
        End With

        'now make sure any extra fields are added to the import/export database
        ReDim Preserve g_BacLinkFields(iNumFields + via)

        ' The ReDim Preserve just above has to come first: without it index iNumFields + 1 is past
        ' the array's end, and without Preserve the headings set in the With block would be lost.
        ' Both dictionaries are passed in still Nothing.
        DefineBacLinkField(iNumFields + 1, g_BacLinkFields, "State", "State", "STATE", "TEXT", 100, "", dictData, dictMeaning, True, True)

        'setup up field definitions for drug set
        ReDim g_ImportFileDrugs(54)

        ' ReDim without Preserve throws away any drug definitions set earlier and gives indices 0
        ' to 54, of which only 1 to 54 are filled. Each entry pairs one result column with a code
        ' and names no drug-name column.
        g_ImportFileDrugs(1).DrugResultField = "Amikacin_Result"
        g_ImportFileDrugs(1).DrugCalnevioCode = "AMK"
        g_ImportFileDrugs(2).DrugResultField = "Amoxiclav_Result"
        g_ImportFileDrugs(2).DrugCalnevioCode = "AMC"
        g_ImportFileDrugs(3).DrugResultField = "Ampicillin-Sulbactam_Result"
        g_ImportFileDrugs(3).DrugCalnevioCode = "SAM"
        g_ImportFileDrugs(4).DrugResultField = "Ampicillin_Result"
        g_ImportFileDrugs(4).DrugCalnevioCode = "AMP"
        g_ImportFileDrugs(5).DrugResultField = "Aztreonam_Result"
        g_ImportFileDrugs(5).DrugCalnevioCode = "ATM"
        g_ImportFileDrugs(6).DrugResultField = "Cefamandole_Result"
        g_ImportFileDrugs(6).DrugCalnevioCode = "MAN"
        g_ImportFileDrugs(7).DrugResultField = "Cefazolin_Result"
        g_ImportFileDrugs(7).DrugCalnevioCode = "CZO"
        g_ImportFileDrugs(8).DrugResultField = "Cefdinir_Result"
        g_ImportFileDrugs(8).DrugCalnevioCode = "CDR"
        g_ImportFileDrugs(9).DrugResultField = "Cefepime-Tazobactam_Result"
        g_ImportFileDrugs(9).DrugCalnevioCode = "FPT"
        g_ImportFileDrugs(10).DrugResultField = "Cefepime_Result"
        g_ImportFileDrugs(10).DrugCalnevioCode = "FEP"
        g_ImportFileDrugs(11).DrugResultField = "Cefixime_Result"
        g_ImportFileDrugs(11).DrugCalnevioCode = "CFM"
        g_ImportFileDrugs(12).DrugResultField = "Cefoperazone-Sulbactam_Result"
        g_ImportFileDrugs(12).DrugCalnevioCode = "CSL"
        g_ImportFileDrugs(13).DrugResultField = "Cefotaxime_Result"
        g_ImportFileDrugs(13).DrugCalnevioCode = "CTX"
        g_ImportFileDrugs(14).DrugResultField = "Cefpodoxime_Result"
        g_ImportFileDrugs(14).DrugCalnevioCode = "CPD"
        g_ImportFileDrugs(15).DrugResultField = "Cefprozil_Result"
        g_ImportFileDrugs(15).DrugCalnevioCode = "CPR"
        g_ImportFileDrugs(16).DrugResultField = "Ceftazidime-avibactam_Result"
        g_ImportFileDrugs(16).DrugCalnevioCode = "CZA"
        g_ImportFileDrugs(17).DrugResultField = "Ceftazidime_Result"
        g_ImportFileDrugs(17).DrugCalnevioCode = "CAZ"
        g_ImportFileDrugs(18).DrugResultField = "Ceftolozane-tazobactam_Result"
        g_ImportFileDrugs(18).DrugCalnevioCode = "CZT"
        g_ImportFileDrugs(19).DrugResultField = "Ceftriaxone_Result"
        g_ImportFileDrugs(19).DrugCalnevioCode = "CRO"
        g_ImportFileDrugs(20).DrugResultField = "Cefuroxime_Result"
        g_ImportFileDrugs(20).DrugCalnevioCode = "CXM"
        g_ImportFileDrugs(21).DrugResultField = "Chloramphenicol_Result"
        g_ImportFileDrugs(21).DrugCalnevioCode = "CHL"
        g_ImportFileDrugs(22).DrugResultField = "Ciprofloxacin_Result"
        g_ImportFileDrugs(22).DrugCalnevioCode = "CIP"
        g_ImportFileDrugs(23).DrugResultField = "Colistin_Result"
        g_ImportFileDrugs(23).DrugCalnevioCode = "COL"
        g_ImportFileDrugs(24).DrugResultField = "Doripenem_Result"
        g_ImportFileDrugs(24).DrugCalnevioCode = "DOR"
        g_ImportFileDrugs(25).DrugResultField = "Doxycycline_Result"
        g_ImportFileDrugs(25).DrugCalnevioCode = "DOX"
        g_ImportFileDrugs(26).DrugResultField = "Ertapenem_Result"
        g_ImportFileDrugs(26).DrugCalnevioCode = "ETP"
        g_ImportFileDrugs(27).DrugResultField = "Fosfomycin_Result"
        g_ImportFileDrugs(27).DrugCalnevioCode = "FOS"
        g_ImportFileDrugs(28).DrugResultField = "Gatifloxacin_Result"
        g_ImportFileDrugs(28).DrugCalnevioCode = "GAT"
        g_ImportFileDrugs(29).DrugResultField = "Gemifloxacin_Result"
        g_ImportFileDrugs(29).DrugCalnevioCode = "GEM"
        g_ImportFileDrugs(30).DrugResultField = "Gentamicin_Result"
        g_ImportFileDrugs(30).DrugCalnevioCode = "GEN"
        g_ImportFileDrugs(31).DrugResultField = "Imipenem_Result"
        g_ImportFileDrugs(31).DrugCalnevioCode = "IPM"
        g_ImportFileDrugs(32).DrugResultField = "Kanamycin_Result"
        g_ImportFileDrugs(32).DrugCalnevioCode = "KAN"
        g_ImportFileDrugs(33).DrugResultField = "Levofloxacin_Result"
        g_ImportFileDrugs(33).DrugCalnevioCode = "LVX"
        g_ImportFileDrugs(34).DrugResultField = "Lomefloxacin_Result"
        g_ImportFileDrugs(34).DrugCalnevioCode = "LOM"
        g_ImportFileDrugs(35).DrugResultField = "Loracarbef_Result"
        g_ImportFileDrugs(35).DrugCalnevioCode = "LOR"
        g_ImportFileDrugs(36).DrugResultField = "Mecilinam_Result"
        g_ImportFileDrugs(36).DrugCalnevioCode = "MEC"
        g_ImportFileDrugs(37).DrugResultField = "Meropenem-Vaborbactam_Result"
        g_ImportFileDrugs(37).DrugCalnevioCode = "MEV"
        g_ImportFileDrugs(38).DrugResultField = "Meropenem_Result"
        g_ImportFileDrugs(38).DrugCalnevioCode = "MEM"
        g_ImportFileDrugs(39).DrugResultField = "Minocycline_Result"
        g_ImportFileDrugs(39).DrugCalnevioCode = "MNO"
        g_ImportFileDrugs(40).DrugResultField = "Moxalactam_Result"
        g_ImportFileDrugs(40).DrugCalnevioCode = "MOX"
        ' Headings are stored exactly as written, embedded space included. Entries run in
        ' alphabetical order of heading, which is why the combination at index 9 sits before its
        ' single-drug partner at 10.
        g_ImportFileDrugs(41).DrugResultField = "Nalidixic acid_Result"
        g_ImportFileDrugs(41).DrugCalnevioCode = "NAL"
        g_ImportFileDrugs(42).DrugResultField = "Netilmicin_Result"
        g_ImportFileDrugs(42).DrugCalnevioCode = "NET"
        g_ImportFileDrugs(43).DrugResultField = "Nitrofurantoin_Result"
        g_ImportFileDrugs(43).DrugCalnevioCode = "NIT"
        g_ImportFileDrugs(44).DrugResultField = "Norfloxacin_Result"
        g_ImportFileDrugs(44).DrugCalnevioCode = "NOR"
        g_ImportFileDrugs(45).DrugResultField = "Ofloxacin_Result"
        g_ImportFileDrugs(45).DrugCalnevioCode = "OFX"
        g_ImportFileDrugs(46).DrugResultField = "Piperacillin-tazobactam_Result"
        g_ImportFileDrugs(46).DrugCalnevioCode = "TZP"
        g_ImportFileDrugs(47).DrugResultField = "Piperacillin_Result"
        g_ImportFileDrugs(47).DrugCalnevioCode = "PIP"
        g_ImportFileDrugs(48).DrugResultField = "Streptomycin_Result"
        g_ImportFileDrugs(48).DrugCalnevioCode = "STR"
        g_ImportFileDrugs(49).DrugResultField = "Sulphonamides_Result"
        g_ImportFileDrugs(49).DrugCalnevioCode = "SSS"
        g_ImportFileDrugs(50).DrugResultField = "Tetracycline_Result"
        g_ImportFileDrugs(50).DrugCalnevioCode = "TCY"
        g_ImportFileDrugs(51).DrugResultField = "Ticarcillin-clavulanic acid_Result"
        g_ImportFileDrugs(51).DrugCalnevioCode = "TCC"
        g_ImportFileDrugs(52).DrugResultField = "Tobramycin_Result"
        g_ImportFileDrugs(52).DrugCalnevioCode = "TOB"
        g_ImportFileDrugs(53).DrugResultField = "Trimethoprim-sulfamethoxazole_Result"
        g_ImportFileDrugs(53).DrugCalnevioCode = "SXT"
        ' Entry 54 is the upper bound given to the ReDim; appending a drug means raising that
        ' bound too, otherwise the new index throws an IndexOutOfRangeException.
        g_ImportFileDrugs(54).DrugResultField = "Trimethoprim_Result"
        g_ImportFileDrugs(54).DrugCalnevioCode = "TMP"

    End Sub

    ''' <summary>
    ''' Maps an export whose records carry farm, owner and animal details onto the BacLink fields,
    ''' appends twenty layout-specific fields and describes one long-format drug entry.
    ''' </summary>
    Private Sub GetSilabFields()

        Dim iNumFields As Integer
        ' Must equal the highest offset used below, 20, because the calls fill iNumFields + 1
        ' through iNumFields + 20; with a 40-element array that is indices 40 to 59.
        Dim iNumSpeciesFlds As Integer = 20
        Dim dictData As DictionaryInfo = Nothing
        Dim dictMeaning As DictionaryInfo = Nothing

        ' The base index comes from the array's size at call time, so the new fields always land
        ' directly after whatever entries exist then.
        iNumFields = g_BacLinkFields.Count - 1


        With g_FieldNumber
            'now assign the disk file field names to the BacLink field names
            g_BacLinkFields(.Laboratory).ImportField.LocalFieldName = "TESTING LAB"
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "FARM/OCC. SENDER"
            g_BacLinkFields(.LocationType).ImportField.LocalFieldName = "LOCATION TYPE"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "SUBMISSION NUMBER"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "SAMPLING DATE"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "ORIGINAL MATERIAL"
            ' Both specimen-type fields read the same heading, so one source column feeds two
            ' fields.
            g_BacLinkFields(.SpecimenTypeOriginal).ImportField.LocalFieldName = "ORIGINAL MATERIAL"
            g_BacLinkFields(.AgeCategory).ImportField.LocalFieldName = "AGE CATEGORY"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "SEX"
            g_BacLinkFields(.Age).ImportField.LocalFieldName = "AGE"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "ORGANISM"
        End With

        'now make sure any extra fields are added to the import/export database
        ReDim Preserve g_BacLinkFields(iNumFields + iNumSpeciesFlds)

        ' Each call passes the slot to fill and the array just resized, with the file heading
        ' first among its strings; the literal short names in these calls are all ten characters
        ' or fewer.
        DefineBacLinkField(iNumFields + 1, g_BacLinkFields, "ACCEPTING LAB", "Accepting laboratory", "ACCEPTLAB", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 2, g_BacLinkFields, "TESTING SECTION CODE", "Testing section code", "TSTSECCODE", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 3, g_BacLinkFields, "TESTING SECTION", "Testing section", "TEST_SECT", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 4, g_BacLinkFields, "SAMPLING PURPOSE", "Sampling purpose", "SAMP_PURP", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 5, g_BacLinkFields, "PLAN", "Sampling plan", "SAMP_PLAN", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 6, g_BacLinkFields, "SENDER", "Sample sender", "SAMPSENDER", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 7, g_BacLinkFields, "OWNER", "Owner", "OWNER", "TEXT", 100, "", dictData, dictMeaning, True, True)

        ' Where a shared constant such as VetFields.MarketCategory is passed instead of a literal,
        ' the field name stays the same as wherever else that constant is used.
        DefineBacLinkField(iNumFields + 8, g_BacLinkFields, "MARKET CATEGORY", "Market category", VetFields.MarketCategory, "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 9, g_BacLinkFields, "PRG.UNIT SAMPLE", "Progressive unit sample", "PRG_UNIT", "TEXT", 100, "", dictData, dictMeaning, True, True)

        ' Date fields use type "DATE" with length 8, which matches the eight characters of the
        ' "YYYYMMDD" format string; DATE REPORTED at offset 20 repeats the pattern.
        DefineBacLinkField(iNumFields + 10, g_BacLinkFields, "DATE RECEIVED", "Date received", CommonFields.Specimen.DateReceived, "DATE", 8, "YYYYMMDD", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 11, g_BacLinkFields, "DISTRICT", "District", "DISTRICT", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 12, g_BacLinkFields, "REGION", "Region", "REGION", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 13, g_BacLinkFields, "DIP-TANK", "Dip tank", "DIP_TANK", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 14, g_BacLinkFields, "ORIGINAL SPECIES", "Animal species", VetFields.AnimalSpecies, "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 15, g_BacLinkFields, "BREED", "Breed", "BREED", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 16, g_BacLinkFields, "ANIMAL TYPE", "Animal type", VetFields.AnimalType, "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 17, g_BacLinkFields, "SAMPLE IDENTIFICATION", "Sample identification", "TEMPSAMPID", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 18, g_BacLinkFields, "TEST", "Test name", "TESTNAME", "TEXT", 100, "", dictData, dictMeaning, True, True)

        DefineBacLinkField(iNumFields + 19, g_BacLinkFields, "DISEASE", "Suspected disease", "DIS_SUSP", "TEXT", 100, "", dictData, dictMeaning, True, True)

        ' Offset 20 is the last slot opened by the resize; another field here needs
        ' iNumSpeciesFlds raised by one, or the call indexes past the array's end.
        DefineBacLinkField(iNumFields + 20, g_BacLinkFields, "DATE REPORTED", "Date reported", "DATE_RPRTD", "DATE", 8, "YYYYMMDD", dictData, dictMeaning, True, True)

        'setup up field definitions for drug set
        ReDim g_ImportFileDrugs(1)

        ' The drug array is rebuilt with indices 0 and 1 and only entry 1 is filled. That one
        ' description names the columns holding the drug name, the result and the second result,
        ' instead of one column per drug as in the DHIS2 layout.
        With g_ImportFileDrugs(1)
            .DrugNameField = "ANTIBIOTIC"
            .DrugResultField = "RESULT SENTENCE"
            .DrugQualResultField = "SECOND RESULT SENTENCE"
            ' DrugTestMethod is set to -1 in all three long-format layouts, while the DHIS2
            ' entries leave it unset.
            .DrugTestMethod = -1
        End With
    End Sub

    ''' <summary>
    ''' Maps an export whose headings include facility codes, an HL7 sex code and a country code
    ''' onto the BacLink fields; it adds no extra fields and describes one long-format drug entry.
    ''' </summary>
    Private Sub GetDisaLabFields()

        Dim iNumFields As Integer
        ' With zero extra fields, the ReDim Preserve keeps the same upper bound, and the entries
        ' already present stay as they are.
        Dim iNumSpeciesFlds As Integer = 0
        Dim dictData As DictionaryInfo = Nothing
        Dim dictMeaning As DictionaryInfo = Nothing

        iNumFields = g_BacLinkFields.Count - 1

        With g_FieldNumber
            'now assign the disk file field names to the BacLink field names
            g_BacLinkFields(.Laboratory).ImportField.LocalFieldName = "TestingFacilityCode"
            g_BacLinkFields(.Institution).ImportField.LocalFieldName = "RequestingFacilityCode"
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "LIMSPointOfCareDesc"
            ' The patient number length is set to 20 on both the import and the export side, so
            ' the two widths stay equal for this layout.
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldLength = 20
            g_BacLinkFields(.PatientNumber).ExportField.dbLength = 20
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "EncryptedPatientID"
            g_BacLinkFields(.Age).ImportField.LocalFieldName = "AgeInYears"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "HL7SexCode"
            g_BacLinkFields(.Country).ImportField.LocalFieldName = "CountryCode"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "RequestID"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "SpecimenDateTime"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "LISMSSpecimenDesc"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "ORGANISM"
            ' Organism and OrganismOriginal read the same ORGANISM column, so one heading feeds
            ' both fields.
            g_BacLinkFields(.OrganismOriginal).ImportField.LocalFieldName = "ORGANISM"
            g_BacLinkFields(.TestMethod).ImportField.LocalFieldName = "Methodology"
        End With

        'now make sure any extra fields are added to the import/export database
        ReDim Preserve g_BacLinkFields(iNumFields + iNumSpeciesFlds)


        'setup up field definitions for drug set
        ReDim g_ImportFileDrugs(1)

        ' ASTValue is read into the result field and ASTResult into the qualitative result field,
        ' both taken from the same row as LIMSSubstanceName.
        With g_ImportFileDrugs(1)
            .DrugNameField = "LIMSSubstanceName"
            .DrugResultField = "ASTValue"
            .DrugQualResultField = "ASTResult"
            .DrugTestMethod = -1

        End With
    End Sub

    ''' <summary>
    ''' Maps a French-language export onto the BacLink fields, adds no extra fields and describes
    ''' one long-format drug entry; headings keep their accents and apostrophes exactly as written.
    ''' </summary>
    Private Sub GetLabBookFields()

        Dim iNumFields As Integer
        Dim iNumSpeciesFlds As Integer = 0
        Dim dictData As DictionaryInfo = Nothing
        Dim dictMeaning As DictionaryInfo = Nothing

        iNumFields = g_BacLinkFields.Count - 1

        With g_FieldNumber
            'now assign the disk file field names to the BacLink field names
            g_BacLinkFields(.Laboratory).ImportField.LocalFieldName = "Laboratoire"
            ' Patient and isolate numbers are each widened to 20 on import and export together,
            ' keeping each pair of lengths matched.
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldLength = 20
            g_BacLinkFields(.PatientNumber).ExportField.dbLength = 20
            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "Numéro d'identification"
            g_BacLinkFields(.LocationType).ImportField.LocalFieldName = "Type patient"
            g_BacLinkFields(.FullName).ImportField.LocalFieldName = "Nom et prénom"
            g_BacLinkFields(.DateOfBirth).ImportField.LocalFieldName = "Date de naissance"
            g_BacLinkFields(.Age).ImportField.LocalFieldName = "Age"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "Sexe"
            g_BacLinkFields(.DateAdmission).ImportField.LocalFieldName = "Date d'admission"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "Numéro de prélèvement"
            g_BacLinkFields(.IsolateNumber).ImportField.LocalFieldLength = 20
            g_BacLinkFields(.IsolateNumber).ExportField.dbLength = 20
            g_BacLinkFields(.IsolateNumber).ImportField.LocalFieldName = "Isolate number"
            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Date de prélèvement"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Type de prélèvement"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "Micro-organisme"
            ' As in the other long layouts, the organism and its original value read the same
            ' "Micro-organisme" heading.
            g_BacLinkFields(.OrganismOriginal).ImportField.LocalFieldName = "Micro-organisme"
            g_BacLinkFields(.TestMethod).ImportField.LocalFieldName = "Methode de détermination"
        End With

        'now make sure any extra fields are added to the import/export database
        ReDim Preserve g_BacLinkFields(iNumFields + iNumSpeciesFlds)

        'setup up field definitions for drug set
        ReDim g_ImportFileDrugs(1)

        ' Only entry 1 is filled; its result column is the English heading "Method value", while
        ' the name and second-result columns are French headings, each stored as given.
        With g_ImportFileDrugs(1)
            .DrugNameField = "Nom de l'antibiotique"
            .DrugResultField = "Method value"
            .DrugQualResultField = "Resultat d'antibiotique"
            .DrugTestMethod = -1

        End With
    End Sub

End Module
End Namespace
