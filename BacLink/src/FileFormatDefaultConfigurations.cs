using System;
using System.Linq;
using Microsoft.VisualBasic;

using TorroTec;

namespace BacLink {
    internal static partial class ImportRoutines {

        private partial class FileFormatDefaultConfigurations {

            /// <summary>
            /// Configures the field layout for the SILAB text format. It drops the patient identity
            /// fields and the institution and department fields, rebuilds the field numbers, maps
            /// the remaining standard fields to this format's column names, appends 23 surveillance
            /// fields, and sets the single drug column layout. Later steps read indices from
            /// Globals.FieldNumber, so the removal and refresh must run before them.
            /// </summary>
            public static void SILAB_Text() {
                // Copies the global field array into a list so that entries can be removed by
                // position; the array is rebuilt from this list once all removals are done.
                var fields = Globals.BacLinkFields.ToList();
                int i;

                Type_StandardFields a;

                // Remove patient identity and location fields
                foreach (var fieldname in new[] {
                    CommonFields.Origin.FullName, CommonFields.Origin.FirstName, CommonFields.Origin.LastName, CommonFields.Origin.MiddleName, CommonFields.Origin.DateOfBirth,
                    CommonFields.Location.Institution, CommonFields.Location.Department
                }) {
                    // Starts at index 1, so slot 0 is never compared. The upper bound is
                    // recalculated for each name, so it still fits the list after earlier removals
                    // have shortened it.
                    for (int j = 1, loopTo = fields.Count - 1; j <= loopTo; j++) {
                        // Null database names and null field names are turned into empty strings
                        // before the ordinal string comparison.
                        if ((fields[j].ExportField.dbName ?? "") == (fieldname ?? "")) {
                            // RemoveAt shifts every later entry down one place. The break then
                            // ends the scan, so at most one field is removed for each name, and
                            // the loop never reads an index that was moved under it.
                            fields.RemoveAt(j);
                            break;
                        }
                    }
                }

                // Rebuild the field list and refresh the standard field numbers
                Globals.BacLinkFields = fields.ToArray();
                // The removals shift the positions of every field after the first one removed. For
                // that reason the standard field numbers are refreshed here, and a is only read
                // afterwards. Reading Globals.FieldNumber before this call would point the renames
                // below at the wrong slots.
                FindStandardExportFields();

                // Holds the last index of the shortened array. Every new field below takes its
                // slot by advancing this counter.
                i        = Globals.BacLinkFields.Length - 1;
                // From here on, every standard field lookup uses this copy of the refreshed field
                // numbers.
                a        = Globals.FieldNumber;

                // Update local names of existing fields
                Globals.BacLinkFields[a.Laboratory].ImportField.LocalFieldName            = "TESTING_LAB";
                Globals.BacLinkFields[a.Location].ImportField.LocalFieldName              = "SAMPLING_POINT";
                Globals.BacLinkFields[a.LocationType].ImportField.LocalFieldName          = "LOCATION_TYPE";
                Globals.BacLinkFields[a.SpecimenNumber].ImportField.LocalFieldName        = "SUBMISSION_NUMBER";
                Globals.BacLinkFields[a.SpecimenDate].ImportField.LocalFieldName          = "SAMPLING_DATE";
                // SpecimenType and SpecimenTypeOriginal both read the same source column, so the
                // same raw value feeds both fields.
                Globals.BacLinkFields[a.SpecimenType].ImportField.LocalFieldName          = "ORIGINAL_MATERIAL";
                Globals.BacLinkFields[a.SpecimenTypeOriginal].ImportField.LocalFieldName  = "ORIGINAL_MATERIAL";
                Globals.BacLinkFields[a.AgeCategory].ImportField.LocalFieldName           = "AGE_CATEGORY";
                Globals.BacLinkFields[a.Sex].ImportField.LocalFieldName                   = "SEX";
                Globals.BacLinkFields[a.Age].ImportField.LocalFieldName                   = "AGE";
                Globals.BacLinkFields[a.Organism].ImportField.LocalFieldName              = "ORGANISM";
                Globals.BacLinkFields[a.TestMethod].ImportField.LocalFieldName            = "METHOD";

                // These are default dictionary settings, passed by ref to every new field that has
                // no code list. Because they are passed by ref, any change a call made to them
                // would carry into the next call.
                var cdiKind   = default(DictionaryInfo);
                var cdiOrigin = default(DictionaryInfo);

                // New surveillance fields
                Array.Resize(ref Globals.BacLinkFields, (i + 23) + 1);

                // For the first three fields, the same constant serves as both the import name and
                // the database name. The argument after the type is the field length, and the one
                // after that is the date format, which is empty for TEXT fields.
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, VetFields.DataYear,               "Data year",               VetFields.DataYear,               "TEXT", 4,   string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, VetFields.DataRepresentativeness, "Data representativeness", VetFields.DataRepresentativeness, "TEXT", 10,  string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, VetFields.SurveillanceProgram,    "Surveillance program",    VetFields.SurveillanceProgram,    "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");

                // From here on, the import column name, the display label and the database name
                // can all differ. For example, ACCEPTING_LAB is read from the file and stored as
                // ACCEPTLAB.
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "ACCEPTING_LAB",        "Accepting laboratory",    "ACCEPTLAB",                       "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");

                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "TESTING_SECTION_CODE", "Testing section code",    "TSTSECCODE",                      "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "TESTING_SECTION",      "Testing section",         "TEST_SECT",                       "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "SAMPLING_PURPOSE",     "Sampling purpose",        "SAMP_PURP",                       "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "PLAN",                 "Sampling plan",           "SAMP_PLAN",                       "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "SUBMITTER",            "Sample sender",           "SAMPSENDER",                      "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "OWNER",                "Owner",                   "OWNER",                           "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "MARKET_CATEGORY",      "Market category",         VetFields.MarketCategory,          "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "PRG.UNIT_SAMPLE",      "Progressive unit sample", "PRG_UNIT",                        "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");

                // This is a DATE field, so the date format argument is filled in, with
                // day-month-year order and a length of 8. The received date maps to the common
                // specimen field, not to a format-specific name.
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "DATE_RECEIVED",        "Date received",           CommonFields.Specimen.DateReceived, "DATE", 8,  "DD-MM-YYYY", ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "TERRITORY_1",          "Territory 1",             "TERRITORY1",                      "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "TERRITORY_2",          "Territory 2",             "TERRITORY2",                      "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "TERRITORY_3",          "Territory 3",             "TERRITORY3",                      "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                // The species slot is taken once and kept in codesIdx. Both code-list
                // configurations and the field definition must all refer to the same index.
                var codesIdx = PlusPlus(ref i);
                // The species field gets its own code list and code dictionary settings, built for
                // codesIdx, in place of the shared defaults used by the other fields.
                var kindDictInfo   = CreateCodeListDictInfo(VetFields.AnimalSpecies, codesIdx, CodeListDictionaryConfiguration.FormModes.CodeList,       SILAB_CodeListsAndDictionaries.Lists.AnimalSpecies,        true);
                var originDictInfo = CreateCodeListDictInfo(VetFields.AnimalSpecies, codesIdx, CodeListDictionaryConfiguration.FormModes.CodeDictionary, SILAB_CodeListsAndDictionaries.Dictionaries.AnimalSpecies, true);
                // Passes the species-specific dictionary settings by ref in place of cdiKind and
                // cdiOrigin, so the shared defaults used by later fields are left untouched.
                modDatabaseRoutines.DefineBacLinkField(codesIdx, ref Globals.BacLinkFields, "ORIGINAL_SPECIES", "Animal species", VetFields.AnimalSpecies, "TEXT", 100, string.Empty, ref kindDictInfo, ref originDictInfo, true, true, "", "");
                // Runs after DefineBacLinkField, so the array passed in already holds the species
                // field. Each save passes a new one-element array of default entries.
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeList,       Globals.BacLinkFields, VetFields.AnimalSpecies, kindDictInfo, new DictionaryInfoEntry[1]);
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, VetFields.AnimalSpecies, originDictInfo, new DictionaryInfoEntry[1]);
                // Field definitions carry on with the shared default dictionary settings, taking
                // slots after the species field.
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "BREED",                "Breed",                   "BREED",                           "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "ANIMAL_TYPE",          "Animal type",             VetFields.AnimalType,              "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "SAMPLE_IDENTIFICATION","Sample identification",   "TEMPSAMPID",                      "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");

                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "TEST",                 "Test name",               "TESTNAME",                        "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");

                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "DISEASE",              "Suspected disease",       "DIS_SUSP",                        "TEXT", 100, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
                // This is the last of the 23 appended fields. Its DATE format matches the received
                // date above.
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref i), ref Globals.BacLinkFields, "DATE_REPORTED",        "Date reported",           "DATE_RPRTD",                      "DATE", 8,   "DD-MM-YYYY", ref cdiKind, ref cdiOrigin, true, true, "", "");

                // Set up format of ASCII drug/test files
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
                // The element is copied out, changed and then written back. If
                // Type_ImportAntibioticFields is a value type, only the final assignment stores
                // the changes in the array.
                Type_ImportAntibioticFields drugs = Globals.ImportFileDrugs[1];
                drugs.DrugNameField = "ANTIBIOTIC";
                drugs.DrugResultField = "RESULT_1";
                drugs.DrugQualResultField = "RESULT_2";
                // The test method is set to -1 here, as it is in every drug layout in this class.
                drugs.DrugTestMethod = -1;
                Globals.ImportFileDrugs[1] = drugs;
            }

            /// <summary>
            /// Configures the DalmeRix format. No fields are removed, so Globals.FieldNumber is
            /// used as it stands. The method then renames standard fields, appends one
            /// received-date field and sets the drug column layout.
            /// </summary>
            public static void DalmeRix() {

                // No fields are removed first, so these indices depend on Globals.FieldNumber
                // already matching the current field array.
                Type_StandardFields a = Globals.FieldNumber;

                Globals.BacLinkFields[a.PatientNumber].ImportField.LocalFieldName = "ID";
                Globals.BacLinkFields[a.Sex].ImportField.LocalFieldName = "Sex";
                Globals.BacLinkFields[a.DateOfBirth].ImportField.LocalFieldName = "Date of Birth";

                Globals.BacLinkFields[a.Location].ImportField.LocalFieldName = "Ward";
                Globals.BacLinkFields[a.LocationType].ImportField.LocalFieldName = "Hospital Status";
                Globals.BacLinkFields[a.Department].ImportField.LocalFieldName = "Department";

                Globals.BacLinkFields[a.SpecimenNumber].ImportField.LocalFieldName = "Specimen ID";
                Globals.BacLinkFields[a.SpecimenDate].ImportField.LocalFieldName = "Specimen Collection Date";
                // Both the specimen type and the original specimen type read the Specimen Source
                // column.
                Globals.BacLinkFields[a.SpecimenType].ImportField.LocalFieldName = "Specimen Source";
                Globals.BacLinkFields[a.SpecimenTypeOriginal].ImportField.LocalFieldName = "Specimen Source";

                // The organism and the original organism share one source column, so both are
                // filled from the same raw value.
                Globals.BacLinkFields[a.Organism].ImportField.LocalFieldName = "Isolated bacterium";
                Globals.BacLinkFields[a.OrganismOriginal].ImportField.LocalFieldName = "Isolated bacterium";

                Globals.BacLinkFields[a.TestMethod].ImportField.LocalFieldName = "AST method";

                Globals.BacLinkFields[a.Institution].ImportField.LocalFieldName = "Institution";


                // This format requires a new field
                int idx = Globals.BacLinkFields.Length - 1;
                // Grows the array by exactly one slot, for the single field defined below. For
                // example, 50 fields give idx 49 and a new length of 51.
                Array.Resize(ref Globals.BacLinkFields, (idx + 1) + 1);

                DictionaryInfo cdiKind = default;
                DictionaryInfo cdiOrigin = default;

                // The received date here uses a compact year-month-day format. This differs from
                // the day-first format SILAB uses for the same common field.
                modDatabaseRoutines.DefineBacLinkField(PlusPlus(ref idx), ref Globals.BacLinkFields, "Specimen Reception Date", "Date received", CommonFields.Specimen.DateReceived, "DATE", 8, "YYYYMMDD", ref cdiKind, ref cdiOrigin, true, true, "", "");

                // New drug fields

                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
                Type_ImportAntibioticFields drugs = Globals.ImportFileDrugs[1];
                drugs.DrugNameField = "Drug";
                drugs.DrugResultField = "Merged Result";
                drugs.DrugQualResultField = "SIR";
                drugs.DrugTestMethod = -1;
                Globals.ImportFileDrugs[1] = drugs;
            }

            /// <summary>
            /// Configures the SEDRI LIMS format. It sets guideline handling to multiple guidelines,
            /// gives the Origin field a code dictionary, maps the standard fields to this format's
            /// columns with widened lengths and date formats, and sets the drug layout. It neither
            /// adds nor removes fields.
            /// </summary>
            public static void SEDRI_LIMS() {

                // The import is set to accept multiple test guidelines. The CLSI and EUCAST codes
                // are then appended to their lists, which are not cleared first, so any codes
                // already in them stay.
                Globals.BaclinkConfig.ImportFile.TestGuidelines = BacLinkGuidelineCodes.Multiple;
                Globals.BaclinkConfig.CLSI_GuidelineCodes.Add(BacLinkGuidelineCodes.CLSI);
                Globals.BaclinkConfig.EUCAST_GuidelineCodes.Add(BacLinkGuidelineCodes.EUCAST);

                Type_StandardFields a = Globals.FieldNumber;

                Globals.BacLinkFields[a.Origin].ImportField.LocalFieldName                = "ORIGIN";
                // The Origin export field gets a code dictionary built for the hidden Origin
                // field, at the index Globals.FieldNumber gives for Origin.
                Globals.BacLinkFields[a.Origin].ExportField.CodeDictionary                = CreateCodeListDictInfo(CommonFields.Hidden.Origin, Globals.FieldNumber.Origin, CodeListDictionaryConfiguration.FormModes.CodeDictionary, "", true);
                // The dictionary is read back from the array, so it has to be assigned on the line
                // above before this save runs.
                CodeFileLibrary.SaveUserCodesToTempFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, Globals.BacLinkFields, CommonFields.Hidden.Origin, Globals.BacLinkFields[a.Origin].ExportField.CodeDictionary, new DictionaryInfoEntry[1]);

                Globals.BacLinkFields[a.Institution].ImportField.LocalFieldName           = "INSTITUT";
                // The import length and the database length are both set to 50, so they stay in
                // step. The same pairing is used for the patient number below.
                Globals.BacLinkFields[a.Institution].ImportField.LocalFieldLength         = 50;
                Globals.BacLinkFields[a.Institution].ExportField.dbLength                 = 50;
                Globals.BacLinkFields[a.PatientNumber].ImportField.LocalFieldName         = "PATIENT_ID";
                Globals.BacLinkFields[a.PatientNumber].ImportField.LocalFieldLength       = 50;
                Globals.BacLinkFields[a.PatientNumber].ExportField.dbLength               = 50;
                Globals.BacLinkFields[a.FirstName].ImportField.LocalFieldName             = "FIRST_NAME";
                Globals.BacLinkFields[a.LastName].ImportField.LocalFieldName              = "LAST_NAME";
                Globals.BacLinkFields[a.DateOfBirth].ImportField.LocalFieldName           = "DATE_BIRTH";
                Globals.BacLinkFields[a.Age].ImportField.LocalFieldName                   = "AGE";
                Globals.BacLinkFields[a.Sex].ImportField.LocalFieldName                   = "SEX";
                Globals.BacLinkFields[a.Location].ImportField.LocalFieldName              = "WARD";
                Globals.BacLinkFields[a.DateAdmission].ImportField.LocalFieldName         = "DATE_ADMIS";
                // Admission date and specimen date both use a day-first format with slashes.
                Globals.BacLinkFields[a.DateAdmission].ImportField.DateField.DateFormat   = "DD/MM/YYYY";
                Globals.BacLinkFields[a.SpecimenNumber].ImportField.LocalFieldName        = "SPEC_NUM";
                // Only the export length is widened for specimen and isolate numbers. Their import
                // lengths are left at whatever they already were.
                Globals.BacLinkFields[a.SpecimenNumber].ExportField.dbLength              = 50;
                Globals.BacLinkFields[a.SpecimenDate].ImportField.LocalFieldName          = "SPEC_DATE";
                Globals.BacLinkFields[a.SpecimenDate].ImportField.DateField.DateFormat    = "DD/MM/YYYY";
                Globals.BacLinkFields[a.SpecimenType].ImportField.LocalFieldName          = "SPEC_TYPE";
                Globals.BacLinkFields[a.IsolateNumber].ImportField.LocalFieldName         = "ISOL_NUM";
                Globals.BacLinkFields[a.IsolateNumber].ExportField.dbLength               = 50;
                Globals.BacLinkFields[a.Organism].ImportField.LocalFieldName              = "ORGANISM";
                // The organism and the original organism both read the ORGANISM column.
                Globals.BacLinkFields[a.OrganismOriginal].ImportField.LocalFieldName      = "ORGANISM";
                Globals.BacLinkFields[a.Carbapenemase].ImportField.LocalFieldName         = "CARBAPENEM";
                Globals.BacLinkFields[a.BetaLactamase].ImportField.LocalFieldName         = "BETA_LAC";
                Globals.BacLinkFields[a.ESBL].ImportField.LocalFieldName                  = "ESBL";
                Globals.BacLinkFields[a.MRSA].ImportField.LocalFieldName                  = "MRSA";
                Globals.BacLinkFields[a.InducibleClindamycin].ImportField.LocalFieldName  = "INDUC_CLI";
                Globals.BacLinkFields[a.TestMethod].ImportField.LocalFieldName            = "TEST_METHOD";
                // Test method and guideline are marked for display in this format.
                // VitekCompactVitek2 sets the test method to hidden instead.
                Globals.BacLinkFields[a.TestMethod].ImportField.IncludeInDisplay          = true;
                Globals.BacLinkFields[a.TestGuideline].ImportField.LocalFieldName         = "GUIDELINE";
                Globals.BacLinkFields[a.TestGuideline].ImportField.IncludeInDisplay       = true;

                // Set up format of ASCII drug/test files
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];
                Type_ImportAntibioticFields drugs = Globals.ImportFileDrugs[1];
                drugs.DrugNameField = "ANTIBIOTIC+++POTENCY";
                drugs.DrugResultField = "MEASUREMENT";
                drugs.DrugQualResultField = "INTERPRETATION";
                drugs.DrugTestMethod = -1;
                Globals.ImportFileDrugs[1] = drugs;
            }

            /// <summary>
            /// Configures the Vitek Compact / Vitek 2 format. It remaps the standard fields, with
            /// full name in place of first and last name, gives a one-slot drug layout with empty
            /// column names, and appends four Vitek-specific fields.
            /// </summary>
            public static void VitekCompactVitek2() {

                DictionaryInfo cdiKind;
                DictionaryInfo cdiOrigin;

                int numberExtraColumns, numberExistingColumns;
                Type_ImportAntibioticFields caf;

                cdiKind = default;
                cdiOrigin = default;

                // Unlike the other formats, this drug layout has a single slot, and index 0 is the
                // one filled in below.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[0 + 1];

                Type_StandardFields a = Globals.FieldNumber;

                // LastName and FirstName have their local names blanked, while FullName is given a
                // column and an export length of 50.
                Globals.BacLinkFields[a.LastName].ImportField.LocalFieldName          = string.Empty;
                Globals.BacLinkFields[a.FirstName].ImportField.LocalFieldName         = string.Empty;
                Globals.BacLinkFields[a.FullName].ImportField.LocalFieldName          = "Patient Name";
                Globals.BacLinkFields[a.FullName].ExportField.dbLength                = 50;
                Globals.BacLinkFields[a.PatientNumber].ImportField.LocalFieldName     = "Patient ID";
                Globals.BacLinkFields[a.PatientNumber].ExportField.dbLength           = 30;
                Globals.BacLinkFields[a.SpecimenNumber].ImportField.LocalFieldName    = "Lab ID";

                Globals.BacLinkFields[a.Sex].ImportField.LocalFieldName               = "Sex";
                // Date of birth, serotype, beta-lactamase, comment, origin and test method all
                // have their local names set to the empty string for this format.
                Globals.BacLinkFields[a.DateOfBirth].ImportField.LocalFieldName       = string.Empty;
                Globals.BacLinkFields[a.Age].ImportField.LocalFieldName               = "Age";

                Globals.BacLinkFields[a.Location].ImportField.LocalFieldName          = "Patient Location";
                Globals.BacLinkFields[a.Location].ExportField.dbLength                = 30;
                Globals.BacLinkFields[a.Department].ImportField.LocalFieldName        = "Department";

                Globals.BacLinkFields[a.SpecimenDate].ImportField.LocalFieldName      = "Collection Date";
                Globals.BacLinkFields[a.SpecimenType].ImportField.LocalFieldName      = "Specimen Type";

                Globals.BacLinkFields[a.Organism].ImportField.LocalFieldName          = "Organism Name";
                Globals.BacLinkFields[a.IsolateNumber].ImportField.LocalFieldName     = "Isolate Number";
                Globals.BacLinkFields[a.Serotype].ImportField.LocalFieldName          = string.Empty;
                Globals.BacLinkFields[a.BetaLactamase].ImportField.LocalFieldName     = string.Empty;

                Globals.BacLinkFields[a.Comment].ImportField.LocalFieldName           = string.Empty;
                Globals.BacLinkFields[a.Origin].ImportField.LocalFieldName            = string.Empty;

                Globals.BacLinkFields[a.TestMethod].ImportField.LocalFieldName        = string.Empty;
                // The test method is marked as not displayed, the reverse of the SEDRI LIMS
                // setting.
                Globals.BacLinkFields[a.TestMethod].ImportField.IncludeInDisplay      = false;

                // Set up format of Vitek import file, which contains antibiotic test results
                caf = Globals.ImportFileDrugs[0];
                caf.DrugNameField = string.Empty;
                caf.DrugResultField = string.Empty;
                caf.DrugQualResultField = string.Empty;
                caf.DrugTestMethod = -1;
                Globals.ImportFileDrugs[0] = caf;

                numberExtraColumns = 4;
                // UBound of dimension 1 gives the last index, which is Length - 1. For example, 60
                // fields give 59, and the new length is 59 + 4 + 1 = 64. That makes four new
                // slots, one for each field defined below.
                numberExistingColumns = Information.UBound(Globals.BacLinkFields, 1);
                Array.Resize(ref Globals.BacLinkFields, numberExistingColumns + numberExtraColumns + 1);


                // New Vitek files require new fields
                int idxSpeciesType   = PlusPlus(ref numberExistingColumns);
                modDatabaseRoutines.DefineBacLinkField(idxSpeciesType, ref Globals.BacLinkFields, "Specimen Source", "Specimen Source", "SPEC_SRCE", "TEXT", 20, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");

                int idxTestingDate   = PlusPlus(ref numberExistingColumns);
                // The testing date uses a month-first format, M/D/Y, which differs from the
                // formats of the other configurations.
                modDatabaseRoutines.DefineBacLinkField(idxTestingDate, ref Globals.BacLinkFields, "Testing Date", "Testing Date", "TEST_DATE", "DATE", 8, "M/D/Y", ref cdiKind, ref cdiOrigin, true, true, "", "");

                int idxBioNumber     = PlusPlus(ref numberExistingColumns);
                modDatabaseRoutines.DefineBacLinkField(idxBioNumber, ref Globals.BacLinkFields, "Bio Number", "Bio Number", "BIONUMBER", "TEXT", 20, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");

                int idxProbability   = PlusPlus(ref numberExistingColumns);
                // Percent Probability is stored as TEXT with a length of 3.
                modDatabaseRoutines.DefineBacLinkField(idxProbability, ref Globals.BacLinkFields, "Percent Probability", "Percent Probability", "PROBABILTY", "TEXT", 3, string.Empty, ref cdiKind, ref cdiOrigin, true, true, "", "");
            }
        }
    }
}
