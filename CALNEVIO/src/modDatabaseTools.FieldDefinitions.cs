/*
 * Turns rows of a field-definition DataTable into DataField entries. Each entry gets a name, type,
 * length, section and code-list settings, and the entries are stored in 1-based arrays where slot
 * 0 stays empty. ReadModuleFields fills one module's fields and can append them to an existing
 * array. ReadDataFieldNames reads every row and also builds a name-to-row-index collection, and
 * GetCollectionItem reads that kind of collection back with a default. DefineDataField fills one
 * slot directly from caller-supplied values. The remaining methods do not use this state: they
 * build a patient ID from name parts, change the case of characters that match a regex, end a
 * folder path with a separator, and map organism type, codes and specimen type to a panel number.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using DictionaryEntry = TorroTec.DictionaryInfoEntry;

namespace CALNEVIO
{
    /// <summary>
    /// Database tools methods for field definition and manipulation
    /// </summary>
    static partial class modDatabaseTools
    {
        /// <summary>
        /// Reads a module's field definitions from the metadata DataTable into <paramref name="TheModuleFields"/> in place.
        /// If <paramref name="appendFields"/> is true, preserves existing entries and appends new ones after them;
        /// otherwise replaces the entire array.
        /// </summary>
        /// <param name="dataFieldsTable">Source <see cref="System.Data.DataTable"/> holding the field definitions.</param>
        /// <param name="TheModule">Module name used as the filter key.</param>
        /// <param name="TheModuleFields">
        /// The array of <see cref="TorroTec.DataField"/> to populate or append to.
        /// For new entries the array is enlarged to match the number of matching fields.
        /// </param>
        /// <param name="appendFields">
        /// When <c>true</c>, appends matched fields after any existing <see cref="TorroTec.DataField"/> entries;
        /// when <c>false</c>, rebuilds the whole array.
        /// </param>
        /// <returns><c>true</c> if fields were read successfully.</returns>
        /// <remarks>
        /// Field types other than <see cref="TorroTec.FieldTypes.Text"/> and <see cref="TorroTec.FieldTypes.Date_"/>
        /// are normalized to <see cref="TorroTec.FieldTypes.Text"/>, with length 10 as the fallback.
        /// <see cref="TorroTec.FieldTypes.Date_"/> is stored with a fixed length of 8. All other types
        /// keep the length defined in the dictionary.
        /// <para>
        /// Recognized <see cref="TorroTec.DataFieldSections"/> values are stored as-is; any unrecognized or blank
        /// value becomes <see cref="TorroTec.DataFieldSections.Other"/>.
        /// </para>
        /// <para>
        /// When a code-list file is defined, <c>FileFormat</c> is set from the file name:
        /// <see cref="TorroTec.DataFileFormats.SQLite"/> for SQLite files, <c>"TEXT-COMMA"</c> for text files,
        /// and <see cref="TorroTec.DataFileFormats.dBASE"/> otherwise.
        /// </para>
        /// </remarks>
        public static bool ReadModuleFields(System.Data.DataTable dataFieldsTable, string TheModule, ref TorroTec.DataField[] TheModuleFields, bool appendFields = false)
        {
            // The filter keeps only rows for this module that have a non-empty Field_Name. The
            // module name goes through EscapeRowFilterTerm before it is placed between the quotes
            // of the filter expression.
            var dataFieldsView = new System.Data.DataView(dataFieldsTable);
            dataFieldsView.RowFilter = string.Format("[Module] = '{0}' AND [Field_Name] <> ''", TorroTec.String_Ext.EscapeRowFilterTerm(TheModule));

            // Determine where field count is & where the new data goes
            int TheFieldCount;
            int ModuleFieldIndex;

            // This method never fills slot 0; entries occupy 1..Count. In append mode
            // TheFieldCount is the last used index (Length - 1), the array grows by the number of
            // matching rows, and writing resumes right after the last entry. Example: length 4
            // with slots 1-3 used and 2 matching rows gives TheFieldCount 3 and new length 6, and
            // the rows go to slots 4 and 5. Count() on a null array throws, so append mode needs
            // an existing array.
            if (appendFields)
            {
                TheFieldCount = TheModuleFields.Count() - 1;
                Array.Resize(ref TheModuleFields, (TheFieldCount + dataFieldsView.Count + 1));
                ModuleFieldIndex = TheFieldCount;
            }
            else
            {
                // Rebuild mode discards the old array. Its length is the row count plus one so the
                // 1-based slots fit: 5 rows give length 6, filled 1..5.
                ModuleFieldIndex = 0;
                TheModuleFields = new TorroTec.DataField[(dataFieldsView.Count + 1)];
            }

            // Process each field
            foreach (System.Data.DataRowView dataRowView in dataFieldsView)
            {
                // The index is incremented before it is used. On rebuild the first row lands in
                // slot 1; on append it lands in the slot after the last existing entry.
                ModuleFieldIndex++;

                // Read & define this field
                string TheFieldName = TorroTec.String_Ext.NullSafeUpperInvariant(ValidateDBaseFieldName(TorroTec.DatabaseHelper.NullSafeString(dataRowView.Row["Field_Name"])));
                string TheFieldDesc = TorroTec.DatabaseHelper.NullSafeString(dataRowView.Row["Field_Desc"]);

                // The type is upper-cased before it is compared with the FieldTypes constants, so
                // the tests below are exact, case-sensitive equality on the upper-cased text.
                string TheFieldType = TorroTec.String_Ext.NullSafeUpperInvariant(TorroTec.DatabaseHelper.NullSafeString(dataRowView.Row["Field_Type"]));
                int TheFieldLength;
                if (TheFieldType != TorroTec.FieldTypes.Date_)
                {
                    // Conversion.Val reads the leading number of the text form of Fld_Length and
                    // returns 0 when there is none. DBNull formats as an empty string. Math.Round
                    // uses banker's rounding: "12.6" gives 13, "12.5" gives 12, and "abc" gives 0,
                    // which then falls back to 10 below.
                    TheFieldLength = (int)Math.Round(Conversion.Val(string.Format("{0}", dataRowView.Row["Fld_Length"])));
                }
                else
                {
                    // Dates always get length 8, whatever Fld_Length holds.
                    TheFieldLength = 8;
                }

                // Code_File keeps its original case, while the code and description column names
                // read next are upper-cased.
                string TheCodeFile = TorroTec.DatabaseHelper.NullSafeString(dataRowView.Row["Code_File"]);
                string TheFieldDescCode = TorroTec.String_Ext.NullSafeUpperInvariant(TorroTec.DatabaseHelper.NullSafeString(dataRowView.Row["Code_Field"]));
                string TheFieldDescField = TorroTec.String_Ext.NullSafeUpperInvariant(TorroTec.DatabaseHelper.NullSafeString(dataRowView.Row["Desc_Field"]));
                string TheFieldCategory = TorroTec.String_Ext.NullSafeUpperInvariant(TorroTec.DatabaseHelper.NullSafeString(dataRowView.Row["Section"]));
                bool TheIsolateListing = TorroTec.DatabaseHelper.NullSafeBool(dataRowView.Row["ISOLATE_LISTING"]);
                bool TheHuman = TorroTec.DatabaseHelper.NullSafeBool(dataRowView.Row["HUMAN"]);
                bool TheAnimal = TorroTec.DatabaseHelper.NullSafeBool(dataRowView.Row["ANIMAL"]);
                bool TheFood = TorroTec.DatabaseHelper.NullSafeBool(dataRowView.Row["FOOD"]);
                bool TheFeed = TorroTec.DatabaseHelper.NullSafeBool(dataRowView.Row["FEED"]);
                bool ThePlant = TorroTec.DatabaseHelper.NullSafeBool(dataRowView.Row["PLANT"]);
                bool TheEnvironment = TorroTec.DatabaseHelper.NullSafeBool(dataRowView.Row["ENVIRONMENT"]);

                // Fill DataField structure with metadata field information
                ref TorroTec.DataField fieldInfo = ref TheModuleFields[ModuleFieldIndex];
                fieldInfo.dbName = TheFieldName;
                fieldInfo.Description = TheFieldDesc;

                // The switch value is never matched; only the when guards decide. Any type other
                // than Text or Date_, including an empty one, is stored as Text but keeps the
                // length computed above from Fld_Length.
                switch (TheFieldType ?? "")
                {
                    case var _ when TheFieldType == TorroTec.FieldTypes.Text || TheFieldType == TorroTec.FieldTypes.Date_:
                        fieldInfo.dbType = TheFieldType;
                        break;

                    default:
                        // Fallback on text for any unknown FieldTypes
                        fieldInfo.dbType = TorroTec.FieldTypes.Text;
                        break;
                }

                // Zero or negative lengths, as produced by a blank or non-numeric Fld_Length,
                // become 10.
                if (TheFieldLength > 0)
                {
                    fieldInfo.dbLength = TheFieldLength;
                }
                else
                {
                    fieldInfo.dbLength = 10;
                }

                // Normalize Category to a canonical constant so no callers need to access the dictionary
                switch (TheFieldCategory ?? "")
                {
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Hidden:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Origin:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Location:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Specimen:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Microscopy:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Microbiology:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Other:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Disease:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Farm:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.Treatment:
                    case var _ when TheFieldCategory == TorroTec.DataFieldSections.RiskFactors:
                        fieldInfo.Category = TheFieldCategory;
                        break;
                    default:
                        fieldInfo.Category = TorroTec.DataFieldSections.Other;
                        break;
                }

                // Save code list information for this field
                ref TorroTec.DictionaryInfo infoDict = ref fieldInfo.CodeList;
                infoDict.DictFieldNumber = ModuleFieldIndex;
                infoDict.DictFieldName = TheFieldName;
                // When Code_File is blank, the list type, format, path, file name and column names
                // are not assigned here. They keep the default values that a newly created or
                // newly grown slot holds.
                if (!string.IsNullOrEmpty(TheCodeFile))
                {
                    infoDict.DictListType = "FILE";

                    // Set file format from file name
                    if (TorroTec.String_Ext.IsSQLite(TheCodeFile))
                    {
                        infoDict.DictFileFormat = TorroTec.DataFileFormats.SQLite;

                    }
                    else if (TorroTec.String_Ext.IsText(TheCodeFile))
                    {
                        infoDict.DictFileFormat = "TEXT-COMMA";

                    }
                    else
                    {
                        // Default: treat as dBASE (.DBF)
                        infoDict.DictFileFormat = TorroTec.DataFileFormats.dBASE;
                    }

                    // Set DictFilePath to application code folder
                    infoDict.DictFilePath = Globals.s_applicationCodePath;
                    infoDict.DictFileName = TheCodeFile;
                    infoDict.DictFieldNameDescription = TheFieldDescField;
                    infoDict.DictFieldNameCalnevioCode = TheFieldDescCode;
                }

                // The scope flags are copied exactly as NullSafeBool returned them.
                fieldInfo.IsolateListing = TheIsolateListing;
                fieldInfo.Human = TheHuman;
                fieldInfo.Animal = TheAnimal;
                fieldInfo.Food = TheFood;
                fieldInfo.Feed = TheFeed;
                fieldInfo.Plant = ThePlant;
                fieldInfo.Environment = TheEnvironment;
            }
            // The method returns true whenever it completes; a failure surfaces as an exception,
            // never as false.
            return true;
        }

        /// <summary>
        /// Reads all data fields for all modules. Can be used for locating missing codelists, for instance.
        /// </summary>
        /// <param name="TheDataFieldNameCollection">Collection of singleton field names.</param>
        /// <param name="TheDataFieldNameArray">Array of DataFields (output).</param>
        public static void ReadDataFieldNames(ref Microsoft.VisualBasic.Collection TheDataFieldNameCollection, ref TorroTec.DataField[] TheDataFieldNameArray)
        {
            // Initialize output variables
            TheDataFieldNameCollection = new Microsoft.VisualBasic.Collection();
            // Reads every row of the global table with no module filter. The array length is the
            // row count plus one, and slot 0 stays unused, the same 1-based layout
            // ReadModuleFields uses.
            TheDataFieldNameArray = new TorroTec.DataField[(Globals.s_dataFieldsTable.Rows.Count + 1)];

            int FieldIndex = 0;

            // column "ISOLATE_LISTING"
            // column "HUMAN"
            // column "ANIMAL"
            // column "FOOD"
            // column "FEED"
            // column "PLANT"
            // column "ENVIRONMENT"
            // column "Field_Name"
            // column "Field_Desc"
            // column "Section"
            // column "Code_File"
            // column "Code_Field"
            // column "Desc_Field"

            foreach (System.Data.DataRow DataRow in Globals.s_dataFieldsTable.Rows)
            {
                // FieldIndex equals the row's 1-based position in s_dataFieldsTable.Rows. It
                // serves as both the array slot and the value stored in the collection.
                FieldIndex++;
                // Read this field
                string theFieldName = TorroTec.String_Ext.NullSafeUpperInvariant(TorroTec.DatabaseHelper.NullSafeString(DataRow["Field_Name"]));
                string theFieldDescription = TorroTec.DatabaseHelper.NullSafeString(DataRow["Field_Desc"]);
                // Section is stored as read, with no upper-casing and no fallback to Other.
                // Code_File is upper-cased here, unlike in ReadModuleFields.
                string theFieldCategory = TorroTec.DatabaseHelper.NullSafeString(DataRow["Section"]);
                string theErrorCheckingFileName = TorroTec.String_Ext.NullSafeUpperInvariant(TorroTec.DatabaseHelper.NullSafeString(DataRow["Code_File"]));
                string theErrorCodeField = TorroTec.String_Ext.NullSafeUpperInvariant(TorroTec.DatabaseHelper.NullSafeString(DataRow["Code_Field"]));
                string theErrorDescField = TorroTec.String_Ext.NullSafeUpperInvariant(TorroTec.DatabaseHelper.NullSafeString(DataRow["Desc_Field"]));
                bool theIsolateListing = TorroTec.DatabaseHelper.NullSafeBool(DataRow["ISOLATE_LISTING"]);
                bool theHuman = TorroTec.DatabaseHelper.NullSafeBool(DataRow["HUMAN"]);
                bool theAnimal = TorroTec.DatabaseHelper.NullSafeBool(DataRow["ANIMAL"]);
                bool theFood = TorroTec.DatabaseHelper.NullSafeBool(DataRow["FOOD"]);
                bool theFeed = TorroTec.DatabaseHelper.NullSafeBool(DataRow["FEED"]);
                bool thePlant = TorroTec.DatabaseHelper.NullSafeBool(DataRow["PLANT"]);
                bool theEnvironment = TorroTec.DatabaseHelper.NullSafeBool(DataRow["ENVIRONMENT"]);
                // Fill DataField structure with metadata field information
                {
                    // Only the name, description, category, code path, file and column names and
                    // the flags are set. List type, file format, field type, length and
                    // DictFieldNumber stay at their default values.
                    ref TorroTec.DataField dataField = ref TheDataFieldNameArray[FieldIndex];
                    dataField.dbName = theFieldName;
                    dataField.Description = theFieldDescription;
                    dataField.Category = theFieldCategory;
                    dataField.CodeList.DictFilePath = Globals.s_applicationCodePath;
                    dataField.CodeList.DictFileName = theErrorCheckingFileName;
                    dataField.CodeList.DictFieldNameCalnevioCode = theErrorCodeField;
                    dataField.CodeList.DictFieldNameDescription = theErrorDescField;
                    dataField.IsolateListing = theIsolateListing;
                    dataField.Human = theHuman;
                    dataField.Animal = theAnimal;
                    dataField.Food = theFood;
                    dataField.Feed = theFeed;
                    dataField.Plant = thePlant;
                    dataField.Environment = theEnvironment;
                }
                // A field name that appears on several rows is added to the collection once, with
                // the index of its first row stored as a string under the upper-cased name. Later
                // duplicates are still written to the array. Microsoft.VisualBasic.Collection
                // compares keys without regard to case.
                if (!TheDataFieldNameCollection.Contains(theFieldName))
                {
                    TheDataFieldNameCollection.Add(Conversions.ToString(FieldIndex), theFieldName);
                }
            }
        }

        /// <summary>
        /// Returns the item under TheCollectionKey converted with Conversions.ToString, or
        /// TheItemDefault when the key is absent. For a collection built by ReadDataFieldNames, a
        /// field name first seen on row 3 gives "3".
        /// </summary>
        public static string GetCollectionItem(Microsoft.VisualBasic.Collection TheCollection, string TheCollectionKey, string TheItemDefault)
        {

            // Get a requested item from a collection, or if not found return default value

            string TheItem;

            // Contains is checked first because the Collection indexer throws for an unknown key;
            // a missing key therefore yields the default instead.
            if (TheCollection.Contains(TheCollectionKey))
            {
                TheItem = Conversions.ToString(TheCollection[TheCollectionKey]);
            }
            else
            {
                TheItem = TheItemDefault;
            }

            return TheItem;
        }

        /// <summary>
        /// Defines a new <see cref="TorroTec.DataField"/> entry in the <paramref name="FileField"/> array.
        /// Used to build field definitions for databases being loaded, saved, or displayed.
        /// </summary>
        /// <param name="CurrentIndex">
        /// Index into <paramref name="FileField"/> where this field's definition is stored;
        /// also used as <c>DataField.CodeList.DictFieldNumber</c>.
        /// </param>
        /// <param name="FileField">
        /// Array of <see cref="TorroTec.DataField"/> to populate. The entry at <paramref name="CurrentIndex"/>
        /// is updated in place.
        /// </param>
        /// <param name="FieldName">Column name to assign to <c>DataField.dbName</c>.</param>
        /// <param name="FieldLength">Declared column length; ignored for numeric types which use a fixed length of 20.</param>
        /// <param name="FieldType">Field type string; should be one of the <see cref="TorroTec.FieldTypes"/> constants.</param>
        /// <param name="FieldDescription">Human-readable description of the field.</param>
        /// <param name="FieldCategory">Field category.</param>
        /// <param name="ErrorCheckingType">Code-list type: <c>"FILE"</c> for a code-list file.</param>
        /// <param name="ErrorCheckingFilePath">Folder containing the code-list file.</param>
        /// <param name="ErrorCheckingFileName">Code-list file name; the file type determines the <c>FileFormat</c> stored for this entry.</param>
        /// <param name="ErrorCodeField">Name of the column in the code-list file that contains the CALNEVIO code value.</param>
        /// <param name="ErrorDescField">Name of the column in the code-list file that contains the human-readable description.</param>
        /// <param name="Human">Whether this field applies to human patients.</param>
        /// <param name="Animal">Whether this field applies to animal cases.</param>
        /// <param name="Food">Whether this field applies to food samples.</param>
        /// <param name="Environment_">Whether this field applies to environmental samples.</param>
        /// <param name="IsolateListing">Whether this field is shown on the isolate listing.</param>
        /// <remarks>
        /// When <paramref name="ErrorCheckingType"/> is <c>"FILE"</c>, this method calls
        /// <see cref="modConfigurationRoutines.SaveNewCodesToTempFile"/>.
        /// </remarks>

        public static void DefineDataField(ref int CurrentIndex, ref TorroTec.DataField[] FileField, ref string FieldName, ref int FieldLength, ref string FieldType, ref string FieldDescription, ref string FieldCategory, ref string ErrorCheckingType, ref string ErrorCheckingFilePath, ref string ErrorCheckingFileName, ref string ErrorCodeField, ref string ErrorDescField, ref bool Human, ref bool Animal, ref bool Food, ref bool Environment_, ref bool IsolateListing)
        {

            // Defines new field and sets up parameters for view and import operations

            string TheFieldName;
            DictionaryEntry[] DictItems;

            {
                // The ref points at slot CurrentIndex, so FileField must already be large enough
                // for that index or the access throws IndexOutOfRangeException.
                ref var fieldInfo = ref FileField[CurrentIndex];

                // Data base field name
                TheFieldName = ValidateDBaseFieldName(FieldName);
                fieldInfo.dbName = TheFieldName;
                // FieldType is stored exactly as passed, without the upper-casing or the Text
                // fallback that ReadModuleFields applies.
                fieldInfo.dbType = FieldType;

                // Numeric types always get length 20 and scale 5, whatever FieldLength says. Other
                // types take FieldLength as given, with no fallback for zero, and their dbScale is
                // left as it was.
                switch (FieldType ?? "")
                {

                    case var _ when (FieldType == TorroTec.FieldTypes.Integer_):
                    case var _ when (FieldType == TorroTec.FieldTypes.Long_):
                    case var _ when (FieldType == TorroTec.FieldTypes.Single_):
                    case var _ when (FieldType == TorroTec.FieldTypes.Double_):
                    case var _ when (FieldType == TorroTec.FieldTypes.Numeric):
                        {
                            fieldInfo.dbLength = 20;
                            fieldInfo.dbScale = 5;
                            break;
                        }

                    default:
                        {
                            fieldInfo.dbLength = FieldLength;
                            break;
                        }
                }

                // Description and category
                fieldInfo.Category = FieldCategory;
                fieldInfo.Description = FieldDescription;

                // Error checking information

                ref TorroTec.DictionaryInfo TheErrorCheckingFile = ref fieldInfo.CodeList;
                // DictFieldNumber mirrors CurrentIndex, the same slot-index convention
                // ReadModuleFields follows.
                TheErrorCheckingFile.DictFieldNumber = CurrentIndex;
                TheErrorCheckingFile.DictFieldName = TheFieldName;
                TheErrorCheckingFile.DictListType = ErrorCheckingType;
                // The format is chosen from the file name whether or not ErrorCheckingType is
                // "FILE". Text files here are stored as "TEXT-TAB" with a tab delimiter, which
                // differs from the "TEXT-COMMA" assigned in ReadModuleFields.
                if (TorroTec.String_Ext.IsSQLite(ErrorCheckingFileName))
                {
                    // SQLite format (.db files)
                    TheErrorCheckingFile.DictFileFormat = TorroTec.DataFileFormats.SQLite;
                }
                else if (TorroTec.String_Ext.IsText(ErrorCheckingFileName))
                {
                    // Text format (.txt files) - tab-delimited
                    TheErrorCheckingFile.DictFileFormat = "TEXT-TAB";
                    TheErrorCheckingFile.DictFieldDelimiter = '\t';
                }
                else
                {
                    // Legacy dBase format (.DBF files)
                    TheErrorCheckingFile.DictFileFormat = TorroTec.DataFileFormats.dBASE;
                }
                TheErrorCheckingFile.DictFileName = ErrorCheckingFileName;
                TheErrorCheckingFile.DictFilePath = ErrorCheckingFilePath;
                TheErrorCheckingFile.DictFileName = ErrorCheckingFileName;
                TheErrorCheckingFile.DictFilePath = ErrorCheckingFilePath;
                // The code and description column names are stored as given, without upper-casing.
                TheErrorCheckingFile.DictFieldNameCalnevioCode = ErrorCodeField;
                TheErrorCheckingFile.DictFieldNameDescription = ErrorDescField;
                // Only an exact, case-sensitive "FILE" triggers SaveNewCodesToTempFile. The call
                // receives the slot index and a new one-element DictionaryEntry array.
                if (TheErrorCheckingFile.DictListType == "FILE")
                {
                    DictItems = new DictionaryEntry[1];
                    modConfigurationRoutines.SaveNewCodesToTempFile(ref CurrentIndex, ref DictItems);
                }

                // Module code list inclusion flags
                fieldInfo.Human = Human;
                fieldInfo.Animal = Animal;
                fieldInfo.Food = Food;
                fieldInfo.Environment = Environment_;
                fieldInfo.IsolateListing = IsolateListing;
            }
        }

        /// <summary>
        /// Generates a patient (host) ID from available name components when the patient-ID column is empty.
        /// </summary>
        /// <param name="firstName">Patient's first name; may be null or empty.</param>
        /// <param name="lastName">Patient's last name; may be null or empty.</param>
        /// <param name="fullName">Patient's full name; preferred when specified.</param>
        /// <param name="fieldSize">Maximum character length permitted for the resulting ID.</param>
        /// <returns>
        /// A generated patient ID string, truncated to <paramref name="fieldSize"/> if necessary,
        /// or an empty string if all three inputs are blank.
        /// </returns>
        /// <remarks>
        /// The returned string is never longer than <paramref name="fieldSize"/>.
        /// </remarks>
        public static string GeneratePatientIDFromName(string firstName, string lastName, string fullName, int fieldSize)
        {
            // Generate a patient ID from name fields if patient ID is empty
            // Prefer complete name if specified
            // Otherwise prefer last name (max 10 characters), followed by first name
            // Make sure that ID ID field size is respected

            // If all name fields are blank, return empty string
            if (string.IsNullOrWhiteSpace(firstName) && string.IsNullOrWhiteSpace(lastName) && string.IsNullOrWhiteSpace(fullName))
            {
                // Whitespace-only names count as blank, so three such inputs give an empty ID.
                return string.Empty;
            }

            // Build ID string from the data
            string tempPatientID;
            // A non-blank fullName wins even when first and last names are also present; only its
            // surrounding whitespace is removed.
            if (!string.IsNullOrWhiteSpace(fullName))
            {
                tempPatientID = fullName.Trim();
            }
            else if ((!string.IsNullOrWhiteSpace(firstName)) && (!string.IsNullOrWhiteSpace(lastName)))
            {
                // The length test uses the untrimmed lengths plus one for the comma. Example:
                // first "AAA", a 14-character last name and fieldSize 15 give 3 + 14 + 1 = 18 >
                // 15. The last name is cut to 10, and the 14-character result "LLLLLLLLLL,AAA"
                // fits.
                if (((firstName.Length + lastName.Length) + 1) > fieldSize)
                {
                    // Restrict last name to 10 characters
                    lastName = lastName.Substring(0, Math.Min(lastName.Length, 10)).Trim();
                }
                // The parts are joined as last,first with no space. Trim touches only the outer
                // ends, so any whitespace next to the comma stays.
                tempPatientID = string.Format("{0},{1}", lastName, firstName).Trim();
            }
            else if (!string.IsNullOrWhiteSpace(firstName))
            {
                tempPatientID = firstName.Trim();
            }
            else
            {
                // This branch runs only when fullName and firstName are both blank, so the first
                // guard guarantees lastName is non-blank here.
                tempPatientID = lastName.Trim();
            }

            // Return fixed-length string
            if (tempPatientID.Length > fieldSize)
            {
                return tempPatientID.Substring(0, fieldSize).Trim();
            }
            else
            {
                return tempPatientID;
            }
        }


        /// <summary>
        /// Converts the uppercase letters matched by the upper-case pattern in <paramref name="Word"/> to lowercase.
        /// </summary>
        /// <param name="Word">The string to modify.</param>
        /// <returns>
        /// A new string with the matched uppercase letters converted to lowercase,
        /// or the original string if it is already entirely lowercase.
        /// </returns>
        public static string SmartLowerCase(this string Word)
        {

            // Quick exit: if lower-casing the whole string changes nothing, the string is returned
            // without a scan.
            if (TorroTec.String_Ext.NullSafeLowerInvariant(Word) != Word)
            {
                // Walks the string one character at a time using 1-based VB positions
                // (Strings.Mid). Only characters matched by s_uppercaseAtoZRegex are lowered. A
                // character that has a lower-case form but does not match the pattern stays as it
                // is, so the result can still differ from a full lower-case conversion.
                int CharPos = 1;
                int CharLen = Strings.Len(Word);
                while (CharPos <= CharLen)
                {
                    string aChar = Strings.Mid(Word, CharPos, 1);
                    if (s_uppercaseAtoZRegex.IsMatch(aChar))
                    {
                        string lower = TorroTec.String_Ext.NullSafeLowerInvariant(aChar);
                        // MidStmtStr replaces the single character at CharPos in the local copy of
                        // Word. The Mid statement never changes string length, so CharLen stays
                        // valid for the whole loop.
                        StringType.MidStmtStr(ref Word, CharPos, 1, lower);
                    }

                    CharPos++;
                }
            }

            return Word;

        }

        /// <summary>
        /// Converts the lowercase letters matched by the lower-case pattern in <paramref name="Word"/> to uppercase.
        /// </summary>
        /// <param name="Word">The string to modify.</param>
        /// <returns>
        /// A new string with the matched lowercase letters converted to uppercase,
        /// or the original string if it is already entirely uppercase.
        /// </returns>
        public static string SmartUpperCase(string Word)
        {

            // Mirrors SmartLowerCase: the string is returned untouched when upper-casing it
            // changes nothing.
            if (TorroTec.String_Ext.NullSafeUpperInvariant(Word) != Word)
            {
                int CharPos = 1;
                int CharLen = Strings.Len(Word);
                while (CharPos <= CharLen)
                {
                    string aChar = Strings.Mid(Word, CharPos, 1);
                    // Only characters matched by s_lowercaseAtoZRegex are raised; every other
                    // character, including one that has an upper-case form but does not match, is
                    // kept.
                    if (s_lowercaseAtoZRegex.IsMatch(aChar))
                    {
                        string upper = TorroTec.String_Ext.NullSafeUpperInvariant(aChar);
                        StringType.MidStmtStr(ref Word, CharPos, 1, upper);
                    }

                    CharPos++;
                }
            }

            return Word;

        }


        /// <summary>
        /// Normalizes a folder path to ensure it ends with a directory separator character.
        /// </summary>
        /// <param name="folderPath">Folder path to check and potentially modify.</param>
        /// <returns>
        /// <paramref name="folderPath"/> with a trailing <see cref="System.IO.Path.DirectorySeparatorChar"/> appended when needed,
        /// or the original string if it is <c>null</c>, empty, or already ends with the separator.
        /// </returns>
        public static string FixPathName(this string folderPath)
        {
            // Only Path.DirectorySeparatorChar is checked and appended. Example: "C:\Data" becomes
            // "C:\Data\", and "C:\Data\" is returned as it is. A whitespace-only string comes back
            // unchanged, as null and empty strings do.
            if (!string.IsNullOrWhiteSpace(folderPath) && !folderPath.EndsWith(Conversions.ToString(Path.DirectorySeparatorChar)))
            {
                return folderPath + Conversions.ToString(Path.DirectorySeparatorChar);
            }
            else
            {
                return folderPath;
            }
        }


        /// <summary>
        /// Assigns a panel number (0 = unknown) to the current isolate based on organism identity and specimen type.
        /// </summary>
        /// <param name="Panel">
        /// Output panel number.
        /// Set to 0 when the organism type is unknown.
        /// </param>
        /// <param name="TheOrganism">
        /// The <see cref="TorroTec.Organism"/> being evaluated.
        /// Its <c>TypeValue</c> is set to -1 when <c>Code</c> is blank or the country code/specimen type combination
        /// makes panel determination impossible.
        /// </param>
        /// <param name="SpecimenTypeLocal">
        /// The specimen type code for this isolate.
        /// A value of <c>"99"</c> skips panel assignment entirely for Elretia (<c>Globals.Laboratory.CountryCode == "ARG"</c>).
        /// </param>
        public static void GetPanel(ref int Panel, ref TorroTec.Organism TheOrganism, ref string SpecimenTypeLocal)
        {

            // Assigns correct panel to isolate based on organism and body site

            // Test for blank organism code first
            if (string.IsNullOrWhiteSpace(TheOrganism.Code))
            {
                // A blank code sets TypeValue to -1 but does not return. Unless the country check
                // below returns first, -1 reaches the default branch of the switch and Panel
                // becomes 0.
                TheOrganism.TypeValue = -1;
            }

            // Exceptions for panel identification
            if (Globals.Laboratory.CountryCode == "ARG" && SpecimenTypeLocal == "99")
            {
                // Elretia don't know body site of general  isolates
                TheOrganism.TypeValue = -1;
                return;
            }


            // sets panel to the panel number that is defined
            switch (TheOrganism.TypeValue)
            {
                case 0:
                    {
                        // All isolates from urine specimens use the same panel
                        if (IsUrine(ref SpecimenTypeLocal))
                        {
                            Panel = 6;
                        }
                        // Special Cases
                        else
                        {
                            // Code is compared case-sensitively with lower-case literals, while
                            // GenusCode is upper-cased first. Cases are tried in order, so "spn"
                            // gets 3 before its genus is examined. For genus "STR", a Groups entry
                            // of "SVI" selects 4; otherwise the panel is 2.
                            switch (TheOrganism.Code ?? "")
                            {
                                case "spn":
                                    Panel = 3;
                                    return;
                                case var _ when (TorroTec.String_Ext.NullSafeUpperInvariant(TheOrganism.GenusCode) ?? "") == "STR":
                                    {
                                        if (TheOrganism.Groups.Contains("SVI"))
                                        {
                                            Panel = 4;
                                            return;
                                        }

                                        Panel = 2;
                                        break;
                                    }

                                case var _ when (TorroTec.String_Ext.NullSafeUpperInvariant(TheOrganism.GenusCode) ?? "") == "ENT":
                                    {
                                        Panel = 5;
                                        break;
                                    }

                                // Type 0 organisms that match none of the cases above get panel 1.
                                default:
                                    {
                                        Panel = 1;
                                        break;
                                    }
                            }
                        }

                        break;
                    }
                case 1:
                    {
                        // ------ Special cases: N. gonorrhoeae, N. meningitidis ------
                        switch (TheOrganism.Code ?? "")
                        {
                            case "ngo":
                                Panel = 15;
                                break;
                            case "nme":
                                Panel = 16;
                                break;
                            default:
                                {
                                    // No exceptions found, so is determined by genus
                                    switch (TorroTec.String_Ext.NullSafeUpperInvariant(TheOrganism.GenusCode) ?? "")
                                    {
                                        case "SAL":
                                            Panel = 9;
                                            break;
                                        case "SHI":
                                            Panel = 10;
                                            break;
                                        case "HA-":
                                            Panel = 13;
                                            break;
                                        case "CAM":
                                            Panel = 14;
                                            break;
                                        case "PS-":
                                            Panel = 11;
                                            break;
                                        // Acinetobacter spp., Moraxella spp., Burkholderia cepacia, Stenotrophomonas maltophilia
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
                                            {
                                                // Rarely-isolated pseudomonads
                                                Panel = 12;
                                                break;
                                            }

                                        default:
                                            {
                                                // A type 1 organism with an unlisted genus gets 8
                                                // for a urine specimen and 7 otherwise. Unlike type
                                                // 0, the specimen is considered only here, after the
                                                // named genera.
                                                if (IsUrine(ref SpecimenTypeLocal))
                                                {
                                                    Panel = 8;
                                                }
                                                else
                                                {
                                                    Panel = 7;
                                                }

                                                break;
                                            }
                                    }

                                    break;
                                }
                        }

                        break;
                    }
                case 2:
                    {
                        Panel = 17;
                        break;
                    }
                case 3:
                    {
                        Panel = 18;
                        break;
                    }
                case 4:
                    {
                        Panel = 19;
                        break;
                    }
                case 5:
                    {
                        Panel = 20;
                        break;
                    }
                default:
                    {
                        // ------------------------- Organism unknown, set to 0 --
                        Panel = 0;
                        break;
                    }
            }
        }
    }
}
