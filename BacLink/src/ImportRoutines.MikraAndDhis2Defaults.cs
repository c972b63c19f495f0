/*
 * Sets up, in shared global state, how two lab export formats are read: a Croatian format in
 * database or text form, and a DHIS2 platform export. Both methods index Globals.BacLinkFields
 * through the field numbers in Globals.FieldNumber, so those must already be filled before either
 * runs. Each method renames the source columns of standard fields and appends new fields with
 * DefineBacLinkField after growing the array. Each then replaces Globals.ImportFileDrugs. The
 * Croatian list has one slot whose name column says which drug a result belongs to. The DHIS2 list
 * has one result column per drug, each tied to a code.
 */
using System;

using Microsoft.VisualBasic;         //a lot of this code comes from legacy VB.Net,
using System.Data.OleDb;
using TorroTec;

namespace BacLink
{
    static partial class ImportRoutines
    {
        #region format-specific defaults
        private partial class FileFormatDefaultConfigurations
        {

            /// <summary>
            /// Fills in the Croatian mapping for the sub-format named by TheFileSubFormat. Only two
            /// values are handled. Any other value leaves the patient, name, date, specimen,
            /// organism and comment fields with whatever names they already had, and leaves the
            /// drug slot at its default.
            /// </summary>
            public static void CroatiaMikra(string TheFileSubFormat)
            {
                // k is how many fields are appended. ku starts as the array's upper bound and then
                // walks forward through the new slots.
                int k, ku;
                // Both blanks are passed by ref to every DefineBacLinkField call below, so a
                // reassignment inside one call would carry into the next.
                DictionaryInfo blankDictInfo1 = new DictionaryInfo();
                DictionaryInfo blankDictInfo2 = new DictionaryInfo();

                // Two elements, indices 0 and 1, of which only index 1 is filled below. Replacing
                // the array drops any drug list set by an earlier format.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[(1 + 1)];


                // --- Standard fields ---

                //ID Pacijenta -> Patient ID
                //Prime Prezime -> Full Name
                //Godina rodj -> Date of birth
                //Broj naloga -> Specimen Number
                //Datum - Specimen Date
                //Materijal - Specimen type
                //Mikroorganizam - organism
                //Komentar -> Comment

                Type_StandardFields fieldNumbers = Globals.FieldNumber;
                // Globals.BacLinkFields outlives this call, so column names set by another
                // format's defaults would otherwise persist. Blanking these nine fields clears
                // them.
                Globals.BacLinkFields[fieldNumbers.LastName].ImportField.LocalFieldName = "";
                Globals.BacLinkFields[fieldNumbers.FirstName].ImportField.LocalFieldName = "";
                Globals.BacLinkFields[fieldNumbers.Institution].ImportField.LocalFieldName = "";
                Globals.BacLinkFields[fieldNumbers.Department].ImportField.LocalFieldName = "";
                Globals.BacLinkFields[fieldNumbers.Serotype].ImportField.LocalFieldName = "";
                Globals.BacLinkFields[fieldNumbers.BetaLactamase].ImportField.LocalFieldName = "";
                Globals.BacLinkFields[fieldNumbers.Origin].ImportField.LocalFieldName = "";
                Globals.BacLinkFields[fieldNumbers.TestMethod].ImportField.LocalFieldName = "";
                Globals.BacLinkFields[fieldNumbers.Age].ImportField.LocalFieldName = "";

                // Sex and Location use the same column names in both sub-formats, so they are set
                // once before the switch.
                Globals.BacLinkFields[fieldNumbers.Sex].ImportField.LocalFieldName = "spol";
                Globals.BacLinkFields[fieldNumbers.Location].ImportField.LocalFieldName = "odjel";
                // A null sub-format becomes an empty string, which matches no case, so the switch
                // does nothing instead of throwing.
                switch (TheFileSubFormat ?? "")
                {
                    case "CROATIA-MIKRA-MDB":
                        // for this format of the files, already existing columns were re-used
                        Globals.BacLinkFields[fieldNumbers.PatientNumber].ImportField.LocalFieldName = "veza";
                        Globals.BacLinkFields[fieldNumbers.FullName].ImportField.LocalFieldName = "prime";
                        // The character in the middle comes from VB Strings.Chr. For codes above
                        // 127, Chr uses the system's ANSI code page, so the exact column name
                        // searched for can differ between machines with different code pages.
                        Globals.BacLinkFields[fieldNumbers.DateOfBirth].ImportField.LocalFieldName = "godina ro" + Strings.Chr(240) + "enja";
                        Globals.BacLinkFields[fieldNumbers.SpecimenNumber].ImportField.LocalFieldName = "broj";
                        Globals.BacLinkFields[fieldNumbers.SpecimenDate].ImportField.LocalFieldName = "datum";
                        Globals.BacLinkFields[fieldNumbers.SpecimenType].ImportField.LocalFieldName = "materijal";
                        Globals.BacLinkFields[fieldNumbers.Organism].ImportField.LocalFieldName = "IME";
                        Globals.BacLinkFields[fieldNumbers.Comment].ImportField.LocalFieldName = "komentar";


                        // --- Antimicrobial data ---
                        Type_ImportAntibioticFields mdbDrug = Globals.ImportFileDrugs[1];
                        // Slot 1 is copied into a local, edited and stored back at the end. If the
                        // element type is a value type, leaving out the store-back would lose
                        // every edit.
                        mdbDrug.DrugNameField = "naziv";
                        mdbDrug.DrugResultField = "zona";
                        mdbDrug.DrugQualResultField = "osjetljivost";
                        // The same test method value is set in both sub-formats.
                        mdbDrug.DrugTestMethod = 0;
                        Globals.ImportFileDrugs[1] = mdbDrug;
                        break;
                    case "CROATIA-MIKRA-TXT":
                        // For these text files, specific fields (ID pacijenta) were added to the database.
                        Globals.BacLinkFields[fieldNumbers.PatientNumber].ImportField.LocalFieldName = "IDPacijenta";
                        Globals.BacLinkFields[fieldNumbers.FullName].ImportField.LocalFieldName = "Prezime i ime";
                        Globals.BacLinkFields[fieldNumbers.DateOfBirth].ImportField.LocalFieldName = "Godina r";
                        Globals.BacLinkFields[fieldNumbers.SpecimenNumber].ImportField.LocalFieldName = "ID uzorka";
                        Globals.BacLinkFields[fieldNumbers.SpecimenDate].ImportField.LocalFieldName = "Datum uzorka";
                        Globals.BacLinkFields[fieldNumbers.SpecimenType].ImportField.LocalFieldName = "Uzorak";
                        Globals.BacLinkFields[fieldNumbers.Organism].ImportField.LocalFieldName = "Izolat";
                        Globals.BacLinkFields[fieldNumbers.Comment].ImportField.LocalFieldName = "Komentar uzorka";


                        // --- Antimicrobial data ---
                        Type_ImportAntibioticFields txtDrug = Globals.ImportFileDrugs[1];
                        // The text layout reads the result from the same zona column as the
                        // database layout. Only the drug name and qualitative result columns
                        // differ.
                        txtDrug.DrugNameField = "Antibiotik";
                        txtDrug.DrugResultField = "zona";
                        txtDrug.DrugQualResultField = "Osjetljivost";
                        txtDrug.DrugTestMethod = 0;
                        Globals.ImportFileDrugs[1] = txtDrug;
                        break;
                }

                // Both sub-formats map one full-name column and no split names, so the full name
                // is exported and the first and last names are not.
                Globals.BacLinkFields[fieldNumbers.LastName].ImportField.IncludeInExport = false;
                Globals.BacLinkFields[fieldNumbers.FirstName].ImportField.IncludeInExport = false;
                Globals.BacLinkFields[fieldNumbers.FullName].ImportField.IncludeInExport = true;
                // Widens the exported original organism field to 40 characters for this format.
                Globals.BacLinkFields[fieldNumbers.OrganismOriginal].ExportField.dbLength = 40;


                // --- Adding additional fields ---
                k = 3;
                // For a zero-based C# array, Information.UBound on dimension 1 returns Length − 1.
                // An array of 32 fields gives 31.
                ku = Information.UBound(Globals.BacLinkFields, 1);
                // Fields are appended only when the array has exactly 32 elements. After the
                // resize the bound is 34, so a repeated call skips this block and the three fields
                // are not added twice. Any other starting size also skips it, and the fields are
                // not added at all.
                if (ku == 31)
                {
                    // With ku = 31 and k = 3 the new length is 35, so slots 32, 33 and 34 are new,
                    // one for each definition below. Array.Resize copies the existing elements, so
                    // the mappings set above survive.
                    Array.Resize(ref Globals.BacLinkFields, ku + k + 1);

                    // A 40-character text field for the result comment, included in both import
                    // and export by the same flag pattern as the other two.
                    modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref ku), ref Globals.BacLinkFields,
                        "Komentar rezultata", "Komentar rezultata", "KOMENT_REZ",
                        "TEXT", 40, "", ref blankDictInfo1, ref blankDictInfo2,
                        true, true, "", "");
                    // A date field 8 characters wide in YYYYMMDD form, separate from the standard
                    // DateOfBirth field mapped in the switch.
                    modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref ku), ref Globals.BacLinkFields,
                        "Datum rodj", "Datum rodj", "DATUM_RODJ",
                        "DATE", 8, "YYYYMMDD", ref blankDictInfo1, ref blankDictInfo2,
                        true, true, "", "");
                    // The database name comes from CommonFields.Hidden.IsolateNumber rather than a
                    // literal, so this field follows wherever that shared name is used.
                    modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref ku), ref Globals.BacLinkFields,
                        "ID Izolata", "ID Izolata", CommonFields.Hidden.IsolateNumber,
                        "TEXT", 20, "", ref blankDictInfo1, ref blankDictInfo2,
                        true, true, "", "");
                }


            }

            /// <summary>
            /// Maps the platform's export columns onto the existing standard fields, adds one State
            /// field, and lists one result column per antimicrobial with its CALNEVIO code.
            /// </summary>
            public static void HispIndiaDhis2()
            {
                //NOTE: although we do not want to include the standard fields in the
                //     export (because we want to have less columns), we do want the import field
                //     names to be associated with the fields

                int k = (Globals.BacLinkFields.Length - 1);  // by default the last element in array
                // k starts at the last index. With 32 elements, k is 31, the resize makes 33, and
                // the new slot 32 receives State. No size check guards this, so every call grows
                // the array by one more element.
                const int ku = 1;    // new fields to define

                // Use existing fields for (some of) standard fields:
                Type_StandardFields fieldNumbers = Globals.FieldNumber;
                // Only these ten standard fields get new source names. Nothing here blanks the
                // others, so any names left by earlier defaults stay in place.
                Globals.BacLinkFields[fieldNumbers.Laboratory].ImportField.LocalFieldName = "Organisation unit";
                Globals.BacLinkFields[fieldNumbers.PatientNumber].ImportField.LocalFieldName = "Tracked entity instance";
                Globals.BacLinkFields[fieldNumbers.Location].ImportField.LocalFieldName = "Location";
                Globals.BacLinkFields[fieldNumbers.SpecimenType].ImportField.LocalFieldName = "Sample type";
                Globals.BacLinkFields[fieldNumbers.SpecimenDate].ImportField.LocalFieldName = "Event date";
                Globals.BacLinkFields[fieldNumbers.Sex].ImportField.LocalFieldName = "Gender";
                Globals.BacLinkFields[fieldNumbers.DateOfBirth].ImportField.LocalFieldName = "Age / DOB";
                Globals.BacLinkFields[fieldNumbers.SpecimenNumber].ImportField.LocalFieldName = "AMR Id";
                Globals.BacLinkFields[fieldNumbers.Organism].ImportField.LocalFieldName = "Organism";
                Globals.BacLinkFields[fieldNumbers.Department].ImportField.LocalFieldName = "Hospital department";


                // From previous support file, it was determined that county
                // in HISP data is to be stored in 'State' field

                // --- Additional standard fields ---

                // State
                DictionaryInfo blankDictInfo1 = new DictionaryInfo();
                // These blanks are passed by ref, the same way as in CroatiaMikra.
                DictionaryInfo blankDictInfo2 = new DictionaryInfo();
                // The length becomes k + ku + 1, one more than before. Array.Resize keeps the
                // existing elements, including the names just set.
                Array.Resize(ref Globals.BacLinkFields, k + ku + 1);
                // A 100-character text field whose source and local names are both State.
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref k), ref Globals.BacLinkFields, "State", "State", "STATE", "TEXT", 100, "", ref blankDictInfo1, ref blankDictInfo2, true, true, "", "");



                // --- Antimicrobial data ---

                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[54 + 1];
                // i is advanced by PlusPlus on each line. The second half of each line indexes
                // with i after PlusPlus has run, so a column and its code share one slot only when
                // PlusPlus returns the updated value.
                int i = 0;
                // Each pair ties a column named after the drug with a _Result suffix to that
                // drug's code.
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Amikacin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "AMK";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Amoxiclav_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "AMC";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ampicillin-Sulbactam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "SAM";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ampicillin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "AMP";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Aztreonam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "ATM";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefamandole_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "MAN";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefazolin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CZO";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefdinir_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CDR";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefepime-Tazobactam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "FPT";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefepime_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "FEP";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefixime_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CFM";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefoperazone-Sulbactam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CSL";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefotaxime_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CTX";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefpodoxime_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CPD";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefprozil_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CPR";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ceftazidime-avibactam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CZA";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ceftazidime_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CAZ";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ceftolozane-tazobactam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CZT";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ceftriaxone_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CRO";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Cefuroxime_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CXM";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Chloramphenicol_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CHL";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ciprofloxacin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "CIP";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Colistin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "COL";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Doripenem_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "DOR";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Doxycycline_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "DOX";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ertapenem_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "ETP";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Fosfomycin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "FOS";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Gatifloxacin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "GAT";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Gemifloxacin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "GEM";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Gentamicin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "GEN";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Imipenem_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "IPM";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Kanamycin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "KAN";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Levofloxacin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "LVX";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Lomefloxacin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "LOM";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Loracarbef_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "LOR";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Mecilinam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "MEC";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Meropenem-Vaborbactam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "MEV";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Meropenem_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "MEM";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Minocycline_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "MNO";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Moxalactam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "MOX";
                // Several column names contain spaces, as in this one, so the names must match the
                // export's headers exactly, spaces included.
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Nalidixic acid_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "NAL";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Netilmicin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "NET";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Nitrofurantoin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "NIT";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Norfloxacin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "NOR";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ofloxacin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "OFX";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Piperacillin-tazobactam_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "TZP";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Piperacillin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "PIP";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Streptomycin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "STR";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Sulphonamides_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "SSS";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Tetracycline_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "TCY";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Ticarcillin-clavulanic acid_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "TCC";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Tobramycin_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "TOB";
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Trimethoprim-sulfamethoxazole_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "SXT";
                // This is the last of the 54 entries. Adding a drug also means raising the size
                // set above; otherwise the extra PlusPlus index runs past the end of the array.
                Globals.ImportFileDrugs[PlusPlus(ref i)].DrugResultField = "Trimethoprim_Result"; Globals.ImportFileDrugs[i].DrugCalnevioCode = "TMP";






            }



        }


        #endregion format-specific defaults
    }
}
