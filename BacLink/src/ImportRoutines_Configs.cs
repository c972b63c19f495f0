/*
 * Sets up the default import layout for several laboratory file formats by writing into two shared
 * global tables. Globals.BacLinkFields holds one entry per field; Globals.FieldNumber supplies the
 * index of each standard field. Each method gives entries a source column name (LocalFieldName)
 * and some an export length (dbLength). Globals.ImportFileDrugs holds the drug column layouts, and
 * slot 0 is never filled here. Entries a method does not touch keep what earlier code put there.
 * The three 32-slot Microscan and Mic2000 methods read the DrugCalnevioCode values already in
 * ImportFileDrugs, so their result depends on what the drug table held beforehand.
 */
namespace BacLink
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Windows.Forms;
    using TorroTec;

    internal static partial class ImportRoutines
    {
        private partial class FileFormatDefaultConfigurations
        {
            /// <summary>
            /// Maps the standard fields to the named columns of this export, sets one drug layout,
            /// and appends six extra text fields to the end of BacLinkFields. Fields not assigned
            /// below, such as Institution, keep their earlier mapping.
            /// </summary>
            public static void CernerMillennium()
            {
                int drugLayoutCount = 1;
                // Both DictionaryInfo locals start as default and are passed by ref to each of the
                // six DefineBacLinkField calls at the end. Whatever one call leaves in them is
                // what the next call receives.
                DictionaryInfo objSpecimenDictionary = default(DictionaryInfo);
                DictionaryInfo info2 = default(DictionaryInfo);
                // drugLayoutCount is 1, so the array has slots 0 and 1. Only slot 1 is filled below, which
                // matches the 1-based loops used elsewhere in this class.
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[drugLayoutCount + 1];
                // fieldNumber holds the indices of the standard fields inside BacLinkFields. Every
                // assignment below goes through it rather than through fixed positions.
                Type_StandardFields fieldNumber = Globals.FieldNumber;
                // LastName and FirstName are cleared because the name is read as one value from
                // the NAME column into FullName.
                Globals.BacLinkFields[fieldNumber.LastName].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.FirstName].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.FullName].ImportField.LocalFieldName = "NAME";
                Globals.BacLinkFields[fieldNumber.PatientNumber].ImportField.LocalFieldName = "MRN";
                Globals.BacLinkFields[fieldNumber.SpecimenNumber].ImportField.LocalFieldName = "ACCN";
                // Sex and Age take their column names from the shared CommonFields.Origin
                // constants, while the other fields here use literal header names.
                Globals.BacLinkFields[fieldNumber.Sex].ImportField.LocalFieldName = CommonFields.Origin.Sex;
                Globals.BacLinkFields[fieldNumber.DateOfBirth].ImportField.LocalFieldName = "DOB";
                Globals.BacLinkFields[fieldNumber.Age].ImportField.LocalFieldName = CommonFields.Origin.Age;
                Globals.BacLinkFields[fieldNumber.Location].ImportField.LocalFieldName = "ORD_LOC";
                Globals.BacLinkFields[fieldNumber.LocationType].ImportField.LocalFieldName = "PTY";
                Globals.BacLinkFields[fieldNumber.Department].ImportField.LocalFieldName = "SRV";
                Globals.BacLinkFields[fieldNumber.SpecimenDate].ImportField.LocalFieldName = "DRAWN_DATE";
                Globals.BacLinkFields[fieldNumber.SpecimenType].ImportField.LocalFieldName = "CULTURE_MNEMONIC";
                Globals.BacLinkFields[fieldNumber.Organism].ImportField.LocalFieldName = "EXTENDED_OBSERVATION";
                Globals.BacLinkFields[fieldNumber.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.BetaLactamase].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Comment].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Origin].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.TestMethod].ImportField.LocalFieldName = "TEST_METHOD";
                // Sets the export widths of the specimen number and location fields. These are the
                // only dbLength values this method changes for existing fields.
                Globals.BacLinkFields[fieldNumber.SpecimenNumber].ExportField.dbLength = 15;
                Globals.BacLinkFields[fieldNumber.Location].ExportField.dbLength = 10;
                // Slot 1 is the only drug layout. Its columns give the test name, the measured
                // result and the interpretation. Assigning the local back to slot 1 afterwards
                // makes sure the array holds the edited values.
                Type_ImportAntibioticFields fields = Globals.ImportFileDrugs[1];
                fields.DrugNameField = "TEST_NAME";
                fields.DrugResultField = "MEASUREMENT";
                fields.DrugQualResultField = "INTERPRETATION";
                fields.DrugTestMethod = -1;
                Globals.ImportFileDrugs[1] = fields;
                // num3 must equal the number of DefineBacLinkField calls below. Worked example:
                // with an old upper bound of 40, the array grows to length 47, so indices up to 46
                // exist for the six new fields. Array.Resize keeps the existing entries, so the
                // standard fields set above are not lost.
                int num3 = 6;
                int num4 = Information.UBound(Globals.BacLinkFields, 1);
                Array.Resize<Type_ImportExportFields>(ref Globals.BacLinkFields, (num4 + num3) + 1);
                // num4 starts at the old upper bound and is passed by ref to PlusPlus before each
                // definition. Each new field is stored at the index that call returns. The resize
                // above must come first, or these indices would lie past the end of the array.
                int num = PlusPlus(ref num4);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "INST", "INST", "INST", "TEXT", 2, string.Empty, ref objSpecimenDictionary, ref info2, true, true, "", "");
                num = PlusPlus(ref num4);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "FACILITY", "FACILITY", "FACILITY", "TEXT", 4, string.Empty, ref objSpecimenDictionary, ref info2, true, true, "", "");
                num = PlusPlus(ref num4);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "CLIENT", "CLIENT", "CLIENT", "TEXT", 5, string.Empty, ref objSpecimenDictionary, ref info2, true, true, "", "");
                num = PlusPlus(ref num4);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "LOC", "LOC", "LOC", "TEXT", 10, string.Empty, ref objSpecimenDictionary, ref info2, true, true, "", "");
                num = PlusPlus(ref num4);
                // Unlike its neighbours, DISPLAY_SOURCE passes a shorter third name, DSP_SOURCE,
                // while the first two arguments stay the full column name.
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "DISPLAY_SOURCE", "DISPLAY_SOURCE", "DSP_SOURCE", "TEXT", 20, string.Empty, ref objSpecimenDictionary, ref info2, true, true, "", "");
                num = PlusPlus(ref num4);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "FT_SOURCE", "FT_SOURCE", "FT_SOURCE", "TEXT", 20, string.Empty, ref objSpecimenDictionary, ref info2, true, true, "", "");
            }

            /// <summary>
            /// Maps the standard fields to the spaced column headers of this export format.
            /// ImportFileDrugs is replaced by a new array with slots 0 to 90, and every entry is
            /// left at its default. Any drug layout or DrugCalnevioCode from an earlier
            /// configuration is therefore dropped, and this method assigns no drug columns.
            /// </summary>
            public static void MicroscanLabproExport()
            {
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[90 + 1];
                Type_StandardFields fieldNumber = Globals.FieldNumber;
                Globals.BacLinkFields[fieldNumber.LastName].ImportField.LocalFieldName = "Last Name";
                Globals.BacLinkFields[fieldNumber.FirstName].ImportField.LocalFieldName = "First Name";
                Globals.BacLinkFields[fieldNumber.FullName].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.PatientNumber].ImportField.LocalFieldName = "Patient ID";
                Globals.BacLinkFields[fieldNumber.SpecimenNumber].ImportField.LocalFieldName = "Specimen";
                Globals.BacLinkFields[fieldNumber.Sex].ImportField.LocalFieldName = "Gender";
                Globals.BacLinkFields[fieldNumber.DateOfBirth].ImportField.LocalFieldName = "Date of Birth";
                Globals.BacLinkFields[fieldNumber.Age].ImportField.LocalFieldName = string.Empty;
                // This is the only method in this class that maps Institution, ESBL and
                // InducibleClindamycin. The other formats leave those entries as they were.
                Globals.BacLinkFields[fieldNumber.Institution].ImportField.LocalFieldName = "Institution";
                Globals.BacLinkFields[fieldNumber.Location].ImportField.LocalFieldName = "Service";
                Globals.BacLinkFields[fieldNumber.LocationType].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Department].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.SpecimenDate].ImportField.LocalFieldName = "Collect Date";
                Globals.BacLinkFields[fieldNumber.SpecimenType].ImportField.LocalFieldName = "Source";
                Globals.BacLinkFields[fieldNumber.Organism].ImportField.LocalFieldName = "Organism";
                Globals.BacLinkFields[fieldNumber.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.BetaLactamase].ImportField.LocalFieldName = "Beta-Lactamase";
                Globals.BacLinkFields[fieldNumber.ESBL].ImportField.LocalFieldName = "Extended Spectrum Beta-Lactamase";
                Globals.BacLinkFields[fieldNumber.InducibleClindamycin].ImportField.LocalFieldName = "Inducible Clindamycin MIC";
                Globals.BacLinkFields[fieldNumber.Comment].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Origin].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.TestMethod].ImportField.LocalFieldName = string.Empty;
                // Gives the same export widths for specimen number and location as
                // CernerMillennium.
                Globals.BacLinkFields[fieldNumber.SpecimenNumber].ExportField.dbLength = 15;
                Globals.BacLinkFields[fieldNumber.Location].ExportField.dbLength = 10;
            }

            /// <summary>
            /// Maps a fixed-position file whose columns are called "FIELD n". Drug slots are kept
            /// only while they already carry a CALNEVIO code, unless InitializeAntibiotics forces all
            /// 32 to be mapped.
            /// </summary>
            public static void MicroscanKentai(bool InitializeAntibiotics)
            {
                // num counts the drug slots that stay mapped, and flag ends the scan. Together
                // they decide the final size of ImportFileDrugs.
                int num = 0;
                bool flag = false;

                int drugLayoutCount = 0x20;
                // Array.Resize keeps the existing entries up to slot 32, including any
                // DrugCalnevioCode they carry. Any slot added by the resize starts at its default
                // with no code, and so ends the scan below unless InitializeAntibiotics is true.
                // If the array was null, Array.Resize creates a new one.
                Array.Resize<Type_ImportAntibioticFields>(ref Globals.ImportFileDrugs, drugLayoutCount + 1);
                Type_StandardFields fieldNumber = Globals.FieldNumber;
                Globals.BacLinkFields[fieldNumber.LastName].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.FirstName].ImportField.LocalFieldName = string.Empty;
                // The columns are numbered positions. Patient and specimen data use FIELD 1 to
                // FIELD 12 and the organism uses FIELD 20. The drug loop takes FIELD 23 to FIELD
                // 54 for results and FIELD 55 to FIELD 86 for qualitative results.
                Globals.BacLinkFields[fieldNumber.FullName].ImportField.LocalFieldName = "FIELD 3";
                Globals.BacLinkFields[fieldNumber.PatientNumber].ImportField.LocalFieldName = "FIELD 2";
                Globals.BacLinkFields[fieldNumber.SpecimenNumber].ImportField.LocalFieldName = "FIELD 1";
                Globals.BacLinkFields[fieldNumber.Sex].ImportField.LocalFieldName = "FIELD 4";
                Globals.BacLinkFields[fieldNumber.DateOfBirth].ImportField.LocalFieldName = "FIELD 5";
                Globals.BacLinkFields[fieldNumber.Age].ImportField.LocalFieldName = "FIELD 6";
                Globals.BacLinkFields[fieldNumber.Location].ImportField.LocalFieldName = "FIELD 7";
                Globals.BacLinkFields[fieldNumber.Department].ImportField.LocalFieldName = "FIELD 8";
                Globals.BacLinkFields[fieldNumber.LocationType].ImportField.LocalFieldName = "FIELD 9";
                Globals.BacLinkFields[fieldNumber.SpecimenDate].ImportField.LocalFieldName = "FIELD 12";
                Globals.BacLinkFields[fieldNumber.SpecimenType].ImportField.LocalFieldName = "FIELD 10";
                Globals.BacLinkFields[fieldNumber.Organism].ImportField.LocalFieldName = "FIELD 20";
                Globals.BacLinkFields[fieldNumber.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.BetaLactamase].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Comment].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Origin].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.TestMethod].ImportField.LocalFieldName = string.Empty;
                // Only Department and LocationType get export widths in this format.
                Globals.BacLinkFields[fieldNumber.Department].ExportField.dbLength = 10;
                Globals.BacLinkFields[fieldNumber.LocationType].ExportField.dbLength = 6;
                // After the resize above, num4 is 32.
                int num4 = Information.UBound(Globals.ImportFileDrugs, 1);
                int index = 1;
                // The loop stops at the first slot without a CALNEVIO code. Later slots are never
                // examined even if they have codes, so the configured drugs must be contiguous
                // from slot 1.
                while (index <= num4)
                {
                    var field = Globals.ImportFileDrugs[index];
                    // The non-short-circuit | evaluates both operands. The slot is kept when it
                    // has a code or when InitializeAntibiotics is true, so a true flag keeps all
                    // 32 slots.
                    if (!string.IsNullOrEmpty(field.DrugCalnevioCode) | InitializeAntibiotics)
                    {
                        field.DrugNameField = string.Empty;
                        // Worked example: index 1 maps to FIELD 23 and FIELD 55, and index 32 maps
                        // to FIELD 54 and FIELD 86. The 32-column gap keeps the two ranges from
                        // overlapping. DrugNameField is emptied, so no column is named for the
                        // drug.
                        field.DrugResultField = "FIELD " + (22 + index).ToString();
                        field.DrugQualResultField = "FIELD " + (54 + index).ToString();
                        field.DrugTestMethod = 1;
                        Globals.ImportFileDrugs[index] = field;
                        num++;
                    }
                    else
                    {
                        // Setting flag makes the check below end the loop on this slot, without
                        // counting it.
                        flag = true;
                    }
                    if (flag)
                    {
                        break;
                    }
                    index++;
                }
                // Trims the array to the slots counted. Worked example: if slots 1 to 3 have codes
                // and slot 4 has none, num is 3 and the array keeps slots 0 to 3. With
                // InitializeAntibiotics true, num is 32 and the length stays 33.
                Array.Resize<Type_ImportAntibioticFields>(ref Globals.ImportFileDrugs, num + 1);
            }

            /// <summary>
            /// Only marks the Animal field for display and export. Its column name, every other
            /// field and the drug table keep whatever earlier code set.
            /// </summary>
            public static void MicroscanInterface()
            {
                Type_StandardFields fieldNumber = Globals.FieldNumber;
                Globals.BacLinkFields[fieldNumber.Animal].ImportField.IncludeInDisplay = true;
                Globals.BacLinkFields[fieldNumber.Animal].ImportField.IncludeInExport = true;
            }

            /// <summary>
            /// Maps the standard fields to names returned by GetJapaneseStringsMAE and trims the
            /// drug table with the same counting rule as MicroscanKentai. Unlike that method, it
            /// assigns no drug columns, so kept slots retain their existing values.
            /// </summary>
            public static void MicroscanMAE(bool InitializeAntibiotics)
            {
                int drugLayoutCount = 0x20;
                Array.Resize<Type_ImportAntibioticFields>(ref Globals.ImportFileDrugs, drugLayoutCount + 1);
                int num = 0;
                bool flag = false;
                Type_StandardFields fieldNumber = Globals.FieldNumber;
                Globals.BacLinkFields[fieldNumber.LastName].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.FirstName].ImportField.LocalFieldName = string.Empty;
                // source is reused for each helper call. The helper receives the CommonFields
                // constant for the field rather than a literal header name.
                string source = CommonFields.Origin.FullName;

                Globals.BacLinkFields[fieldNumber.FullName].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMAE(source);
                Globals.BacLinkFields[fieldNumber.PatientNumber].ImportField.LocalFieldName = "ID";
                source = CommonFields.Specimen.SpecimenNumber;
                Globals.BacLinkFields[fieldNumber.SpecimenNumber].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMAE(source);
                Globals.BacLinkFields[fieldNumber.Sex].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.DateOfBirth].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Age].ImportField.LocalFieldName = string.Empty;
                source = CommonFields.Location.Ward;
                Globals.BacLinkFields[fieldNumber.Location].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMAE(source);
                source = CommonFields.Location.Department;
                Globals.BacLinkFields[fieldNumber.Department].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMAE(source);
                Globals.BacLinkFields[fieldNumber.LocationType].ImportField.LocalFieldName = string.Empty;
                source = CommonFields.Specimen.SpecimenDate;
                Globals.BacLinkFields[fieldNumber.SpecimenDate].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMAE(source);
                source = CommonFields.Specimen.SpecimenType;
                Globals.BacLinkFields[fieldNumber.SpecimenType].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMAE(source);
                source = CommonFields.Microbiology.Organism;
                Globals.BacLinkFields[fieldNumber.Organism].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMAE(source);
                Globals.BacLinkFields[fieldNumber.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.BetaLactamase].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Comment].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Origin].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.TestMethod].ImportField.LocalFieldName = string.Empty;
                // Location and Department both get an export width of 16 here. The Kentai format
                // sets different fields and widths.
                Globals.BacLinkFields[fieldNumber.Location].ExportField.dbLength = 0x10;
                Globals.BacLinkFields[fieldNumber.Department].ExportField.dbLength = 0x10;
                // num4 is 32 after the resize at the top of the method.
                int num4 = Information.UBound(Globals.ImportFileDrugs, 1);
                int index = 1;
                // Same stopping rule as MicroscanKentai: counting ends at the first slot with no
                // CALNEVIO code unless InitializeAntibiotics is set.
                while (index <= num4)
                {
                    var field = Globals.ImportFileDrugs[index];
                    if (!string.IsNullOrEmpty(field.DrugCalnevioCode) | InitializeAntibiotics)
                    {
                        // The slot is only counted. Its column names are left exactly as they were
                        // before this call.
                        num++;
                    }
                    else
                    {
                        flag = true;
                    }
                    if (flag)
                    {
                        break;
                    }
                    index++;
                }
                // Trims the array to the counted slots. For example, three coded slots followed by
                // an empty one leave slots 0 to 3. A true InitializeAntibiotics keeps all 33.
                Array.Resize<Type_ImportAntibioticFields>(ref Globals.ImportFileDrugs, num + 1);
            }

            /// <summary>
            /// Does the same as MicroscanMAE, with two differences: column names come from
            /// GetJapaneseStringsMic2000, and Department is not mapped.
            /// </summary>
            public static void Mic2000(bool InitializeAntibiotics)
            {
                int drugLayoutCount;
                int num = 0;
                bool flag = false;
                drugLayoutCount = 0x20;
                Array.Resize<Type_ImportAntibioticFields>(ref Globals.ImportFileDrugs, drugLayoutCount + 1);
                Type_StandardFields fieldNumber = Globals.FieldNumber;
                Globals.BacLinkFields[fieldNumber.LastName].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.FirstName].ImportField.LocalFieldName = string.Empty;
                string source = CommonFields.Origin.FullName;
                // source is passed by ref, so the helper may change it. Because source is
                // reassigned before each later call, such a change never reaches the next lookup.
                Globals.BacLinkFields[fieldNumber.FullName].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMic2000(ref source);
                Globals.BacLinkFields[fieldNumber.PatientNumber].ImportField.LocalFieldName = "ID";
                source = CommonFields.Specimen.SpecimenNumber;
                Globals.BacLinkFields[fieldNumber.SpecimenNumber].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMic2000(ref source);
                Globals.BacLinkFields[fieldNumber.Sex].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.DateOfBirth].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Age].ImportField.LocalFieldName = string.Empty;
                source = CommonFields.Location.Ward;
                Globals.BacLinkFields[fieldNumber.Location].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMic2000(ref source);
                // Department has no source column here, yet its export width is still set below.
                Globals.BacLinkFields[fieldNumber.Department].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.LocationType].ImportField.LocalFieldName = string.Empty;
                source = CommonFields.Specimen.SpecimenDate;
                Globals.BacLinkFields[fieldNumber.SpecimenDate].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMic2000(ref source);
                source = CommonFields.Specimen.SpecimenType;
                Globals.BacLinkFields[fieldNumber.SpecimenType].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMic2000(ref source);
                source = CommonFields.Microbiology.Organism;
                Globals.BacLinkFields[fieldNumber.Organism].ImportField.LocalFieldName = ImportRoutines.GetJapaneseStringsMic2000(ref source);
                Globals.BacLinkFields[fieldNumber.Serotype].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.BetaLactamase].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Comment].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Origin].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.TestMethod].ImportField.LocalFieldName = string.Empty;
                Globals.BacLinkFields[fieldNumber.Location].ExportField.dbLength = 0x10;
                Globals.BacLinkFields[fieldNumber.Department].ExportField.dbLength = 0x10;
                // num4 is 32, the upper bound produced by the resize at the top.
                int num4 = Information.UBound(Globals.ImportFileDrugs, 1);
                int index = 1;
                // The scan ends at the first slot with no DrugCalnevioCode unless
                // InitializeAntibiotics is true, so only an unbroken run of coded slots from slot
                // 1 is kept.
                while (index <= num4)
                {
                    var field = Globals.ImportFileDrugs[index];
                    if (!string.IsNullOrEmpty(field.DrugCalnevioCode) | InitializeAntibiotics)
                    {
                        num++;
                    }
                    else
                    {
                        flag = true;
                    }
                    if (flag)
                    {
                        break;
                    }
                    index++;
                }
                // For example, if only slot 1 has a code, the array ends with slots 0 and 1. If
                // slot 1 has none and the flag is false, only slot 0 remains.
                Array.Resize<Type_ImportAntibioticFields>(ref Globals.ImportFileDrugs, num + 1);
            }

            /// <summary>
            /// Replaces both global tables outright instead of editing them, so every field and
            /// drug layout set before this call is discarded. The field table is rebuilt from the
            /// 27 definitions below, and one drug layout is set.
            /// </summary>
            public static void NARMS()
            {
                DictionaryInfo info = default(DictionaryInfo);
                DictionaryInfo info2 = default(DictionaryInfo);
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[1 + 1];
                // The table has 28 slots for 27 definitions. Adding a definition below without
                // enlarging this array would index past its end.
                Globals.BacLinkFields = new Type_ImportExportFields[27 + 1];

                // fieldnum starts at 0 and is passed by ref to PlusPlus before each definition.
                // Each field is stored at the index that call returns, so the order of the calls
                // fixes each field's position.
                int fieldnum = 0;

                int num = PlusPlus(ref fieldnum);
                // The input column Sample_number feeds two fields: this patient number field and
                // the specimen number field defined further down.
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Sample_number", "Patient number", CommonFields.Origin.PatientID, "TEXT", 20, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "System", "System", "SYSTEM", "TEXT", 6, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Study", "Study", "STUDY", "TEXT", 10, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Year", "Year", "YEAR", "TEXT", 4, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Lab_section", "Lab_section", "LABSECTION", "TEXT", 5, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Isolate_number", "Isolate_number", CommonFields.Hidden.IsolateNumber, "TEXT", 20, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Sample_number", "Specimen number", "SPECNUM", "TEXT", 20, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Organism", "Organism", CommonFields.Microbiology.Organism, "TEXT", 3, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Genus", "Genus", "GENUS", "TEXT", 20, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Species", "Animal species", VetFields.AnimalSpecies, "TEXT", 30, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Serotype", "Serotype", CommonFields.Microbiology.Serotype, "TEXT", 30, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Phagetype", "Phagetype", "PHAGETYPE", "TEXT", 10, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                // The three date fields are the only DATE entries. They pass the format "M/D/Y",
                // while every TEXT field passes an empty format.
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Date_collected", "Specimen date", CommonFields.Specimen.SpecimenDate, "DATE", 8, "M/D/Y", ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Date_cultured", "Date_cultured", "DATE_CULT", "DATE", 8, "M/D/Y", ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Date_AST", "Date_AST", CommonFields.Microbiology.AST_Date, "DATE", 8, "M/D/Y", ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Status", "Status", "STATUS", "TEXT", 15, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Category", "Category", "CATEGORY", "TEXT", 15, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Source_species", "Source_species", "SOURCESPEC", "TEXT", 20, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Product_class", "Product_class", "PROD_CLASS", "TEXT", 20, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Sample_type", "Sample_type", "SAMP_TYPE", "TEXT", 20, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Region", "Region", "REGION", "TEXT", 2, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Set", "Set", "SET", "TEXT", 2, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Size", "Size", "SIZE", "TEXT", 10, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Isolation_method", "Isolation_method", "ISOL_METH", "TEXT", 4, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "Exclude", "Exclude", "EXCLUDE", "TEXT", 1, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "PLATECFG", "Plate_configuration", "PLATECFG", "TEXT", 8, string.Empty, ref info, ref info2, true, true, "", "");
                num = PlusPlus(ref fieldnum);
                // TESTTYPE is the only definition that passes false for both boolean arguments.
                // Every other field here passes true.
                modDatabaseRoutines.DefineBacLinkField(num, ref Globals.BacLinkFields, "TESTTYPE", "TESTTYPE", CommonFields.Microbiology.TestMethod, "TEXT", 1, string.Empty, ref info, ref info2, false, false, "", "");
                // Slot 1 is the only drug layout, with the drug in TEST, the result in RSLT and
                // the qualitative result in CONCL. Its DrugTestMethod value matches
                // CernerMillennium.
                Type_ImportAntibioticFields drugs = Globals.ImportFileDrugs[1];
                drugs.DrugNameField = "TEST";
                drugs.DrugResultField = "RSLT";
                drugs.DrugQualResultField = "CONCL";
                drugs.DrugTestMethod = -1;
                Globals.ImportFileDrugs[1] = drugs;

            }
        }
    }
}
