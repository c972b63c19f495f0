/*
 * Sets up three import layouts by rewriting the shared field table Globals.BacLinkFields and, for
 * two of them, the drug table Globals.ImportFileDrugs. Each preset finds standard fields through
 * the index table Globals.FieldNumber and renames their local headers. ALIS and PrilaLia then grow
 * the field array with Array.Resize and fill the new tail slots through
 * modDatabaseRoutines.DefineBacLinkField. The field array must already hold the standard fields
 * before a preset runs, and each call appends after whatever length it finds, so running ALIS
 * twice adds 18 fields. ALIS replaces the drug table with 68 named columns, PrilaLia replaces it
 * with a one-slot table, and SirScan leaves it untouched.
 */
using System;
using TorroTec;

namespace BacLink
{
    static partial class ImportRoutines
    {
        /// <summary>Number of core export fields; the ALIS preset puts Netilmicin in this drug slot.</summary>
        private const int g_NumCoreExportFields = 37;

        /// <summary>
        /// Format presets that only the VB module held (GetALIS_Fields, GetPrilaLia_Fields,
        /// GetSirScanFields), as the C# presets beside them.
        /// </summary>
        private partial class FileFormatDefaultConfigurations
        {
            /// <summary>
            /// ALIS export: renames the standard columns, appends nine ALIS fields and sets the 68
            /// antibiotic result columns with their drug codes and disk potencies.
            /// </summary>
            public static void ALIS()
            {
                // Both locals are assigned before the first DefineBacLinkField call. C# requires
                // this because they are passed by ref.
                DictionaryInfo defaultStartupDictionary;
                DictionaryInfo defaultStartupEntry;

                // Only the header names, plus one export length, change here. Fields not listed keep their
                // existing settings.
                Type_StandardFields a = Globals.FieldNumber;
                // Each assignment replaces the local name on the import side of a standard field,
                // found through the slot indexes in a, so the ALIS header text is tied to that
                // standard slot.
                Globals.BacLinkFields[a.Institution].ImportField.LocalFieldName = "Facility";
                // The export column for the institution is widened to 50 characters.
                Globals.BacLinkFields[a.Institution].ExportField.dbLength = 50;

                // The ALIS ward column feeds the standard location field.
                Globals.BacLinkFields[a.Location].ImportField.LocalFieldName = "Ward";

                // The admission date gets its own header, separate from the specimen date and the
                // appended received date.
                Globals.BacLinkFields[a.DateAdmission].ImportField.LocalFieldName = "Admission Date";

                // The patient identifier column maps onto the standard patient number slot.
                Globals.BacLinkFields[a.PatientNumber].ImportField.LocalFieldName = "Patient ID";

                // ALIS supplies one combined name column, so only the full-name field is renamed
                // and the separate first and last name fields keep their current settings.
                Globals.BacLinkFields[a.FullName].ImportField.LocalFieldName = "Patient Name";

                // Here the header text matches the field's meaning word for word. It is still
                // assigned, so the result does not depend on the name the field held before this
                // call.
                Globals.BacLinkFields[a.Age].ImportField.LocalFieldName = "Age";
                // Sex is set in the same way as Age, with a header equal to the plain field
                // meaning.
                Globals.BacLinkFields[a.Sex].ImportField.LocalFieldName = "Sex";

                // "Date Collected" goes to the specimen date. The appended "Date Recieved" column
                // later goes to the standard received-date field, so the two dates never share a
                // slot.
                Globals.BacLinkFields[a.SpecimenDate].ImportField.LocalFieldName = "Date Collected";

                // The ALIS test purpose column is read as the specimen reason.
                Globals.BacLinkFields[a.SpecimenReason].ImportField.LocalFieldName = "Test Purpose";
                // The sample identifier fills the specimen number slot, not the isolate number,
                // which this preset leaves unchanged.
                Globals.BacLinkFields[a.SpecimenNumber].ImportField.LocalFieldName = "Sample ID";
                // Specimen type keeps a header close to its standard meaning.
                Globals.BacLinkFields[a.SpecimenType].ImportField.LocalFieldName = "Specimen Type";
                // The laboratory field takes the ALIS lab identifier column.
                Globals.BacLinkFields[a.Laboratory].ImportField.LocalFieldName = "Lab ID";
                // The organism header is set explicitly, like Age and Sex, so that an earlier
                // preset's name does not remain.
                Globals.BacLinkFields[a.Organism].ImportField.LocalFieldName = "Organism";
                // The standard comment field holds only this column. Clinical Notes and Final
                // Comment are appended as separate fields below.
                Globals.BacLinkFields[a.Comment].ImportField.LocalFieldName = "Comment";


                //ADD NEW FIELDS
                defaultStartupDictionary = new DictionaryInfo();
                // The same two instances are passed to all nine field definitions below.
                defaultStartupEntry = new DictionaryInfo();


                //BACLINK FIELDS
                int BacLinkFieldNum = Globals.BacLinkFields.Length - 1;

                // Preserve keeps the standard fields and the headers set above. For example, with 60
                // existing elements (0 to 59), BacLinkFieldNum is 59 and the array grows to 0 to 68. The
                // new fields then go into slots 60 to 68.
                Array.Resize(ref Globals.BacLinkFields, BacLinkFieldNum + 0 + 9 + 1);
                // Arguments run in order: slot index, field array, two name strings, database
                // column name, type, length, format string, the two shared DictionaryInfo objects,
                // and two flags. District is the first appended slot, BacLinkFieldNum + 1, and
                // allows 100 characters.
                modDatabaseRoutines.DefineBacLinkField(BacLinkFieldNum + 1, ref Globals.BacLinkFields, "District", "District", "DISTRICT", "TEXT", 100, "", ref defaultStartupDictionary, ref defaultStartupEntry, true, true);
                // A length of 1 holds a single-character answer. The long prompt text is the display
                // label, not the database name.
                modDatabaseRoutines.DefineBacLinkField(BacLinkFieldNum + 2, ref Globals.BacLinkFields, "Hospitalized for more than 2 days (48 hours) at time of specimen collection?", "Collected >48 hours", "X_HOSP48HR", "TEXT", 1, "", ref defaultStartupDictionary, ref defaultStartupEntry, true, true);

                // Like the 48-hour question, this answer is stored as one character of text.
                modDatabaseRoutines.DefineBacLinkField(BacLinkFieldNum + 3, ref Globals.BacLinkFields, "On Antibiotics", "On antibiotics", "X_ON_ABX", "TEXT", 1, "", ref defaultStartupDictionary, ref defaultStartupEntry, true, true);
                // The day count is stored as text limited to 3 characters.
                modDatabaseRoutines.DefineBacLinkField(BacLinkFieldNum + 4, ref Globals.BacLinkFields, "Days on Antibiotics", "Days on antibiotics", "X_ABX_DAYS", "TEXT", 3, "", ref defaultStartupDictionary, ref defaultStartupEntry, true, true);
                // The drug list is a single free-text field capped at 255 characters, not a set of
                // drug columns, so it does not touch ImportFileDrugs.
                modDatabaseRoutines.DefineBacLinkField(BacLinkFieldNum + 5, ref Globals.BacLinkFields, "List of Drugs", "List of Drugs", "X_ABX_LIST", "TEXT", 255, "", ref defaultStartupDictionary, ref defaultStartupEntry, true, true);
                // Clinical notes use the same 255-character text limit as the drug list and the
                // final comment.
                modDatabaseRoutines.DefineBacLinkField(BacLinkFieldNum + 6, ref Globals.BacLinkFields, "Clinical Notes", "Clinical notes", "X_CLINNOTE", "TEXT", 255, "", ref defaultStartupDictionary, ref defaultStartupEntry, true, true);
                // Both date fields are defined with type DATE and the format string YYYY-MM-DD.
                modDatabaseRoutines.DefineBacLinkField(BacLinkFieldNum + 7, ref Globals.BacLinkFields, "Verification Date", "Verification date", "X_VER_DATE", "DATE", 8, "YYYY-MM-DD", ref defaultStartupDictionary, ref defaultStartupEntry, true, true);
                // Slot BacLinkFieldNum + 8 holds the final comment, leaving the ninth and last new
                // slot for the received date.
                modDatabaseRoutines.DefineBacLinkField(BacLinkFieldNum + 8, ref Globals.BacLinkFields, "Final Comment", "Final comment", "X_FINALCMT", "TEXT", 255, "", ref defaultStartupDictionary, ref defaultStartupEntry, true, true);

                // The database name comes from the library's standard specimen field constant instead of
                // an X_ name. This makes the column land in the standard received-date field. The label
                // spelling is kept as it stands.
                modDatabaseRoutines.DefineBacLinkField(BacLinkFieldNum + 9, ref Globals.BacLinkFields, "Date Recieved", "Date received", CommonFields.Specimen.DateReceived, "DATE", 8, "YYYY-MM-DD", ref defaultStartupDictionary, ref defaultStartupEntry, true, true);

                // This ReDim has no Preserve, so any earlier drug table is discarded and every slot starts
                // empty. The bound must be raised before another drug is appended past 68. Slot 0 is never
                // filled here.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[68 + 1];

                // Each entry pairs the export's result column name with a drug code and a disk potency.
                // The column name text is kept exactly as written.
                Globals.ImportFileDrugs[1].DrugResultField = "Amikacin";
                // Code and potency are plain strings. Nothing in this method checks them against
                // any drug list, so the text entered here is used unchanged.
                Globals.ImportFileDrugs[1].DrugCalnevioCode = "AMK";
                // The unit is part of the potency string, so "30μg" is one text value rather than
                // a number with a separate unit.
                Globals.ImportFileDrugs[1].DrugCalnevioPotency = "30μg";

                // Entry numbers are fixed array indexes, not a running counter. Inserting a drug
                // in the middle means renumbering every later entry by hand.
                Globals.ImportFileDrugs[2].DrugResultField = "Ampicillin";
                // Ampicillin on its own (AMP) is separate from the ampicillin/sulbactam
                // combination at entry 54 (SAM).
                Globals.ImportFileDrugs[2].DrugCalnevioCode = "AMP";
                // Ampicillin takes a 10μg potency, unlike the 30μg used by most entries.
                Globals.ImportFileDrugs[2].DrugCalnevioPotency = "10μg";

                // The column name carries the short code in brackets, while the code field holds
                // AMC on its own.
                Globals.ImportFileDrugs[3].DrugResultField = "Augmentin (AMC)";
                // The code is taken from the bracketed part of the column name.
                Globals.ImportFileDrugs[3].DrugCalnevioCode = "AMC";
                Globals.ImportFileDrugs[3].DrugCalnevioPotency = "20/10μg";

                // Entries 4 to 8 are all cephalosporins at 30μg, each with its own code.
                Globals.ImportFileDrugs[4].DrugResultField = "Cefotaxime";
                Globals.ImportFileDrugs[4].DrugCalnevioCode = "CTX";
                Globals.ImportFileDrugs[4].DrugCalnevioPotency = "30μg";

                // Ceftazidime alone (CAZ) and ceftazidime-avibactam at entry 67 (CZA) are distinct
                // columns.
                Globals.ImportFileDrugs[5].DrugResultField = "Ceftazidime";
                Globals.ImportFileDrugs[5].DrugCalnevioCode = "CAZ";
                Globals.ImportFileDrugs[5].DrugCalnevioPotency = "30μg";

                Globals.ImportFileDrugs[6].DrugResultField = "Ceftriaxone";
                Globals.ImportFileDrugs[6].DrugCalnevioCode = "CRO";
                Globals.ImportFileDrugs[6].DrugCalnevioPotency = "30μg";

                Globals.ImportFileDrugs[7].DrugResultField = "Ceftizoxime";
                Globals.ImportFileDrugs[7].DrugCalnevioCode = "CZX";
                Globals.ImportFileDrugs[7].DrugCalnevioPotency = "30μg";

                // The route text "(Oral)" is part of the column name only. The code stays CXM.
                Globals.ImportFileDrugs[8].DrugResultField = "Cefuroxime (Oral)";
                Globals.ImportFileDrugs[8].DrugCalnevioCode = "CXM";
                Globals.ImportFileDrugs[8].DrugCalnevioPotency = "30μg";

                Globals.ImportFileDrugs[9].DrugResultField = "Chloramphenicol";
                Globals.ImportFileDrugs[9].DrugCalnevioCode = "CHL";
                Globals.ImportFileDrugs[9].DrugCalnevioPotency = "30μg";

                // Ciprofloxacin is one of several entries at 5μg, alongside trimethoprim,
                // rifampicin, levofloxacin and moxifloxacin.
                Globals.ImportFileDrugs[10].DrugResultField = "Ciprofloxacin";
                Globals.ImportFileDrugs[10].DrugCalnevioCode = "CIP";
                Globals.ImportFileDrugs[10].DrugCalnevioPotency = "5μg";

                // Standard gentamicin is entry 11 (GEN). The high-level variant at entry 36 is a
                // different column with its own code.
                Globals.ImportFileDrugs[11].DrugResultField = "Gentamicin";
                Globals.ImportFileDrugs[11].DrugCalnevioCode = "GEN";
                Globals.ImportFileDrugs[11].DrugCalnevioPotency = "10μg";

                // Imipenem and meropenem, at 12 and 13, share a 10μg potency but keep separate
                // codes.
                Globals.ImportFileDrugs[12].DrugResultField = "Imipenem";
                Globals.ImportFileDrugs[12].DrugCalnevioCode = "IPM";
                Globals.ImportFileDrugs[12].DrugCalnevioPotency = "10μg";

                Globals.ImportFileDrugs[13].DrugResultField = "Meropenem";
                Globals.ImportFileDrugs[13].DrugCalnevioCode = "MEM";
                Globals.ImportFileDrugs[13].DrugCalnevioPotency = "10μg";

                // Nalidixic acid at 30μg sits among the quinolones without a bracketed code in its
                // name.
                Globals.ImportFileDrugs[14].DrugResultField = "Nalidixic acid";
                Globals.ImportFileDrugs[14].DrugCalnevioCode = "NAL";
                Globals.ImportFileDrugs[14].DrugCalnevioPotency = "30μg";

                // Entries 15 and 16 are separate columns with codes TZP and PIP. The longer name
                // is not a variant spelling of the shorter one.
                Globals.ImportFileDrugs[15].DrugResultField = "Piperacillin-tazobactam";
                Globals.ImportFileDrugs[15].DrugCalnevioCode = "TZP";
                Globals.ImportFileDrugs[15].DrugCalnevioPotency = "100/10μg";

                // Piperacillin alone takes 100μg, the same figure as the piperacillin part of
                // entry 15.
                Globals.ImportFileDrugs[16].DrugResultField = "Piperacillin";
                Globals.ImportFileDrugs[16].DrugCalnevioCode = "PIP";
                Globals.ImportFileDrugs[16].DrugCalnevioPotency = "100μg";

                // Nitrofurantoin has the highest single-drug potency in the table, 300μg.
                Globals.ImportFileDrugs[17].DrugResultField = "Nitrofurantoin";
                Globals.ImportFileDrugs[17].DrugCalnevioCode = "NIT";
                Globals.ImportFileDrugs[17].DrugCalnevioPotency = "300μg";

                // Trimethoprim alone (TMP) differs from the trimethoprim-sulfamethoxazole
                // combination at entry 39 (SXT).
                Globals.ImportFileDrugs[18].DrugResultField = "Trimethoprim";
                Globals.ImportFileDrugs[18].DrugCalnevioCode = "TMP";
                Globals.ImportFileDrugs[18].DrugCalnevioPotency = "5μg";

                // The column name keeps the spelling "Amoxycillin", while the code is AMX.
                Globals.ImportFileDrugs[19].DrugResultField = "Amoxycillin";
                Globals.ImportFileDrugs[19].DrugCalnevioCode = "AMX";
                Globals.ImportFileDrugs[19].DrugCalnevioPotency = "30μg";

                // Cefepime is another 30μg cephalosporin entry, coded FEP.
                Globals.ImportFileDrugs[20].DrugResultField = "Cefepime";
                Globals.ImportFileDrugs[20].DrugCalnevioCode = "FEP";
                Globals.ImportFileDrugs[20].DrugCalnevioPotency = "30μg";

                // The bracketed code in the column name matches the code field, COL.
                Globals.ImportFileDrugs[21].DrugResultField = "Colistin (COL)";
                Globals.ImportFileDrugs[21].DrugCalnevioCode = "COL";
                Globals.ImportFileDrugs[21].DrugCalnevioPotency = "10μg";

                // Tetracycline, minocycline and doxycycline sit at entries 22, 31 and 40, each at
                // 30μg.
                Globals.ImportFileDrugs[22].DrugResultField = "Tetracycline";
                Globals.ImportFileDrugs[22].DrugCalnevioCode = "TCY";
                Globals.ImportFileDrugs[22].DrugCalnevioPotency = "30μg";

                // Erythromycin (ERY) and azithromycin at entry 47 (AZM) both use 15μg.
                Globals.ImportFileDrugs[23].DrugResultField = "Erythromycin";
                Globals.ImportFileDrugs[23].DrugCalnevioCode = "ERY";
                Globals.ImportFileDrugs[23].DrugCalnevioPotency = "15μg";

                // Clindamycin has the smallest potency among the early entries, 2μg.
                Globals.ImportFileDrugs[24].DrugResultField = "Clindamycin";
                Globals.ImportFileDrugs[24].DrugCalnevioCode = "CLI";
                Globals.ImportFileDrugs[24].DrugCalnevioPotency = "2μg";

                // Vancomycin at 25 and teicoplanin at 44 are separate columns with separate codes.
                Globals.ImportFileDrugs[25].DrugResultField = "Vancomycin";
                Globals.ImportFileDrugs[25].DrugCalnevioCode = "VAN";
                Globals.ImportFileDrugs[25].DrugCalnevioPotency = "30μg";

                // Linezolid uses 30μg, like most entries.
                Globals.ImportFileDrugs[26].DrugResultField = "Linezolid";
                Globals.ImportFileDrugs[26].DrugCalnevioCode = "LNZ";
                Globals.ImportFileDrugs[26].DrugCalnevioPotency = "30μg";

                // Penicillin G uses the code PEN. Its potency string differs in unit from its
                // neighbours.
                Globals.ImportFileDrugs[27].DrugResultField = "Penicillin G";
                Globals.ImportFileDrugs[27].DrugCalnevioCode = "PEN";
                // This potency is given in units rather than micrograms.
                Globals.ImportFileDrugs[27].DrugCalnevioPotency = "10units";

                // Cefoxitin, coded FOX, is a 30μg entry.
                Globals.ImportFileDrugs[28].DrugResultField = "Cefoxitin";
                Globals.ImportFileDrugs[28].DrugCalnevioCode = "FOX";
                Globals.ImportFileDrugs[28].DrugCalnevioPotency = "30μg";

                // Rifampicin is a 5μg entry coded RIF.
                Globals.ImportFileDrugs[29].DrugResultField = "Rifampicin";
                Globals.ImportFileDrugs[29].DrugCalnevioCode = "RIF";
                Globals.ImportFileDrugs[29].DrugCalnevioPotency = "5μg";

                // Streptomycin, coded STR, takes 10μg.
                Globals.ImportFileDrugs[30].DrugResultField = "Streptomycin";
                Globals.ImportFileDrugs[30].DrugCalnevioCode = "STR";
                Globals.ImportFileDrugs[30].DrugCalnevioPotency = "10μg";

                // Minocycline, coded MNO, takes 30μg.
                Globals.ImportFileDrugs[31].DrugResultField = "Minocycline";
                Globals.ImportFileDrugs[31].DrugCalnevioCode = "MNO";
                Globals.ImportFileDrugs[31].DrugCalnevioPotency = "30μg";

                // Cefixime is coded CFM and uses 5μg.
                Globals.ImportFileDrugs[32].DrugResultField = "Cefixime";
                Globals.ImportFileDrugs[32].DrugCalnevioCode = "CFM";
                Globals.ImportFileDrugs[32].DrugCalnevioPotency = "5μg";

                // Spectinomycin, coded SPT, is one of the 100μg entries.
                Globals.ImportFileDrugs[33].DrugResultField = "Spectinomycin";
                Globals.ImportFileDrugs[33].DrugCalnevioCode = "SPT";
                Globals.ImportFileDrugs[33].DrugCalnevioPotency = "100μg";

                // Oxacillin has the lowest potency in the table, 1μg.
                Globals.ImportFileDrugs[34].DrugResultField = "Oxacillin";
                Globals.ImportFileDrugs[34].DrugCalnevioCode = "OXA";
                Globals.ImportFileDrugs[34].DrugCalnevioPotency = "1μg";

                // Levofloxacin, coded LVX, is a 5μg entry.
                Globals.ImportFileDrugs[35].DrugResultField = "Levofloxacin";
                Globals.ImportFileDrugs[35].DrugCalnevioCode = "LVX";
                Globals.ImportFileDrugs[35].DrugCalnevioPotency = "5μg";

                // "High level Gentamicin" is a separate column from entry 11. Its code is GEH and
                // its potency is 120μg.
                Globals.ImportFileDrugs[36].DrugResultField = "High level Gentamicin";
                Globals.ImportFileDrugs[36].DrugCalnevioCode = "GEH";
                Globals.ImportFileDrugs[36].DrugCalnevioPotency = "120μg";

                // This uses the constant, whose value 37 places Netilmicin directly after entry 36.
                Globals.ImportFileDrugs[g_NumCoreExportFields].DrugResultField = "Netilmicin (NET)";
                // If g_NumCoreExportFields changes, these three lines write to a different slot.
                // That could overwrite another numbered entry or leave slot 37 empty.
                Globals.ImportFileDrugs[g_NumCoreExportFields].DrugCalnevioCode = "NET";
                Globals.ImportFileDrugs[g_NumCoreExportFields].DrugCalnevioPotency = "30μg";

                // Visual Basic is case-insensitive, so drugResultField refers to the same member as
                // DrugResultField.
                Globals.ImportFileDrugs[38].DrugResultField = "Cefoperazone/Sulbactam";
                // The slash belongs to the column name text. Only the code CSL identifies the
                // pair.
                Globals.ImportFileDrugs[38].DrugCalnevioCode = "CSL";
                Globals.ImportFileDrugs[38].DrugCalnevioPotency = "30/15μg";

                // The long combination name holds the code SXT in brackets, which matches the code
                // field.
                Globals.ImportFileDrugs[39].DrugResultField = "Trimethoprim-sulfamethoxazole (SXT)";
                Globals.ImportFileDrugs[39].DrugCalnevioCode = "SXT";
                // Combination potencies list both components separated by a slash.
                Globals.ImportFileDrugs[39].DrugCalnevioPotency = "1.25/23.75μg";

                // Doxycycline follows the "Name (CODE)" pattern with DOX.
                Globals.ImportFileDrugs[40].DrugResultField = "Doxycycline (DOX)";
                Globals.ImportFileDrugs[40].DrugCalnevioCode = "DOX";
                Globals.ImportFileDrugs[40].DrugCalnevioPotency = "30μg";


                // The trailing space is part of the stored column name.
                Globals.ImportFileDrugs[41].DrugResultField = "Ertapenem ";
                // Apart from the trailing space in the column name above, the code ETP and the
                // 10μg potency follow the usual pattern.
                Globals.ImportFileDrugs[41].DrugCalnevioCode = "ETP";
                Globals.ImportFileDrugs[41].DrugCalnevioPotency = "10μg";

                // Norfloxacin uses the "Name (CODE)" pattern with a single space.
                Globals.ImportFileDrugs[42].DrugResultField = "Norfloxacin (NOR)";
                Globals.ImportFileDrugs[42].DrugCalnevioCode = "NOR";
                Globals.ImportFileDrugs[42].DrugCalnevioPotency = "10μg";

                // The double space before the bracket is part of the stored column name.
                Globals.ImportFileDrugs[43].DrugResultField = "Tigecycline  (TIG)";
                // The code field is set independently of the bracketed text in the column name.
                Globals.ImportFileDrugs[43].DrugCalnevioCode = "TGC";
                Globals.ImportFileDrugs[43].DrugCalnevioPotency = "15μg";

                // The same double space before the bracket appears in this column name too.
                Globals.ImportFileDrugs[44].DrugResultField = "Teicoplanin  (TEC)";
                Globals.ImportFileDrugs[44].DrugCalnevioCode = "TEC";
                Globals.ImportFileDrugs[44].DrugCalnevioPotency = "30μg";

                // Tobramycin returns to a single space before the bracketed code.
                Globals.ImportFileDrugs[45].DrugResultField = "Tobramycin (TOB)";
                Globals.ImportFileDrugs[45].DrugCalnevioCode = "TOB";
                Globals.ImportFileDrugs[45].DrugCalnevioPotency = "10μg";

                // Kanamycin is another 30μg aminoglycoside entry, coded KAN.
                Globals.ImportFileDrugs[46].DrugResultField = "Kanamycin";
                Globals.ImportFileDrugs[46].DrugCalnevioCode = "KAN";
                Globals.ImportFileDrugs[46].DrugCalnevioPotency = "30μg";

                // This column name also ends with a trailing space, which is kept as part of the
                // stored text.
                Globals.ImportFileDrugs[47].DrugResultField = "Azithromycin ";
                Globals.ImportFileDrugs[47].DrugCalnevioCode = "AZM";
                Globals.ImportFileDrugs[47].DrugCalnevioPotency = "15μg";

                // Doripenem joins imipenem, meropenem and ertapenem at 10μg.
                Globals.ImportFileDrugs[48].DrugResultField = "Doripenem";
                Globals.ImportFileDrugs[48].DrugCalnevioCode = "DOR";
                Globals.ImportFileDrugs[48].DrugCalnevioPotency = "10μg";

                // Aztreonam, coded ATM, is a 30μg entry.
                Globals.ImportFileDrugs[49].DrugResultField = "Aztreonam";
                Globals.ImportFileDrugs[49].DrugCalnevioCode = "ATM";
                Globals.ImportFileDrugs[49].DrugCalnevioPotency = "30μg";

                // Cloxacillin, coded CLO, takes 5μg.
                Globals.ImportFileDrugs[50].DrugResultField = "Cloxacillin";
                Globals.ImportFileDrugs[50].DrugCalnevioCode = "CLO";
                Globals.ImportFileDrugs[50].DrugCalnevioPotency = "5μg";

                // Metronidazole, coded MTR, is a 10μg entry.
                Globals.ImportFileDrugs[51].DrugResultField = "Metronidazole";
                Globals.ImportFileDrugs[51].DrugCalnevioCode = "MTR";
                Globals.ImportFileDrugs[51].DrugCalnevioPotency = "10μg";

                // This column name ends with a trailing space as well, so the exact text is
                // "Fluoxacilline " with the space.
                Globals.ImportFileDrugs[52].DrugResultField = "Fluoxacilline ";
                // The code for this entry is FLC.
                Globals.ImportFileDrugs[52].DrugCalnevioCode = "FLC";


                // Tinidazole uses a 4μg potency, the only entry at that figure.
                Globals.ImportFileDrugs[53].DrugResultField = "Tinidazole";
                Globals.ImportFileDrugs[53].DrugCalnevioCode = "TIN";
                Globals.ImportFileDrugs[53].DrugCalnevioPotency = "4μg";

                // The combination name uses a slash, and its code is SAM.
                Globals.ImportFileDrugs[54].DrugResultField = "Ampicillin/Sulbactam";
                Globals.ImportFileDrugs[54].DrugCalnevioCode = "SAM";
                Globals.ImportFileDrugs[54].DrugCalnevioPotency = "10/10μg";

                // Optochin, coded OPT, is a 5μg entry.
                Globals.ImportFileDrugs[55].DrugResultField = "Optochin";
                Globals.ImportFileDrugs[55].DrugCalnevioCode = "OPT";
                Globals.ImportFileDrugs[55].DrugCalnevioPotency = "5μg";

                // Bacitracin, coded BAC, is the second entry whose potency is counted in units.
                Globals.ImportFileDrugs[56].DrugResultField = "Bacitracin";
                Globals.ImportFileDrugs[56].DrugCalnevioCode = "BAC";
                // Like penicillin G at 27, this potency is in units, "10units", with no space.
                Globals.ImportFileDrugs[56].DrugCalnevioPotency = "10units";

                // This name has no space before the bracket, unlike the other "Name (CODE)"
                // entries, and is stored exactly as written.
                Globals.ImportFileDrugs[57].DrugResultField = "Sparfloxacin(SPX)";
                Globals.ImportFileDrugs[57].DrugCalnevioCode = "SPX";
                Globals.ImportFileDrugs[57].DrugCalnevioPotency = "5μg";

                Globals.ImportFileDrugs[58].DrugResultField = "Secnidazole";
                Globals.ImportFileDrugs[58].DrugCalnevioCode = "SEC";

                // Cefprozil, coded CPR, takes 30μg.
                Globals.ImportFileDrugs[59].DrugResultField = "Cefprozil";
                Globals.ImportFileDrugs[59].DrugCalnevioCode = "CPR";
                Globals.ImportFileDrugs[59].DrugCalnevioPotency = "30μg";

                // Cefpodoxime, coded CPD, takes 10μg.
                Globals.ImportFileDrugs[60].DrugResultField = "Cefpodoxime";
                Globals.ImportFileDrugs[60].DrugCalnevioCode = "CPD";
                Globals.ImportFileDrugs[60].DrugCalnevioPotency = "10μg";

                // Cefotetan, coded CTT, takes 30μg.
                Globals.ImportFileDrugs[61].DrugResultField = "Cefotetan";
                Globals.ImportFileDrugs[61].DrugCalnevioCode = "CTT";
                Globals.ImportFileDrugs[61].DrugCalnevioPotency = "30μg";

                // The slash is part of the column name. The code TCC identifies the combination.
                Globals.ImportFileDrugs[62].DrugResultField = "Ticarcillin/Clavulanic acid";
                Globals.ImportFileDrugs[62].DrugCalnevioCode = "TCC";
                // The potency text, including its range, is stored exactly as written.
                Globals.ImportFileDrugs[62].DrugCalnevioPotency = "75/10-15μg";

                // Ceftaroline is coded CPT with a 30μg potency.
                Globals.ImportFileDrugs[63].DrugResultField = "Ceftaroline";
                Globals.ImportFileDrugs[63].DrugCalnevioCode = "CPT";
                Globals.ImportFileDrugs[63].DrugCalnevioPotency = "30μg";

                // Cefazolin is coded CZO with a 30μg potency.
                Globals.ImportFileDrugs[64].DrugResultField = "Cefazolin";
                Globals.ImportFileDrugs[64].DrugCalnevioCode = "CZO";
                Globals.ImportFileDrugs[64].DrugCalnevioPotency = "30μg";

                // Clarithromycin is coded CLR with a 15μg potency.
                Globals.ImportFileDrugs[65].DrugResultField = "Clarithromycin";
                Globals.ImportFileDrugs[65].DrugCalnevioCode = "CLR";
                Globals.ImportFileDrugs[65].DrugCalnevioPotency = "15μg";

                // Lefamulin is coded LMU and takes 20μg, the only entry at that figure.
                Globals.ImportFileDrugs[66].DrugResultField = "Lefamulin";
                Globals.ImportFileDrugs[66].DrugCalnevioCode = "LMU";
                Globals.ImportFileDrugs[66].DrugCalnevioPotency = "20μg";

                // A hyphen joins this combination name, and its potency lists both parts, 30/20μg.
                Globals.ImportFileDrugs[67].DrugResultField = "Ceftazidime-avibactam";
                Globals.ImportFileDrugs[67].DrugCalnevioCode = "CZA";
                Globals.ImportFileDrugs[67].DrugCalnevioPotency = "30/20μg";

                // Entry 68 is the last slot of the array created above.
                Globals.ImportFileDrugs[68].DrugResultField = "Moxifloxacin";
                Globals.ImportFileDrugs[68].DrugCalnevioCode = "MFX";
                Globals.ImportFileDrugs[68].DrugCalnevioPotency = "5μg";
            }

            /// <summary>
            /// PrilaLia (veterinary) export: standard columns, code lists and dictionaries of
            /// location type, specimen reason and serotype, and 22 PrilaLia fields appended.
            /// </summary>
            public static void PrilaLia()
            {
                // a supplies the slot index of each standard field. The lines below set the
                // PrilaLia header for each one.
                Type_StandardFields a = Globals.FieldNumber;
                // The animal identifier fills the patient-number slot, because this layout has no
                // human patient.
                Globals.BacLinkFields[a.PatientNumber].ImportField.LocalFieldName = "ID_ANIMAL";
                // The laboratory identifier maps onto the standard laboratory field.
                Globals.BacLinkFields[a.Laboratory].ImportField.LocalFieldName = "ID_LAB";
                // The site identifier is read into the standard location field.
                Globals.BacLinkFields[a.Location].ImportField.LocalFieldName = "ID_SITE";
                // The specimen date header is written in capitals, like every PrilaLia header.
                Globals.BacLinkFields[a.SpecimenDate].ImportField.LocalFieldName = "SPECIMEN_DATE";
                // The specimen type column is named SPECIMEN.
                Globals.BacLinkFields[a.SpecimenType].ImportField.LocalFieldName = "SPECIMEN";
                // The sample identifier fills the specimen number slot.
                Globals.BacLinkFields[a.SpecimenNumber].ImportField.LocalFieldName = "ID_SAMPLE";
                // The microorganism column maps to the standard organism field. Its serotype comes
                // from a separate column below.
                Globals.BacLinkFields[a.Organism].ImportField.LocalFieldName = "MICROORG";
                // The AST method column maps to the standard test-method field.
                Globals.BacLinkFields[a.TestMethod].ImportField.LocalFieldName = "MET_AST";
                // Unlike ALIS, this preset also names an isolate identifier column.
                Globals.BacLinkFields[a.IsolateNumber].ImportField.LocalFieldName = "ID_ISOLATE";

                // The rename is done before the code list and dictionary are attached, so both
                // steps act on the same slot.
                Globals.BacLinkFields[a.LocationType].ImportField.LocalFieldName = "ORIGIN";
                // WardType is passed as the field name for building the list and dictionary.
                // Saving to the temporary file uses the slot's own ExportField.dbName instead.
                SetCodeListAndDictionary(a.LocationType, TorroTec.CommonFields.Location.WardType, PrilaLia_CodeListsAndDictionaries.Lists.LocationType, PrilaLia_CodeListsAndDictionaries.Dictionaries.LocationType);

                // The specimen reason column is named REASON.
                Globals.BacLinkFields[a.SpecimenReason].ImportField.LocalFieldName = "REASON";
                // Specimen reason gets its list and dictionary from the PrilaLia template pair, in
                // the same way as location type.
                SetCodeListAndDictionary(a.SpecimenReason, TorroTec.CommonFields.Specimen.Reason, PrilaLia_CodeListsAndDictionaries.Lists.SpecimenReason, PrilaLia_CodeListsAndDictionaries.Dictionaries.SpecimenReason);

                // The serotype column is named MICROORG_SEROTYPE.
                Globals.BacLinkFields[a.Serotype].ImportField.LocalFieldName = "MICROORG_SEROTYPE";
                // Serotype is the third standard field that receives PrilaLia codes. Its name
                // comes from the microbiology group of the common fields.
                SetCodeListAndDictionary(a.Serotype, CommonFields.Microbiology.Serotype, PrilaLia_CodeListsAndDictionaries.Lists.Serotype, PrilaLia_CodeListsAndDictionaries.Dictionaries.Serotype);

                // Data should only be imported from coded files, not from the free text of the surveillance file,
                // so the patient demographic fields are neither shown nor exported.
                foreach (int demographicField in new[] { a.FirstName, a.LastName, a.FullName, a.Sex, a.DateOfBirth, a.Age })
                {
                    // Only the display and export flags are cleared. The fields stay in the array
                    // at their slots, so the indexes of later fields do not shift.
                    Globals.BacLinkFields[demographicField].ImportField.IncludeInDisplay = false;
                    Globals.BacLinkFields[demographicField].ImportField.IncludeInExport = false;
                }

                // PrilaLia-specific fields, appended to the standard ones
                DictionaryInfo blankDictInfo1 = new DictionaryInfo();
                // The same two blank DictionaryInfo objects are passed by ref to all 22
                // definitions.
                DictionaryInfo blankDictInfo2 = new DictionaryInfo();
                // For example, with 70 elements intEndFieldValue is 69. The resize then gives 92
                // elements (0 to 91), and the new fields take slots 70 to 91.
                int intEndFieldValue = Globals.BacLinkFields.Length - 1;
                // Resize keeps the existing elements. It has to come before DefineBacLinkField
                // writes past the old end.
                Array.Resize(ref Globals.BacLinkFields, intEndFieldValue + 22 + 1);
                // The first name string is empty here, unlike the other 21 definitions.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 1, ref Globals.BacLinkFields, "", "Surveillance program", TorroTec.VetFields.SurveillanceProgram, "TEXT", 100, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // The species column is 100 characters of text and gets a code list right after it
                // is defined.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 2, ref Globals.BacLinkFields, "SPECIES", "Animal species", TorroTec.VetFields.AnimalSpecies, "TEXT", 100, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // SetCodeListAndDictionary has to follow DefineBacLinkField for the same slot,
                // because it reads that slot's ExportField.dbName when saving the codes.
                SetCodeListAndDictionary(intEndFieldValue + 2, TorroTec.VetFields.AnimalSpecies, PrilaLia_CodeListsAndDictionaries.Lists.AnimalSpecies, PrilaLia_CodeListsAndDictionaries.Dictionaries.AnimalSpecies);
                // Animal use is stored under the AnimalType database name.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 3, ref Globals.BacLinkFields, "SPECIES_PROD", "Animal use", TorroTec.VetFields.AnimalType, "TEXT", 100, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // The animal-use list and dictionary come from their own template files in the
                // same way.
                SetCodeListAndDictionary(intEndFieldValue + 3, TorroTec.VetFields.AnimalType, PrilaLia_CodeListsAndDictionaries.Lists.AnimalType, PrilaLia_CodeListsAndDictionaries.Dictionaries.AnimalType);
                // Market category is text up to 100 characters.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 4, ref Globals.BacLinkFields, "MARKET_CAT", "Market category", TorroTec.VetFields.MarketCategory, "TEXT", 100, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // The market category list and dictionary are attached to slot intEndFieldValue +
                // 4, which was defined on the line before.
                SetCodeListAndDictionary(intEndFieldValue + 4, TorroTec.VetFields.MarketCategory, PrilaLia_CodeListsAndDictionaries.Lists.MarketCategory, PrilaLia_CodeListsAndDictionaries.Dictionaries.MarketCategory);
                // Farm type allows 50 characters, half the length of the other coded fields.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 5, ref Globals.BacLinkFields, "SPECIES_SCALE", "Farm type", TorroTec.CommonFields.Location.FarmType, "TEXT", 50, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Farm type is the last appended field to get a code list and dictionary.
                SetCodeListAndDictionary(intEndFieldValue + 5, TorroTec.CommonFields.Location.FarmType, PrilaLia_CodeListsAndDictionaries.Lists.FarmType, PrilaLia_CodeListsAndDictionaries.Dictionaries.FarmType);
                // Pooled sampling is defined without a code list or dictionary.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 6, ref Globals.BacLinkFields, "POOLED_SAMPLE", "Pooled sampling", TorroTec.CommonFields.Specimen.PooledSampling, "TEXT", 100, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Latitude is stored as TEXT of up to 30 characters, so nothing here parses it as
                // a number.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 7, ref Globals.BacLinkFields, "YCOORD", "Latitude", TorroTec.CommonFields.Location.Latitude, "TEXT", 30, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Longitude uses the same 30-character text storage as latitude.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 8, ref Globals.BacLinkFields, "XCOORD", "Longitude", TorroTec.CommonFields.Location.Longitude, "TEXT", 30, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // The notes fields allow 256 characters.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 9, ref Globals.BacLinkFields, "ORIGIN_NOTES", "Origin notes", TorroTec.CommonFields.PrilaLia.OriginNotes, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Species notes follow the same 256-character text pattern.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 10, ref Globals.BacLinkFields, "SPECIES_NOTES", "Species notes", TorroTec.CommonFields.PrilaLia.SpeciesNotes, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Scale notes correspond to the SPECIES_SCALE column, which is stored as farm
                // type.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 11, ref Globals.BacLinkFields, "SPECIES_SCALE_NOTES", "Species scale notes", TorroTec.CommonFields.PrilaLia.SpeciesScaleNotes, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Production notes correspond to the SPECIES_PROD column.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 12, ref Globals.BacLinkFields, "SPECIES_PROD_NOTES", "Species product notes", TorroTec.CommonFields.PrilaLia.ProductionNotes, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Market category notes use the 256-character text pattern.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 13, ref Globals.BacLinkFields, "MARKET_CAT_NOTES", "Market category notes", TorroTec.CommonFields.PrilaLia.MarketCategoryNotes, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Specimen reason notes use the same pattern.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 14, ref Globals.BacLinkFields, "REASON_NOTES", "Specimen reason notes", TorroTec.CommonFields.PrilaLia.SpecimenReasonNotes, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Specimen notes use the same pattern.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 15, ref Globals.BacLinkFields, "SPECIMEN_NOTES", "Specimen notes", TorroTec.CommonFields.PrilaLia.SpecimenNotes, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // The resistance phenotype is free text of up to 100 characters.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 16, ref Globals.BacLinkFields, "RES_PHENOTYPE", "Resistance phenotype", TorroTec.CommonFields.PrilaLia.ResistancePhenotype, "TEXT", 100, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // The clone or strain code allows 100 characters, and its notes follow on the next
                // slot.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 17, ref Globals.BacLinkFields, "CLONE_STRAIN", "Clone or strain code", TorroTec.CommonFields.PrilaLia.StrainCode, "TEXT", 100, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Strain notes use the 256-character text pattern.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 18, ref Globals.BacLinkFields, "STRAIN_NOTES", "Clone or strain notes", TorroTec.CommonFields.PrilaLia.StrainNotes, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // This is the only one of the 22 definitions that passes false for the last two
                // flags. Its neighbours GUIDELINE_VERSION and GUIDELINE_NOTES pass true.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 19, ref Globals.BacLinkFields, "GUIDELINE", "Guideline", TorroTec.CommonFields.PrilaLia.Guideline, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, false, false);
                // The guideline version field allows 256 characters.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 20, ref Globals.BacLinkFields, "GUIDELINE_VERSION", "Guideline version", TorroTec.CommonFields.PrilaLia.GuidelineVersion, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // Guideline notes use the 256-character text pattern.
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 21, ref Globals.BacLinkFields, "GUIDELINE_NOTES", "Guideline notes", TorroTec.CommonFields.PrilaLia.GuidelineNotes, "TEXT", 256, "", ref blankDictInfo1, ref blankDictInfo2, true, true);
                // The laboratory's interpretation criteria, in case the AST interpretation is written to the output file
                modDatabaseRoutines.DefineBacLinkField(intEndFieldValue + 22, ref Globals.BacLinkFields, "INT_CRITERIA", "AST interpretation criteria", TorroTec.CommonFields.PrilaLia.InterpretationCriteria, "TEXT", 100, "", ref blankDictInfo1, ref blankDictInfo2, true, true);

                // No drug columns: the results come one per row
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[1];
            }

            /// <summary>
            /// Gives a field its code list and code dictionary, copied from the preset's template files, each saved to the
            /// temporary code file at once.
            /// </summary>
            private static void SetCodeListAndDictionary(int field, string fieldName, string listFile, string dictionaryFile)
            {
                // f is a ref local, an alias for the array slot, so the CodeList and
                // CodeDictionary assignments below change Globals.BacLinkFields[field] itself. An
                // out-of-range field index throws IndexOutOfRangeException here.
                ref Type_ImportExportFields f = ref Globals.BacLinkFields[field];
                // The list is built from fieldName, the slot index, the CodeList mode and the
                // template file.
                f.ExportField.CodeList = CreateCodeListDictInfo(fieldName, field, CodeListDictionaryConfiguration.FormModes.CodeList, listFile, true);
                // The whole field array is passed along with this slot's dbName. A new one-element
                // DictionaryInfoEntry array is created for each call.
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList, Globals.BacLinkFields, f.ExportField.dbName, f.ExportField.CodeList, new DictionaryInfoEntry[1]);
                // The dictionary is built only after the list has been saved, with the same
                // arguments except for the mode and the template file.
                f.ExportField.CodeDictionary = CreateCodeListDictInfo(fieldName, field, CodeListDictionaryConfiguration.FormModes.CodeDictionary, dictionaryFile, true);
                // The second save uses the CodeDictionary mode, so each call of this helper writes
                // both a list and a dictionary for the one field.
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, f.ExportField.dbName, f.ExportField.CodeDictionary, new DictionaryInfoEntry[1]);
            }

            /// <summary>
            /// SIRscan export: only renames the local columns; drugs and extra fields are left
            /// as they are.
            /// </summary>
            public static void SirScan()
            {
                // SirScan changes only local header names and does not resize either table.
                Type_StandardFields a = Globals.FieldNumber;
                // SIRscan supplies separate last and first name columns, so FullName is cleared
                // two lines below.
                Globals.BacLinkFields[a.LastName].ImportField.LocalFieldName = "Nom du patient";
                // The first name column is "Prenom", written without an accent.
                Globals.BacLinkFields[a.FirstName].ImportField.LocalFieldName = "Prenom";
                // An empty string removes any name this field held from an earlier preset, so no
                // SIRscan column is named for it.
                Globals.BacLinkFields[a.FullName].ImportField.LocalFieldName = "";
                // The patient number column is named "Numero".
                Globals.BacLinkFields[a.PatientNumber].ImportField.LocalFieldName = "Numero";
                // The specimen number column is "Numero du prelevement", without accents.
                Globals.BacLinkFields[a.SpecimenNumber].ImportField.LocalFieldName = "Numero du prelevement";
                // Sex is read from the "Sexe" column.
                Globals.BacLinkFields[a.Sex].ImportField.LocalFieldName = "Sexe";
                // Date of birth gets a header, while Age is cleared on the next line.
                Globals.BacLinkFields[a.DateOfBirth].ImportField.LocalFieldName = "Date de naissance";
                // Age is cleared, so only the date of birth carries age information in this
                // layout.
                Globals.BacLinkFields[a.Age].ImportField.LocalFieldName = "";
                // The ward or service column maps to the standard location field.
                Globals.BacLinkFields[a.Location].ImportField.LocalFieldName = "Service";
                // Department is cleared, so this layout maps nothing to it.
                Globals.BacLinkFields[a.Department].ImportField.LocalFieldName = "";
                // This header keeps its accented letters, while "Prelevement" and "Numero du
                // prelevement" are written without them. Each string is stored exactly as given.
                Globals.BacLinkFields[a.SpecimenDate].ImportField.LocalFieldName = "Date du prélèvement";
                // The specimen type column is named without an accent.
                Globals.BacLinkFields[a.SpecimenType].ImportField.LocalFieldName = "Prelevement";
                // The organism column is named "Germe".
                Globals.BacLinkFields[a.Organism].ImportField.LocalFieldName = "Germe";
                // Serotype is cleared in the same way as FullName.
                Globals.BacLinkFields[a.Serotype].ImportField.LocalFieldName = "";
                // Beta-lactamase is cleared as well.
                Globals.BacLinkFields[a.BetaLactamase].ImportField.LocalFieldName = "";
                // The specimen free-text column fills the standard comment field.
                Globals.BacLinkFields[a.Comment].ImportField.LocalFieldName = "Texte libre prelevement";
                // Origin is cleared.
                Globals.BacLinkFields[a.Origin].ImportField.LocalFieldName = "";
                // TestMethod is the last field cleared. The preset ends without touching
                // ImportFileDrugs.
                Globals.BacLinkFields[a.TestMethod].ImportField.LocalFieldName = "";
            }
        }
    }
}
