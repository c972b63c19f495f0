' Sets up the field and drug layout used when importing an ALIS file into BacLink. The single
' routine first points existing BacLink fields at the column headings of the source file. It then
' grows the shared g_BacLinkFields array by nine extra fields. Finally it rebuilds
' g_ImportFileDrugs so that each antibiotic result column is tied to a drug code and a potency
' text. All of this state lives in module-level globals, so the core BacLink fields must already
' be loaded before this runs, and each call appends nine more fields, so a second call would leave
' two copies of them.
Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports TorroTec
Imports TorroTec.CommonFields

Namespace BacLink
Partial Module modImportRoutines


    ''' <summary>
    ''' Works purely by side effect on the global arrays g_BacLinkFields and g_ImportFileDrugs; it
    ''' reads no file and returns nothing.
    ''' </summary>
    Public Sub GetALIS_Fields()

        ' Both DictionaryInfo values are created once below and handed unchanged to all nine
        ' defineBacLinkField calls, so every added field gets the same startup dictionary
        ' settings.
        Dim defaultStartupDictionary As DictionaryInfo
        Dim defaultStartupEntry As DictionaryInfo

        ' Inside this block each member of g_FieldNumber is used as an index into g_BacLinkFields,
        ' so every line maps one existing BacLink field to the heading text expected in the ALIS
        ' file.
        With g_FieldNumber
            ' Institution is the only field here whose export side is also changed: its database
            ' length becomes 50, while the other fields keep whatever lengths they already had.
            g_BacLinkFields(.Institution).ImportField.LocalFieldName = "Facility"
            g_BacLinkFields(.Institution).ExportField.dbLength = 50

            ' LocalFieldName holds the source column heading, for example "Ward" for the location
            ' field; only the import side of these fields is touched.
            g_BacLinkFields(.Location).ImportField.LocalFieldName = "Ward"

            g_BacLinkFields(.DateAdmission).ImportField.LocalFieldName = "Admission Date"

            g_BacLinkFields(.PatientNumber).ImportField.LocalFieldName = "Patient ID"

            g_BacLinkFields(.FullName).ImportField.LocalFieldName = "Patient Name"

            g_BacLinkFields(.Age).ImportField.LocalFieldName = "Age"
            g_BacLinkFields(.Sex).ImportField.LocalFieldName = "Sex"

            g_BacLinkFields(.SpecimenDate).ImportField.LocalFieldName = "Date Collected"

            g_BacLinkFields(.SpecimenReason).ImportField.LocalFieldName = "Test Purpose"
            g_BacLinkFields(.SpecimenNumber).ImportField.LocalFieldName = "Sample ID"
            g_BacLinkFields(.SpecimenType).ImportField.LocalFieldName = "Specimen Type"
            g_BacLinkFields(.Laboratory).ImportField.LocalFieldName = "Lab ID"
            g_BacLinkFields(.Organism).ImportField.LocalFieldName = "Organism"
            g_BacLinkFields(.Comment).ImportField.LocalFieldName = "Comment"

        End With

        'ADD NEW FIELDS
        defaultStartupDictionary = New DictionaryInfo
        defaultStartupEntry = New DictionaryInfo


        'BACLINK FIELDS
        Dim BacLinkFieldNum As Integer = g_BacLinkFields.Count - 1

        ' g_BacLinkFields.Count - 1 is the current upper bound, so this adds exactly nine slots
        ' while Preserve keeps the existing fields; with 40 fields (bounds 0 to 39) the new upper
        ' bound is 48 and the added fields sit at 40 through 48. The + 0 changes nothing.
        ReDim Preserve g_BacLinkFields(BacLinkFieldNum + 0 + 9)
        ' Arguments run: slot index, target array, two names, database column name, data type,
        ' length, format, the two dictionaries and two flags; District is text up to 100
        ' characters with no format.
        defineBacLinkField(BacLinkFieldNum + 1, g_BacLinkFields, "District", "District", "DISTRICT", "TEXT", 100, "", defaultStartupDictionary, defaultStartupEntry, True, True)
        ' This field and the antibiotics flag below are one character long, so each holds a
        ' single-character answer.
        defineBacLinkField(BacLinkFieldNum + 2, g_BacLinkFields, "Hospitalized for more than 2 days (48 hours) at time of specimen collection?", "Collected >48 hours", "X_HOSP48HR", "TEXT", 1, "", defaultStartupDictionary, defaultStartupEntry, True, True)

        defineBacLinkField(BacLinkFieldNum + 3, g_BacLinkFields, "On Antibiotics", "On antibiotics", "X_ON_ABX", "TEXT", 1, "", defaultStartupDictionary, defaultStartupEntry, True, True)
        ' Days on antibiotics is stored as text three characters wide, which fits counts up to
        ' 999.
        defineBacLinkField(BacLinkFieldNum + 4, g_BacLinkFields, "Days on Antibiotics", "Days on antibiotics", "X_ABX_DAYS", "TEXT", 3, "", defaultStartupDictionary, defaultStartupEntry, True, True)
        defineBacLinkField(BacLinkFieldNum + 5, g_BacLinkFields, "List of Drugs", "List of Drugs", "X_ABX_LIST", "TEXT", 255, "", defaultStartupDictionary, defaultStartupEntry, True, True)
        defineBacLinkField(BacLinkFieldNum + 6, g_BacLinkFields, "Clinical Notes", "Clinical notes", "X_CLINNOTE", "TEXT", 255, "", defaultStartupDictionary, defaultStartupEntry, True, True)
        ' Date fields are declared with type DATE, length 8 and the format "YYYY-MM-DD", the same
        ' combination used for the received date in the last new slot.
        defineBacLinkField(BacLinkFieldNum + 7, g_BacLinkFields, "Verification Date", "Verification date", "X_VER_DATE", "DATE", 8, "YYYY-MM-DD", defaultStartupDictionary, defaultStartupEntry, True, True)
        defineBacLinkField(BacLinkFieldNum + 8, g_BacLinkFields, "Final Comment", "Final comment", "X_FINALCMT", "TEXT", 255, "", defaultStartupDictionary, defaultStartupEntry, True, True)

        ' Unlike the other eight, this field's column name comes from the
        ' CommonFields.Specimen.DateReceived constant instead of a literal. It takes slot
        ' BacLinkFieldNum + 9, which is the new upper bound.
        defineBacLinkField(BacLinkFieldNum + 9, g_BacLinkFields, "Date Recieved", "Date received", CommonFields.Specimen.DateReceived, "DATE", 8, "YYYY-MM-DD", defaultStartupDictionary, defaultStartupEntry, True, True)

        ' ReDim without Preserve discards any earlier drug table and creates 69 fresh elements,
        ' indices 0 to 68; index 0 is never filled here, and the literal indices below run 1 to 36
        ' and 38 to 68.
        ReDim g_ImportFileDrugs(68)

        ' Each entry ties a drug's result-column text (DrugResultField) to a short code in
        ' DrugCalnevioCode and a potency text in DrugCalnevioPotency. The potency strings contain
        ' the micro sign, so the source file must be saved in an encoding that keeps it.
        g_ImportFileDrugs(1).DrugResultField = "Amikacin"
        g_ImportFileDrugs(1).DrugCalnevioCode = "AMK"
        g_ImportFileDrugs(1).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(2).DrugResultField = "Ampicillin"
        g_ImportFileDrugs(2).DrugCalnevioCode = "AMP"
        g_ImportFileDrugs(2).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(3).DrugResultField = "Augmentin (AMC)"
        g_ImportFileDrugs(3).DrugCalnevioCode = "AMC"
        g_ImportFileDrugs(3).DrugCalnevioPotency = "20/10μg"

        g_ImportFileDrugs(4).DrugResultField = "Cefotaxime"
        g_ImportFileDrugs(4).DrugCalnevioCode = "CTX"
        g_ImportFileDrugs(4).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(5).DrugResultField = "Ceftazidime"
        g_ImportFileDrugs(5).DrugCalnevioCode = "CAZ"
        g_ImportFileDrugs(5).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(6).DrugResultField = "Ceftriaxone"
        g_ImportFileDrugs(6).DrugCalnevioCode = "CRO"
        g_ImportFileDrugs(6).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(7).DrugResultField = "Ceftizoxime"
        g_ImportFileDrugs(7).DrugCalnevioCode = "CZX"
        g_ImportFileDrugs(7).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(8).DrugResultField = "Cefuroxime (Oral)"
        g_ImportFileDrugs(8).DrugCalnevioCode = "CXM"
        g_ImportFileDrugs(8).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(9).DrugResultField = "Chloramphenicol"
        g_ImportFileDrugs(9).DrugCalnevioCode = "CHL"
        g_ImportFileDrugs(9).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(10).DrugResultField = "Ciprofloxacin"
        g_ImportFileDrugs(10).DrugCalnevioCode = "CIP"
        g_ImportFileDrugs(10).DrugCalnevioPotency = "5μg"

        g_ImportFileDrugs(11).DrugResultField = "Gentamicin"
        g_ImportFileDrugs(11).DrugCalnevioCode = "GEN"
        g_ImportFileDrugs(11).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(12).DrugResultField = "Imipenem"
        g_ImportFileDrugs(12).DrugCalnevioCode = "IPM"
        g_ImportFileDrugs(12).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(13).DrugResultField = "Meropenem"
        g_ImportFileDrugs(13).DrugCalnevioCode = "MEM"
        g_ImportFileDrugs(13).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(14).DrugResultField = "Nalidixic acid"
        g_ImportFileDrugs(14).DrugCalnevioCode = "NAL"
        g_ImportFileDrugs(14).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(15).DrugResultField = "Piperacillin-tazobactam"
        g_ImportFileDrugs(15).DrugCalnevioCode = "TZP"
        g_ImportFileDrugs(15).DrugCalnevioPotency = "100/10μg"

        g_ImportFileDrugs(16).DrugResultField = "Piperacillin"
        g_ImportFileDrugs(16).DrugCalnevioCode = "PIP"
        g_ImportFileDrugs(16).DrugCalnevioPotency = "100μg"

        g_ImportFileDrugs(17).DrugResultField = "Nitrofurantoin"
        g_ImportFileDrugs(17).DrugCalnevioCode = "NIT"
        g_ImportFileDrugs(17).DrugCalnevioPotency = "300μg"

        g_ImportFileDrugs(18).DrugResultField = "Trimethoprim"
        g_ImportFileDrugs(18).DrugCalnevioCode = "TMP"
        g_ImportFileDrugs(18).DrugCalnevioPotency = "5μg"

        g_ImportFileDrugs(19).DrugResultField = "Amoxycillin"
        g_ImportFileDrugs(19).DrugCalnevioCode = "AMX"
        g_ImportFileDrugs(19).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(20).DrugResultField = "Cefepime"
        g_ImportFileDrugs(20).DrugCalnevioCode = "FEP"
        g_ImportFileDrugs(20).DrugCalnevioPotency = "30μg"

        ' Names are stored exactly as written, so the bracketed code in "Colistin (COL)" is part
        ' of the text.
        g_ImportFileDrugs(21).DrugResultField = "Colistin (COL)"
        g_ImportFileDrugs(21).DrugCalnevioCode = "COL"
        g_ImportFileDrugs(21).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(22).DrugResultField = "Tetracycline"
        g_ImportFileDrugs(22).DrugCalnevioCode = "TCY"
        g_ImportFileDrugs(22).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(23).DrugResultField = "Erythromycin"
        g_ImportFileDrugs(23).DrugCalnevioCode = "ERY"
        g_ImportFileDrugs(23).DrugCalnevioPotency = "15μg"

        g_ImportFileDrugs(24).DrugResultField = "Clindamycin"
        g_ImportFileDrugs(24).DrugCalnevioCode = "CLI"
        g_ImportFileDrugs(24).DrugCalnevioPotency = "2μg"

        g_ImportFileDrugs(25).DrugResultField = "Vancomycin"
        g_ImportFileDrugs(25).DrugCalnevioCode = "VAN"
        g_ImportFileDrugs(25).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(26).DrugResultField = "Linezolid"
        g_ImportFileDrugs(26).DrugCalnevioCode = "LNZ"
        g_ImportFileDrugs(26).DrugCalnevioPotency = "30μg"

        ' Penicillin G potency is given in units rather than micrograms, as is Bacitracin further
        ' down.
        g_ImportFileDrugs(27).DrugResultField = "Penicillin G"
        g_ImportFileDrugs(27).DrugCalnevioCode = "PEN"
        g_ImportFileDrugs(27).DrugCalnevioPotency = "10units"

        g_ImportFileDrugs(28).DrugResultField = "Cefoxitin"
        g_ImportFileDrugs(28).DrugCalnevioCode = "FOX"
        g_ImportFileDrugs(28).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(29).DrugResultField = "Rifampicin"
        g_ImportFileDrugs(29).DrugCalnevioCode = "RIF"
        g_ImportFileDrugs(29).DrugCalnevioPotency = "5μg"

        g_ImportFileDrugs(30).DrugResultField = "Streptomycin"
        g_ImportFileDrugs(30).DrugCalnevioCode = "STR"
        g_ImportFileDrugs(30).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(31).DrugResultField = "Minocycline"
        g_ImportFileDrugs(31).DrugCalnevioCode = "MNO"
        g_ImportFileDrugs(31).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(32).DrugResultField = "Cefixime"
        g_ImportFileDrugs(32).DrugCalnevioCode = "CFM"
        g_ImportFileDrugs(32).DrugCalnevioPotency = "5μg"

        g_ImportFileDrugs(33).DrugResultField = "Spectinomycin"
        g_ImportFileDrugs(33).DrugCalnevioCode = "SPT"
        g_ImportFileDrugs(33).DrugCalnevioPotency = "100μg"

        g_ImportFileDrugs(34).DrugResultField = "Oxacillin"
        g_ImportFileDrugs(34).DrugCalnevioCode = "OXA"
        g_ImportFileDrugs(34).DrugCalnevioPotency = "1μg"

        g_ImportFileDrugs(35).DrugResultField = "Levofloxacin"
        g_ImportFileDrugs(35).DrugCalnevioCode = "LVX"
        g_ImportFileDrugs(35).DrugCalnevioPotency = "5μg"

        g_ImportFileDrugs(36).DrugResultField = "High level Gentamicin"
        g_ImportFileDrugs(36).DrugCalnevioCode = "GEH"
        g_ImportFileDrugs(36).DrugCalnevioPotency = "120μg"

        ' This entry is written at index g_NumCoreExportFields rather than a literal. That global
        ' must hold a value from 0 to 68 when this runs, or the assignment raises an
        ' IndexOutOfRangeException. If it holds any value other than 37, this entry shares a slot
        ' with one of the literal indices and whichever assignment runs later wins.
        g_ImportFileDrugs(g_NumCoreExportFields).DrugResultField = "Netilmicin (NET)"
        g_ImportFileDrugs(g_NumCoreExportFields).DrugCalnevioCode = "NET"
        g_ImportFileDrugs(g_NumCoreExportFields).DrugCalnevioPotency = "30μg"

        ' Visual Basic is case-insensitive, so drugResultField here is the same member as
        ' DrugResultField above.
        g_ImportFileDrugs(38).drugResultField = "Cefoperazone/Sulbactam"
        g_ImportFileDrugs(38).DrugCalnevioCode = "CSL"
        g_ImportFileDrugs(38).DrugCalnevioPotency = "30/15μg"

        g_ImportFileDrugs(39).drugResultField = "Trimethoprim-sulfamethoxazole (SXT)"
        g_ImportFileDrugs(39).DrugCalnevioCode = "SXT"
        g_ImportFileDrugs(39).DrugCalnevioPotency = "1.25/23.75μg"

        g_ImportFileDrugs(40).drugResultField = "Doxycycline (DOX)"
        g_ImportFileDrugs(40).DrugCalnevioCode = "DOX"
        g_ImportFileDrugs(40).DrugCalnevioPotency = "30μg"


        ' The trailing space is kept as part of the stored text, as it also is for "Azithromycin "
        ' and "Fluoxacilline " below.
        g_ImportFileDrugs(41).drugResultField = "Ertapenem "
        g_ImportFileDrugs(41).DrugCalnevioCode = "ETP"
        g_ImportFileDrugs(41).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(42).drugResultField = "Norfloxacin (NOR)"
        g_ImportFileDrugs(42).DrugCalnevioCode = "NOR"
        g_ImportFileDrugs(42).DrugCalnevioPotency = "10μg"

        ' The double space before the bracket is stored as written, here and in the Teicoplanin
        ' entry.
        g_ImportFileDrugs(43).drugResultField = "Tigecycline  (TIG)"
        g_ImportFileDrugs(43).DrugCalnevioCode = "TGC"
        g_ImportFileDrugs(43).DrugCalnevioPotency = "15μg"

        g_ImportFileDrugs(44).drugResultField = "Teicoplanin  (TEC)"
        g_ImportFileDrugs(44).DrugCalnevioCode = "TEC"
        g_ImportFileDrugs(44).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(45).drugResultField = "Tobramycin (TOB)"
        g_ImportFileDrugs(45).DrugCalnevioCode = "TOB"
        g_ImportFileDrugs(45).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(46).drugResultField = "Kanamycin"
        g_ImportFileDrugs(46).DrugCalnevioCode = "KAN"
        g_ImportFileDrugs(46).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(47).drugResultField = "Azithromycin "
        g_ImportFileDrugs(47).DrugCalnevioCode = "AZM"
        g_ImportFileDrugs(47).DrugCalnevioPotency = "15μg"

        g_ImportFileDrugs(48).drugResultField = "Doripenem"
        g_ImportFileDrugs(48).DrugCalnevioCode = "DOR"
        g_ImportFileDrugs(48).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(49).drugResultField = "Aztreonam"
        g_ImportFileDrugs(49).DrugCalnevioCode = "ATM"
        g_ImportFileDrugs(49).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(50).drugResultField = "Cloxacillin"
        g_ImportFileDrugs(50).DrugCalnevioCode = "CLO"
        g_ImportFileDrugs(50).DrugCalnevioPotency = "5μg"

        g_ImportFileDrugs(51).drugResultField = "Metronidazole"
        g_ImportFileDrugs(51).DrugCalnevioCode = "MTR"
        g_ImportFileDrugs(51).DrugCalnevioPotency = "10μg"

        ' No potency is assigned for this entry, nor for Secnidazole at index 58, so their
        ' DrugCalnevioPotency keeps the value it had after the ReDim.
        g_ImportFileDrugs(52).drugResultField = "Fluoxacilline "
        g_ImportFileDrugs(52).DrugCalnevioCode = "FLC"


        g_ImportFileDrugs(53).drugResultField = "Tinidazole"
        g_ImportFileDrugs(53).DrugCalnevioCode = "TIN"
        g_ImportFileDrugs(53).DrugCalnevioPotency = "4μg"

        g_ImportFileDrugs(54).drugResultField = "Ampicillin/Sulbactam"
        g_ImportFileDrugs(54).DrugCalnevioCode = "SAM"
        g_ImportFileDrugs(54).DrugCalnevioPotency = "10/10μg"

        g_ImportFileDrugs(55).drugResultField = "Optochin"
        g_ImportFileDrugs(55).DrugCalnevioCode = "OPT"
        g_ImportFileDrugs(55).DrugCalnevioPotency = "5μg"

        g_ImportFileDrugs(56).drugResultField = "Bacitracin"
        g_ImportFileDrugs(56).DrugCalnevioCode = "BAC"
        g_ImportFileDrugs(56).DrugCalnevioPotency = "10units"

        g_ImportFileDrugs(57).drugResultField = "Sparfloxacin(SPX)"
        g_ImportFileDrugs(57).DrugCalnevioCode = "SPX"
        g_ImportFileDrugs(57).DrugCalnevioPotency = "5μg"

        g_ImportFileDrugs(58).drugResultField = "Secnidazole"
        g_ImportFileDrugs(58).DrugCalnevioCode = "SEC"

        g_ImportFileDrugs(59).drugResultField = "Cefprozil"
        g_ImportFileDrugs(59).DrugCalnevioCode = "CPR"
        g_ImportFileDrugs(59).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(60).drugResultField = "Cefpodoxime"
        g_ImportFileDrugs(60).DrugCalnevioCode = "CPD"
        g_ImportFileDrugs(60).DrugCalnevioPotency = "10μg"

        g_ImportFileDrugs(61).drugResultField = "Cefotetan"
        g_ImportFileDrugs(61).DrugCalnevioCode = "CTT"
        g_ImportFileDrugs(61).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(62).drugResultField = "Ticarcillin/Clavulanic acid"
        g_ImportFileDrugs(62).DrugCalnevioCode = "TCC"
        ' Combination potencies are plain text such as "75/10-15μg"; nothing here parses or checks
        ' them.
        g_ImportFileDrugs(62).DrugCalnevioPotency = "75/10-15μg"

        g_ImportFileDrugs(63).drugResultField = "Ceftaroline"
        g_ImportFileDrugs(63).DrugCalnevioCode = "CPT"
        g_ImportFileDrugs(63).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(64).drugResultField = "Cefazolin"
        g_ImportFileDrugs(64).DrugCalnevioCode = "CZO"
        g_ImportFileDrugs(64).DrugCalnevioPotency = "30μg"

        g_ImportFileDrugs(65).drugResultField = "Clarithromycin"
        g_ImportFileDrugs(65).DrugCalnevioCode = "CLR"
        g_ImportFileDrugs(65).DrugCalnevioPotency = "15μg"

        g_ImportFileDrugs(66).DrugResultField = "Lefamulin"
        g_ImportFileDrugs(66).DrugCalnevioCode = "LMU"
        g_ImportFileDrugs(66).DrugCalnevioPotency = "20μg"

        g_ImportFileDrugs(67).DrugResultField = "Ceftazidime-avibactam"
        g_ImportFileDrugs(67).DrugCalnevioCode = "CZA"
        g_ImportFileDrugs(67).DrugCalnevioPotency = "30/20μg"

        ' Moxifloxacin fills index 68, the upper bound set by the ReDim above, so adding another
        ' drug means raising that bound first.
        g_ImportFileDrugs(68).DrugResultField = "Moxifloxacin"
        g_ImportFileDrugs(68).DrugCalnevioCode = "MFX"
        g_ImportFileDrugs(68).DrugCalnevioPotency = "5μg"
    End Sub


End Module
End Namespace
