/*
 * Builds arrays of DataField records from rows of a field-definitions table, fills single records
 * from loose values, and supplies small string helpers and a routine that maps an organism to a
 * numbered panel. Both table readers leave slot 0 of a fresh array at its default and fill from
 * slot 1 upward, so a record's array position is also its DictFieldNumber and the value stored in
 * the name collection. ReadModuleFields works on a table it is given, filtered to one module.
 * ReadDataFieldNames reads every row of the shared s_dataFieldsTable. GetPanel decides first by
 * the organism's TypeValue, then by its code, then by its genus code.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using static CALNEVIO.Globals;

namespace CALNEVIO
{
    internal static partial class modDatabaseTools
    {
        /// <summary>
        /// Fills TheModuleFields from the rows of one module and returns true on every path that
        /// completes; bad lengths, types and sections are replaced by defaults rather than
        /// rejected.
        /// </summary>
        public static bool ReadModuleFields(DataTable dataFieldsTable, string TheModule, ref DataField[] TheModuleFields, bool appendFields = false)
        {
            // Only rows for this module with a non-empty Field_Name are read; the module value is
            // escaped because it is placed inside quotes in the filter expression.
            DataView dvCurrentFields = new DataView(dataFieldsTable)
            {
                RowFilter = string.Format("[Module] = '{0}' AND [Field_Name] <> ''", TheModule.EscapeRowFilterTerm())
            };

            // idx is the last slot already filled, and each row advances it by one before writing.
            int idx;
            if (appendFields)
            {
                // In append mode writing starts just past the existing last element, e.g. a
                // length-4 array (slots 0..3) plus 2 rows: idx starts at 3, the array grows to 6,
                // and the rows land in slots 4 and 5.
                idx = TheModuleFields.Count() - 1;
                Array.Resize(ref TheModuleFields, idx + dvCurrentFields.Count + 1);
            }
            else
            {
                idx = 0;
                // One extra slot because slot 0 is left unfilled; the rows occupy 1..Count.
                TheModuleFields = new DataField[dvCurrentFields.Count + 1];
            }

            foreach (DataRowView dr in dvCurrentFields)
            {
                idx++;
                string dbName = ValidateDBaseFieldName(DatabaseHelper.NullSafeString(dr.Row["Field_Name"])).NullSafeUpperInvariant();
                string dbDesc = DatabaseHelper.NullSafeString(dr.Row["Field_Desc"]);
                string dbType = DatabaseHelper.NullSafeString(dr.Row["Field_Type"]).NullSafeUpperInvariant();
                // Date fields always get length 8; otherwise Val reads the leading number of the
                // text, so "12abc" gives 12 and an empty or null value gives 0, which becomes 10
                // further down.
                int dbLength = dbType == FieldTypes.Date_ ? 8 : (int)Math.Round(Conversion.Val(string.Format("{0}", dr.Row["Fld_Length"])));
                string dbList = DatabaseHelper.NullSafeString(dr.Row["Code_File"]);
                string codeField = DatabaseHelper.NullSafeString(dr.Row["Code_Field"]).NullSafeUpperInvariant();
                string descField = DatabaseHelper.NullSafeString(dr.Row["Desc_Field"]).NullSafeUpperInvariant();
                string sectn = DatabaseHelper.NullSafeString(dr.Row["Section"]).NullSafeUpperInvariant();
                bool isolateListing = DatabaseHelper.NullSafeBool(dr.Row["ISOLATE_LISTING"]);
                bool Human = DatabaseHelper.NullSafeBool(dr.Row["HUMAN"]);
                bool Animal = DatabaseHelper.NullSafeBool(dr.Row["ANIMAL"]);
                bool Food = DatabaseHelper.NullSafeBool(dr.Row["FOOD"]);
                bool Feed = DatabaseHelper.NullSafeBool(dr.Row["FEED"]);
                bool Plant = DatabaseHelper.NullSafeBool(dr.Row["PLANT"]);
                bool Environment_ = DatabaseHelper.NullSafeBool(dr.Row["ENVIRONMENT"]);

                ref DataField field = ref TheModuleFields[idx];
                field.dbName = dbName;
                field.Description = dbDesc;
                // Any type other than Text or Date_, including an empty one, is stored as Text.
                field.dbType = dbType == FieldTypes.Text || dbType == FieldTypes.Date_ ? dbType : FieldTypes.Text;
                // Zero or negative lengths fall back to 10.
                field.dbLength = dbLength > 0 ? dbLength : 10;
                // A section outside the listed ones, or an empty one, is stored as Other; the
                // comparison works because sectn was upper-cased above.
                field.Category = sectn == DataFieldSections.Hidden ||
                                 sectn == DataFieldSections.Origin ||
                                 sectn == DataFieldSections.Location ||
                                 sectn == DataFieldSections.Specimen ||
                                 sectn == DataFieldSections.Microscopy ||
                                 sectn == DataFieldSections.Microbiology ||
                                 sectn == DataFieldSections.Other ||
                                 sectn == DataFieldSections.Disease ||
                                 sectn == DataFieldSections.Farm ||
                                 sectn == DataFieldSections.Treatment ||
                                 sectn == DataFieldSections.RiskFactors ? sectn : DataFieldSections.Other;
                // A ref to the nested CodeList, so the assignments below are made in the record
                // stored in the array and not in a copy.
                ref DictionaryInfo dict = ref field.CodeList;
                // The code-list number equals the record's array position, which is offset by one
                // in append mode.
                dict.DictFieldNumber = idx;
                dict.DictFieldName = dbName;
                // Code-list file details are set only when Code_File is non-empty; otherwise they
                // keep whatever the slot already held.
                if (!string.IsNullOrEmpty(dbList))
                {
                    dict.DictListType = "FILE";
                    // The format follows the file name: SQLite, else comma-separated text, else
                    // dBASE.
                    dict.DictFileFormat = dbList.IsSQLite()
                        ? DataFileFormats.SQLite
                        : dbList.IsText()
                            ? @"TEXT-COMMA"
                            : DataFileFormats.dBASE;
                    dict.DictFilePath = s_applicationCodePath;
                    dict.DictFileName = dbList;
                    dict.DictFieldNameDescription = descField;
                    dict.DictFieldNameCalnevioCode = codeField;
                }

                field.IsolateListing = isolateListing; 

                field.Human = Human;
                field.Animal = Animal;
                field.Food = Food;
                field.Feed = Feed;
                field.Plant = Plant;
                field.Environment = Environment_;
            }
            return true;
        }

        /// <summary>
        /// Rebuilds both outputs from every row of s_dataFieldsTable, with no module filter, and
        /// also builds a name lookup that gives each field's array position as a string.
        /// </summary>
        public static void ReadDataFieldNames(ref Collection TheDataFieldNameCollection, ref DataField[] TheDataFieldNameArray)
        {
            TheDataFieldNameCollection = new Collection();
            // Sized rows + 1 so that slot 0 stays unused and row n goes into slot n.
            TheDataFieldNameArray = new DataField[s_dataFieldsTable.Rows.Count + 1];
            int idx = 0;
            foreach (DataRow dr in s_dataFieldsTable.Rows)
            {
                idx++;
                var dbName = DatabaseHelper.NullSafeString(dr["Field_Name"]).NullSafeUpperInvariant();
                var dbDesc = DatabaseHelper.NullSafeString(dr["Field_Desc"]);
                var sectn = DatabaseHelper.NullSafeString(dr["Section"]);
                var dbList = DatabaseHelper.NullSafeString(dr["Code_File"]).NullSafeUpperInvariant();
                var codeField = DatabaseHelper.NullSafeString(dr["Code_Field"]).NullSafeUpperInvariant();
                var descField = DatabaseHelper.NullSafeString(dr["Desc_Field"]).NullSafeUpperInvariant();
                var isolateListing = DatabaseHelper.NullSafeBool(dr["ISOLATE_LISTING"]);
                var Human = DatabaseHelper.NullSafeBool(dr["HUMAN"]);
                var Animal = DatabaseHelper.NullSafeBool(dr["ANIMAL"]);
                var Food = DatabaseHelper.NullSafeBool(dr["FOOD"]);
                var Feed = DatabaseHelper.NullSafeBool(dr["FEED"]);
                var Plant = DatabaseHelper.NullSafeBool(dr["PLANT"]);
                var Environment_ = DatabaseHelper.NullSafeBool(dr["ENVIRONMENT"]);

                ref DataField field = ref TheDataFieldNameArray[idx];
                field.dbName = dbName;
                field.Description = dbDesc;
                // The section is stored as read, without the upper-casing or the fallback to Other
                // used by ReadModuleFields.
                field.Category = sectn;
                field.CodeList.DictFilePath = s_applicationCodePath;
                field.CodeList.DictFileName = dbList;
                field.CodeList.DictFieldNameCalnevioCode = codeField;
                field.CodeList.DictFieldNameDescription = descField;
                field.IsolateListing = isolateListing;
                field.Human = Human;
                field.Animal = Animal;
                field.Food = Food;
                field.Feed = Feed;
                field.Plant = Plant;
                field.Environment = Environment_;

                // For a repeated field name only the first row's index is kept; later rows still
                // get array slots but cannot be found through the collection.
                if (!TheDataFieldNameCollection.Contains(dbName))
                    TheDataFieldNameCollection.Add(idx.ToString(), dbName);
            }
        }

        /// <summary>
        /// Returns the item stored under the key converted to a string, or TheItemDefault when the
        /// key is absent; used with the collection above it gives a field's index as text.
        /// </summary>
        public static string GetCollectionItem(Collection TheCollection, string TheCollectionKey, string TheItemDefault)
        {
            if (TheCollection.Contains(TheCollectionKey))
                return Conversions.ToString(TheCollection[TheCollectionKey]);
            else
                return TheItemDefault;
        }

        /// <summary>
        /// Fills FileField[CurrentIndex] from the given values; the caller chooses the slot and
        /// must have sized the array to include it.
        /// </summary>
        public static void DefineDataField(ref int CurrentIndex, ref DataField[] FileField,
            ref string FieldName, ref int FieldLength, ref string FieldType, ref string FieldDescription, ref string FieldCategory,
            ref string ErrorCheckingType, ref string ErrorCheckingFilePath, ref string ErrorCheckingFileName,
            ref string ErrorCodeField, ref string ErrorDescField,
            ref bool Human, ref bool Animal, ref bool Food, ref bool Environment_, ref bool IsolateListing)
        {

            // The name is validated but not upper-cased, unlike the table readers.
            string idxFName = ValidateDBaseFieldName(FieldName);

            ref DataField field = ref FileField[CurrentIndex];
            field.dbName = idxFName;
            field.dbType = FieldType;
            switch (FieldType)
            {
                // Every numeric type gets a fixed width of 20 with scale 5, and the FieldLength
                // passed in is not used for them.
                case var case1 when case1 == FieldTypes.Integer_ || case1 == FieldTypes.Long_ || case1 == FieldTypes.Single_ || case1 == FieldTypes.Double_ || case1 == FieldTypes.Numeric:
                    field.dbLength = 20;
                    field.dbScale = 5;
                    break;
                default:
                    field.dbLength = FieldLength;
                    break;
            }
            field.Category = FieldCategory;
            field.Description = FieldDescription;
            ref DictionaryInfo dict = ref field.CodeList;
            dict.DictFieldNumber = CurrentIndex;
            dict.DictFieldName = idxFName;
            dict.DictListType = ErrorCheckingType;
            if (ErrorCheckingFileName.IsSQLite())
            {
                dict.DictFileFormat = DataFileFormats.SQLite;
            }
            else if (ErrorCheckingFileName.IsText())
            {
                // Text code files here are read as tab-delimited, with the tab stored as the
                // delimiter character; ReadModuleFields labels text files as comma-separated.
                dict.DictFileFormat = @"TEXT-TAB";
                dict.DictFieldDelimiter = @"	".First();
            }
            else
            {
                dict.DictFileFormat = DataFileFormats.dBASE;
            }

            dict.DictFileName = ErrorCheckingFileName;
            dict.DictFilePath = ErrorCheckingFilePath;
            dict.DictFileName = ErrorCheckingFileName;
            dict.DictFilePath = ErrorCheckingFilePath;

            dict.DictFieldNameCalnevioCode = ErrorCodeField;
            dict.DictFieldNameDescription = ErrorDescField;
            // For a FILE code list, a one-element array of default entries is passed with
            // CurrentIndex by reference to SaveNewCodesToTempFile.
            if (dict.DictListType == "FILE")
            {
                var CodesToAdd = new DictionaryEntry[1];
                modConfigurationRoutines.SaveNewCodesToTempFile(ref CurrentIndex, ref CodesToAdd);
            }

            // Feed and Plant are not parameters, so those flags keep the values already in the
            // slot.
            field.Human = Human;
            field.Animal = Animal;
            field.Food = Food;
            field.Environment = Environment_;
            field.IsolateListing = IsolateListing;
        }

        /// <summary>
        /// Builds an identifier of at most fieldSize characters; a non-blank fullName takes
        /// priority, then "Last,First", then whichever single name is present, and the result is
        /// empty when all three are blank.
        /// </summary>
        public static string GeneratePatientIDFromName(string firstName, string lastName, string fullName, int fieldSize)
        {
            if (string.IsNullOrWhiteSpace(firstName) && string.IsNullOrWhiteSpace(lastName) && string.IsNullOrWhiteSpace(fullName))
                return string.Empty;

            string res;
            if (!string.IsNullOrWhiteSpace(fullName))
            {
                res = fullName.Trim();
            }
            else if (!string.IsNullOrWhiteSpace(firstName) && !string.IsNullOrWhiteSpace(lastName))
            {
                // The check uses untrimmed lengths; when the names are too long only the last name
                // is cut to 10 characters. Example: "Ann" and a 20-character last name with
                // fieldSize 15 give 3+20+1=24 > 15, so the last name is cut to its first 10
                // characters and the result is 14 characters.
                if (firstName.Length + lastName.Length + 1 > fieldSize)
                    lastName = lastName.Substring(0, Math.Min(lastName.Length, 10)).Trim();

                res = string.Format("{0},{1}", lastName, firstName).Trim();
            }
            else
            {
                res = !string.IsNullOrWhiteSpace(firstName) ? firstName.Trim() : lastName.Trim();
            }
            // Any result still longer than fieldSize is cut to that length and trimmed again.
            return (res.Length > fieldSize) ? res.Substring(0, fieldSize).Trim() : res;
        }

        /// <summary>
        /// Lowers only the characters that match s_uppercaseAtoZRegex; all other characters are
        /// left as they are, and no work is done when the string has no upper-case letters.
        /// </summary>
        public static string SmartLowerCase(string Word)
        {
            // only lowercase the upper case letters within a string
            if (Word.NullSafeLowerInvariant() != Word)
            {
                // Positions are 1-based because Mid and MidStmtStr use Visual Basic indexing; the
                // length is read once, which is sound because each replacement is one character
                // for one.
                int wordLoop = 1, WordLength = Strings.Len(Word);
                for (int w = wordLoop; w <= WordLength; w++)
                {
                    string letter = Strings.Mid(Word, w, 1);
                    if (s_uppercaseAtoZRegex.IsMatch(letter))
                    {
                        // convert to lower case
                        string lcLetter = letter.NullSafeLowerInvariant();
                        // Overwrites the single character at position w in place inside Word.
                        StringType.MidStmtStr(ref Word, w, 1, lcLetter);
                    }
                }
            }
            return Word;
        }

        /// <summary>
        /// Mirror of SmartLowerCase: raises only the characters that match s_lowercaseAtoZRegex.
        /// </summary>
        public static string SmartUpperCase(string Word)
        {
            if (Word.NullSafeUpperInvariant() != Word)
            {
                int wordLoop = 1, WordLength = Strings.Len(Word);
                for (int w = wordLoop; w <= WordLength; w++)
                {
                    string letter = Strings.Mid(Word, w, 1);
                    if (s_lowercaseAtoZRegex.IsMatch(letter))
                    {
                        // convert to upper case
                        string ucLetter = letter.NullSafeUpperInvariant();
                        StringType.MidStmtStr(ref Word, w, 1, ucLetter);
                    }
                }
            }
            return Word;
        }

        /// <summary>
        /// Adds the platform directory separator if it is missing, e.g. on Windows "C:\Data"
        /// becomes "C:\Data\"; null or blank paths are returned unchanged.
        /// </summary>
        public static string FixPathName(string folderPath)
        {
            //check that last character is \, or append it.
            return (!String.IsNullOrWhiteSpace(folderPath) && !folderPath.EndsWith(Path.DirectorySeparatorChar + ""))
                ? folderPath + Path.DirectorySeparatorChar : folderPath;
        }

        /// <summary>
        /// Sets Panel from the organism's TypeValue, code, genus code and the specimen type; a
        /// blank organism code forces TypeValue to -1, which leads to Panel 0.
        /// </summary>
        public static void GetPanel(ref int Panel, ref Organism TheOrganism, ref string SpecimenTypeLocal)
        {
            if (string.IsNullOrWhiteSpace(TheOrganism.Code))
                TheOrganism.TypeValue = -1;

            // For country code ARG with specimen type "99", TypeValue is set to -1 and the method
            // returns before Panel is assigned, so Panel keeps the caller's value.
            if (Globals.Laboratory.CountryCode == "ARG" && SpecimenTypeLocal == @"99")
            {
                TheOrganism.TypeValue = -1;
                return;
            }

            switch (TheOrganism.TypeValue)
            {
                case 0: // gram positive
                    // For gram positives, a urine specimen decides first, so panel 6 is used
                    // whatever the organism code.
                    if (IsUrine(ref SpecimenTypeLocal))
                    {
                        Panel = 6;
                    }
                    else if (TheOrganism.Code == "spn")
                    {
                        Panel = 3;
                    }
                    else
                    {
                        switch (TheOrganism.GenusCode.NullSafeUpperInvariant())
                        {
                            case "STR":
                                // Streptococci are split by whether Groups contains SVI: 4 if it
                                // does, 2 otherwise.
                                if (TheOrganism.Groups.Contains("SVI"))
                                    Panel = 4;
                                else
                                    Panel = 2;

                                break;
                            case "ENT":
                                Panel = 5; // Enterococcus
                                break;
                            default:
                                Panel = 1;
                                break;
                        }
                    }
                    break;
                case 1: // gram negative

                    // Codes ngo and nme are matched exactly, so they win over any genus rule.
                    switch (TheOrganism.Code)
                    {
                        case "ngo":
                            Panel = 15;
                            break;
                        case "nme":
                            Panel = 16;
                            break;
                        default:
                            switch (TheOrganism.GenusCode.NullSafeUpperInvariant())
                            {
                                case "SAL":
                                    Panel = 9; // Salm
                                    break;
                                case "SHI":
                                    Panel = 10; // Shigella
                                    break;
                                case "HA-":
                                    Panel = 13; // H. influenzae, H. parainfluenzae
                                    break;
                                case "CAM":
                                    Panel = 14; // Campylobacter
                                    break;
                                case "PS-":
                                    Panel = 11; // Pseudomonas
                                    break;
                                // These genera, like the longer list below, share panel 12.
                                case "AC-":
                                case "MO-":
                                case "BUK":
                                case "STE":
                                    Panel = 12;
                                    break;
                                case "RAL":
                                case "OLI":
                                case "COM":
                                case "SHE":
                                case "WEE":
                                case "ACH":
                                case "OCH":
                                case "SPH":
                                case "ACX":
                                case "AGR":
                                case "BER":
                                case "MYR":
                                case "ALC":
                                case "BRV":
                                case "CHB":
                                case "MEB":
                                case "SPB":
                                case "EMP":
                                case "FLA":
                                case "PSY":
                                case "ROS":
                                case "ELZ":
                                    Panel = 12; //non-grouped
                                    break;
                                default: // non-grouped
                                    // Any other gram-negative genus gets panel 8 for urine
                                    // specimens and 7 for all others.
                                    Panel = IsUrine(ref SpecimenTypeLocal) ? 8 : 7;
                                    break;
                            }
                            break;
                    }

                    break;
                case 2: // yeast
                    Panel = 17; // yeast
                    break;
                case 3: // anaero
                    Panel = 18; // anaero
                    break;
                case 4: // myco
                    Panel = 19; // myco
                    break;
                case 5: // other
                    Panel = 20; // other
                    break;
                default: // non-grouped
                    // Any TypeValue outside 0..5, including -1, gives panel 0.
                    Panel = 0;
                    break;
            }
        }
    }
}
