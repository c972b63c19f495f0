/*
 * Builds the default clinical report layout and loads each lab data field's list of valid codes.
 * DefineDefaultClinicalReportFormat fills the shared Globals.s_clinicalReportFormat with heading,
 * footer and font defaults, and sorts the indexes of Globals.s_labDataFields into two patient
 * blocks and a results block. RetrieveUserCodes reads one field's section from a configuration
 * file and records in that field's CodeList where its code list lives; it either keeps the codes
 * written inline or hands the work to ImportCodesFromFile. ImportCodesFromFile reads text, SQLite
 * or dBASE code files, finding the code and description columns through FindDictionaryCodeFields.
 * It caches each field's codes and headers in s_knownCodeListsDictionary until ResetKnownCodes
 * clears it. The arrays built here keep index 0 empty and hold data from index 1.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using CALNEVIO.Properties;
using TorroTec;
using TorroTec.TorroTec_Resources;
using DictionaryEntry = TorroTec.DictionaryInfoEntry;

namespace CALNEVIO
{
    /// <summary>
    /// Routines used by the configuration routines to work with main window data.
    /// </summary>
    internal static partial class modConfigurationRoutines
    {
        #region Methods

        /// <summary>
        /// Defines default reporting format
        /// </summary>
        public static void DefineDefaultClinicalReportFormat()
        {
            // Per-field flags for the loop below. They are set in one if/else chain and read in
            // another, so each field lands in at most one block.
            bool ifClinicalField;
            bool ifClinical2Field;
            bool ifResults;

            Globals.s_clinicalReportFormat.NumberOfReportsPerPage = 1;
            Globals.s_clinicalReportFormat.BeginReport = 2;

            Globals.s_clinicalReportFormat.MeasurementsAndInterpretations = true;
            Globals.s_clinicalReportFormat.ConditionalAntibioticReporting = true;
            Globals.s_clinicalReportFormat.PrintClinicalMessage = true;
            Globals.s_clinicalReportFormat.ReportFooterInclude = true;

            // Five slots each for heading and footer lines, fonts and alignments. The loops below
            // fill only indexes 1 to 4, so slot 0 keeps its initial value.
            Globals.s_clinicalReportFormat.ReportHeading = new string[5];
            Globals.s_clinicalReportFormat.ReportHeadingFont = new FontInfo[5];
            Globals.s_clinicalReportFormat.ReportHeadingAlignment = new[] { 0, 0, 0, 0, 0 };

            Globals.s_clinicalReportFormat.ReportFooter = new string[5];
            Globals.s_clinicalReportFormat.ReportFooterFont = new FontInfo[5];
            Globals.s_clinicalReportFormat.ReportFooterAlignment = new[] { 0, 0, 0, 0, 0 };

            for (var k = 1; k <= Information.UBound(Globals.s_clinicalReportFormat.ReportHeadingFont, 1); k++)
            {
                Globals.s_clinicalReportFormat.ReportHeadingFont[k] = FontInfo.FontInfoFromFont(Settings.Default.ClinicalReportsFont);
                Globals.s_clinicalReportFormat.ReportHeadingAlignment[k] = 1;

                if (k == 1)
                {
                    Globals.s_clinicalReportFormat.ReportHeadingFont[k].TheFontSize = 12;
                    Globals.s_clinicalReportFormat.ReportHeadingFont[k].TheFontBold = true;
                }
                else
                {
                    Globals.s_clinicalReportFormat.ReportHeadingFont[k].TheFontSize = 10;
                    Globals.s_clinicalReportFormat.ReportHeadingFont[k].TheFontBold = false;
                }

            }
            for (var k = 1; k <= Information.UBound(Globals.s_clinicalReportFormat.ReportFooterFont, 1); k++)
            {
                Globals.s_clinicalReportFormat.ReportFooterFont[k] = FontInfo.FontInfoFromFont(Settings.Default.ClinicalReportsFont);
                Globals.s_clinicalReportFormat.ReportFooterAlignment[k] = 0;
            }

            Globals.s_clinicalReportFormat.DataFieldsFont = FontInfo.FontInfoFromFont(Settings.Default.ClinicalReportsFont);

            // Each block list starts with one unused slot at index 0. A matching field grows the
            // array by one and stores its field index at the new end. Example: if the first
            // identity field is found at k = 3, DataFieldsClinical1 grows from length 1 to 2 and
            // stores 3 at index 1.
            Globals.s_clinicalReportFormat.DataFieldsClinical1 = new int[1];
            Globals.s_clinicalReportFormat.DataFieldsClinical2 = new int[1];
            Globals.s_clinicalReportFormat.DataFieldsResults = new int[1];
            // Walks the lab fields from index 1, so index 0 of Globals.s_labDataFields is never
            // classified. The order of fields in that array becomes their order within each block
            // list.
            for (int k = 1; k <= Information.UBound(Globals.s_labDataFields, 1); k++)
            {
                ifClinicalField = false;
                ifClinical2Field = false;
                ifResults = false;
                string fieldName = Globals.s_labDataFields[k].dbName ?? "";
                // Patient identity fields go to the first clinical block.
                if (fieldName == CommonFields.Origin.PatientID ||
                    fieldName == CommonFields.Origin.FirstName ||
                    fieldName == CommonFields.Origin.LastName ||
                    fieldName == CommonFields.Origin.DateOfBirth)
                {
                    ifClinicalField = true;
                }
                else if (fieldName == CommonFields.Location.Ward ||
                         fieldName == CommonFields.Specimen.SpecimenNumber ||
                         fieldName == CommonFields.Specimen.SpecimenDate ||
                         fieldName == CommonFields.Specimen.SpecimenType)
                {
                    ifClinical2Field = true;
                }
                else if (fieldName == CommonFields.Microbiology.Organism ||
                         fieldName == CommonFields.Microbiology.BetaLactamase ||
                         fieldName == CommonFields.Microbiology.ESBL ||
                         fieldName == "MRSA" ||
                         fieldName == "VRE" ||
                         fieldName == CommonFields.Microbiology.InducibleClindamycinResistance ||
                         fieldName == CommonFields.Microbiology.MrsaScreeningTest ||
                         fieldName == "OXA_SCREEN" ||
                         fieldName == CommonFields.Microbiology.CarbapenemResistance ||
                         fieldName == CommonFields.Microbiology.AmpC ||
                         fieldName == CommonFields.Other.Comment)
                {
                    ifResults = true;
                }
                else if (fieldName != CommonFields.Hidden.Country_A &&
                         fieldName != CommonFields.Hidden.Laboratory &&
                         fieldName != CommonFields.Hidden.Origin &&
                         fieldName != CommonFields.Origin.Sex &&
                         fieldName != CommonFields.Origin.Age &&
                         fieldName != CommonFields.Origin.PatientType &&
                         fieldName != CommonFields.Location.WardType &&
                         fieldName != CommonFields.Location.Institution &&
                         fieldName != CommonFields.Location.Department &&
                         fieldName != CommonFields.Hidden.SpecimenTypeNumeric &&
                         fieldName != CommonFields.Specimen.Reason &&
                         fieldName != CommonFields.Hidden.OrganismType &&
                         fieldName != CommonFields.Hidden.DateOfDataEntry &&
                         !Misc.IsAntibioticField(Globals.s_labDataFields[k].dbName))
                {
                    ifResults = true;
                }
                // The flags are exclusive, so a field index is appended to exactly one list or to
                // none.
                if (ifClinicalField)
                {
                    Array.Resize(ref Globals.s_clinicalReportFormat.DataFieldsClinical1, Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical1, 1) + 1 + 1);
                    Globals.s_clinicalReportFormat.DataFieldsClinical1[Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical1, 1)] = k;
                }
                else if (ifClinical2Field)
                {
                    Array.Resize(ref Globals.s_clinicalReportFormat.DataFieldsClinical2, Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical2, 1) + 1 + 1);
                    Globals.s_clinicalReportFormat.DataFieldsClinical2[Information.UBound(Globals.s_clinicalReportFormat.DataFieldsClinical2, 1)] = k;
                }
                else if (ifResults)
                {
                    Array.Resize(ref Globals.s_clinicalReportFormat.DataFieldsResults, Information.UBound(Globals.s_clinicalReportFormat.DataFieldsResults, 1) + 1 + 1);
                    Globals.s_clinicalReportFormat.DataFieldsResults[Information.UBound(Globals.s_clinicalReportFormat.DataFieldsResults, 1)] = k;
                }
            }
        }

        /// <summary>
        /// Reads the section for field TheFieldNumber from the file ConfigFilePath + ConfigFileName
        /// and stores the code list settings in that field's CodeList. Codes written inline in the
        /// section are returned in TheUserCodes. For a FILE list, the codes are loaded through
        /// ImportCodesFromFile when TheImportCodes is set and IfCodeConfiguration is not.
        /// TheUserCodes holds codes from index 1, with index 0 left empty.
        /// </summary>
        public static void RetrieveUserCodes(ref int TheFieldNumber, ref DataField[] TheDataFields, ref string ConfigFilePath, ref string ConfigFileName, ref DictionaryEntry[] TheUserCodes, ref bool TheImportCodes, ref bool IfCodeConfiguration)
        {
            // retrieve valid code list.

            DictionaryInfo theDictionary;

            string textLine;
            int position;
            bool ifFieldFound = false;
            // Counts the inline codes stored so far; code n is stored at TheUserCodes[n].
            int formatLineCount = 0;
            string field;
            string listType = string.Empty;

            string theDictionaryFilePath = string.Empty;
            string theDictionaryFileName = string.Empty;
            string theDictFileFormatUser = string.Empty;
            string theField1NameUser = string.Empty;
            string theField2NameUser = string.Empty;
            // Reset before the file check, so a missing configuration file returns an empty list
            // and leaves the field's CodeList as it was.
            TheUserCodes = new DictionaryEntry[1];
            if (!File.Exists(ConfigFilePath + ConfigFileName))
            {
                return;
            }

            // The field's current CodeList is the starting point; the assignments after the loop
            // overwrite its settings.
            theDictionary = TheDataFields[TheFieldNumber].CodeList;

            // Receives the number of values ParseDelimitedLine finds on each line, which decides
            // between setting lines and code lines below.
            var fieldCount = 0;

            using (var reader = new StreamReader(ConfigFilePath + ConfigFileName))
            {
                while (!reader.EndOfStream)
                {
                    textLine = reader.ReadLine().Trim();

                    // A line starting with '[' opens a new section. Any section other than this
                    // field's code list switches ifFieldFound off, so only lines under the
                    // matching header are used.
                    if ((Strings.Left(textLine, 1) ?? "") == "[")
                    {

                        // Headers are upper-cased so that matching ignores case. The '[ERROR
                        // CHECKING:' heading is read as '[CODE LIST:'.
                        field = textLine.NullSafeUpperInvariant();
                        field = field.Replace("ERROR CHECKING", "CODE LIST");
                        if (Strings.InStr(field, "[CODE LIST:", Constants.vbBinaryCompare) == 1)
                        {
                            // Takes the text after the first colon, drops its last character (the
                            // closing bracket in a well-formed header) and trims it. Example:
                            // '[CODE LIST: WARD]' gives 'WARD', which is then compared with the
                            // field's upper-cased dbName.
                            field = (Strings.Mid(field, Strings.InStr(field, ":", Constants.vbBinaryCompare) + 1).NullSafeUpperInvariant());
                            field = Strings.Left(field, Strings.Len(field) - 1).Trim();

                            if ((field ?? "") == (TheDataFields[TheFieldNumber].dbName.NullSafeUpperInvariant() ?? ""))
                            {
                                ifFieldFound = true;
                            }
                            else
                            {
                                ifFieldFound = false;
                            }
                        }
                        else
                        {
                            ifFieldFound = false;
                        }
                    }
                    else if (ifFieldFound)
                    {
                        var splitValues =new string[1];
                        // Splits the line on commas into splitValues, which is read from index 1.
                        // One value means a 'key = value' setting, two values mean a code and its
                        // description, and any other count is ignored.
                        Misc.ParseDelimitedLine(textLine, ",", true, ref fieldCount, ref splitValues,0,true);
                        switch (fieldCount)
                        {
                            case 1:
                                {
                                    // A setting line without '=' is skipped.
                                    position = Strings.InStr(textLine, "=", Constants.vbBinaryCompare);
                                    if (position == 0)
                                    {
                                        break;
                                    }
                                    // Older key names are renamed to the current ones before the
                                    // switch, so both spellings set the same value. Example:
                                    // 'VALID ENTRY FILE = codes.txt' is handled as 'FILE'. Unknown
                                    // keys are ignored.
                                    field = Strings.Left(textLine, position - 1).Trim().NullSafeUpperInvariant();
                                    field = field.Replace("VALID ENTRY METHOD", "LIST TYPE");
                                    field = field.Replace("VALID ENTRY FILE", "FILE");
                                    field = field.Replace("VALID CODE FIELD", "CALNEVIO CODE FIELD");
                                    field = field.Replace("VALID TEXT FIELD", "DESCRIPTION FIELD");
                                    string fieldValue = Strings.Mid(textLine, position + 1).Trim();
                                    switch (field ?? "")
                                    {
                                        case "LIST TYPE":
                                            {
                                                // The value is compared as written, without
                                                // upper-casing. FILE and DBASE FILE both become
                                                // FILE, TABLE stays TABLE, and any other value
                                                // clears the list type.
                                                switch (fieldValue ?? "")
                                                {
                                                    case "FILE" or "DBASE FILE":
                                                        {
                                                            listType = "FILE";
                                                            break;
                                                        }

                                                    case "TABLE":
                                                        {
                                                            listType = "TABLE";
                                                            break;
                                                        }

                                                    default:
                                                        {
                                                            listType = string.Empty;
                                                            break;
                                                        }
                                                }
                                                break;
                                            }

                                        case "FILE":
                                            {
                                                // ExtractFileNamePath splits the value into the
                                                // dictionary file's folder and name; it also
                                                // receives Globals.s_applicationCodePath.
                                                modDatabaseTools.ExtractFileNamePath(fieldValue, ref theDictionaryFilePath, ref theDictionaryFileName, Globals.s_applicationCodePath);
                                                break;
                                            }

                                        case "FILE FORMAT":
                                            {
                                                theDictFileFormatUser = fieldValue.NullSafeUpperInvariant();
                                                break;
                                            }

                                        // CODE FIELD and CALNEVIO CODE FIELD both name the column
                                        // that holds the codes. Column names are stored
                                        // upper-cased.
                                        case "CODE FIELD" or "CALNEVIO CODE FIELD":
                                            {
                                                theField1NameUser = fieldValue.NullSafeUpperInvariant();
                                                break;
                                            }

                                        case "DESCRIPTION FIELD":
                                            {
                                                theField2NameUser = fieldValue.NullSafeUpperInvariant();
                                                break;
                                            }

                                    }

                                    break;
                                }

                            case 2:
                                {
                                    // By operator precedence this reads TheImportCodes &&
                                    // ((listType == "TABLE") | IfCodeConfiguration). Inline codes
                                    // are kept only when importing, and only if a LIST TYPE =
                                    // TABLE line came earlier in the section or the caller is in
                                    // code configuration mode. A LIST TYPE line placed after the
                                    // codes does not count for them.
                                    if (TheImportCodes && listType == "TABLE" | IfCodeConfiguration)
                                    {
                                        bool ifCodeIsValid = true;

                                        if (ifCodeIsValid)
                                        {
                                            // Grows the array by one per code and keeps slot 0
                                            // empty, so the first code lands at index 1. The code
                                            // is cut to the field's dbLength. Because commas
                                            // separate the two values, '|' in either value is
                                            // turned back into a comma.
                                            formatLineCount += 1;
                                            Array.Resize(ref TheUserCodes, formatLineCount + 1);
                                            TheUserCodes[formatLineCount].DictCalnevioCode = Strings.Left(splitValues[1], TheDataFields[TheFieldNumber].dbLength).Replace("|", ",");
                                            // The description is passed through
                                            // DynamicTranslator.CodeList before it is stored.
                                            TheUserCodes[formatLineCount].DictFullText = DynamicTranslator.CodeList(splitValues[2].Replace("|", ","));
                                        }
                                    }

                                    break;
                                }
                        }
                    }

                }
            }

            // These settings are written even when no matching section was found. In that case the
            // field's CodeList gets an empty list type, file name and column names.
            theDictionary.DictFieldNumber = TheFieldNumber;
            theDictionary.DictFieldName = TheDataFields[TheFieldNumber].dbName;
            theDictionary.DictListType = listType;
            theDictionary.DictFilePath = theDictionaryFilePath;
            theDictionary.DictFileName = theDictionaryFileName;
            theDictionary.DictFileFormat = theDictFileFormatUser;
            theDictionary.DictFieldNameCalnevioCode = theField1NameUser;
            theDictionary.DictFieldNameDescription = theField2NameUser;

            // A non-table Serotype list pointing at SEROTYPE.DBF is redirected to the
            // tab-delimited SEROTYPE.txt in Globals.s_applicationCodePath. Serotype becomes the
            // code column and Organism the description column.
            if ((theDictionary.DictFieldName ?? "") == (CommonFields.Microbiology.Serotype ?? "") && theDictionary.DictListType != "TABLE" && theDictionary.DictFileName.ToUpperInvariant() == "SEROTYPE.DBF")
            {
                theDictionary.DictListType = "FILE";
                theDictionary.DictFileName = "SEROTYPE.txt";
                theDictionary.DictFilePath = Globals.s_applicationCodePath;
                theDictionary.DictFileFormat = "TEXT-TAB";
                theDictionary.DictFieldNameCalnevioCode = CommonFields.Microbiology.Serotype;
                theDictionary.DictFieldNameDescription = CommonFields.Microbiology.Organism;
            }
            else if ((theDictionary.DictFieldName ?? "") == (CommonFields.Microbiology.Serotype ?? "") && theDictionary.DictListType != "TABLE" &&
                     (string.IsNullOrWhiteSpace(theDictionary.DictFieldNameCalnevioCode) || string.IsNullOrWhiteSpace(theDictionary.DictFieldNameDescription)))
            {
                theDictionary.DictFieldNameCalnevioCode = CommonFields.Microbiology.Serotype;
                theDictionary.DictFieldNameDescription = CommonFields.Microbiology.Organism;
            }
            else if (theDictionary.DictListType != "TABLE" && theDictionary.DictFileName.ToUpperInvariant() == "ARGCODES.DBF")
            {
                theDictionary.DictListType = "FILE";
                theDictionary.DictFileName = "ARGCODES.txt";
                theDictionary.DictFilePath = Globals.s_applicationCodePath;
                theDictionary.DictFileFormat = "TEXT-TAB";
            }
            else if (theDictionary.DictListType != "TABLE" && theDictionary.DictFileName.ToUpperInvariant() == "FOOD.DBF")
            {
                theDictionary.DictListType = "FILE";
                theDictionary.DictFileName = "FOOD.txt";
                theDictionary.DictFilePath = Globals.s_applicationCodePath;
                theDictionary.DictFileFormat = "TEXT-TAB";
            }


            // a list has been found in the extra configuration file, process it.
            if (!string.IsNullOrEmpty(theDictionary.DictFileName) && !string.IsNullOrEmpty(theDictionary.DictFieldNameCalnevioCode))
            {
                // Codes come from the file only when importing outside code configuration. Because
                // ifValidityCheck is passed as false, ImportCodesFromFile reads the data rows and
                // not just the header; it may return a list already cached for this field name
                // instead.
                if(theDictionary.DictListType == "FILE" & TheImportCodes  && !IfCodeConfiguration)
                {
                    var ifValidityCheck = false;
                    var theDictionaryHeaders = new string[1];

                    ImportCodesFromFile(ref theDictionary, ref theDictionaryHeaders, ref TheUserCodes, ref ifValidityCheck, TheDataFields[TheFieldNumber].dbLength);
                }
            }
            // Writes the updated settings back into the field's entry so that later readers of
            // CodeList see them.
            TheDataFields[TheFieldNumber].CodeList = theDictionary;
        }


        #region KnowCodeLists

        /// <summary>
        /// Empties the per-field cache, so the next ImportCodesFromFile call for each field reads
        /// its file again.
        /// </summary>
        public static void ResetKnownCodes()
        {
            s_knownCodeListsDictionary.Clear();
        }

        /// <summary>
        /// Loads the code list described by TheDictionary into DictionaryCodes and the file's
        /// column names into DictionaryHeaders, cutting codes to TheDataCodeLength characters.
        /// Lists are cached by DictFieldName: for a cached field it returns new arrays copied from
        /// the stored ones and sets ValidityCheck to true without opening the file. When
        /// ValidityCheck is true on entry, a text file has only its header row read. A missing file
        /// name or file returns one empty slot and caches nothing.
        /// </summary>
        public static void ImportCodesFromFile(ref DictionaryInfo TheDictionary, ref string[] DictionaryHeaders, ref DictionaryEntry[] DictionaryCodes, ref bool ValidityCheck, int TheDataCodeLength)
        {
            int theEntryCounter;
            var ifBadDictionary = false;
            string theCalnevioCode = string.Empty;
            string theDescription = string.Empty;
            int defaultCodeCount = 0;
            int codeFieldCount = 0;
            int dictFieldNumDescription = 0;
            int dictFieldNumCalnevioCode = 0;
            bool ifRetainEntry;

            // The cache is keyed by field name, so a field's list is read once until
            // ResetKnownCodes runs.
            if (s_knownCodeListsDictionary.ContainsKey(TheDictionary.DictFieldName))
            {
                DictionaryCodes = s_knownCodeListsDictionary[TheDictionary.DictFieldName].Item1.ToArray();
                DictionaryHeaders = s_knownCodeListsDictionary[TheDictionary.DictFieldName].Item2.ToArray();
                ValidityCheck = true;
                return;
            }

            DictionaryCodes = new DictionaryEntry[1];
            if (string.IsNullOrEmpty(TheDictionary.DictFileName))
            {
                return;
            }

            // If the file cannot be found, the method returns the single empty slot and adds no
            // cache entry.
            bool ifAbsolutePath = false;
            if (!modDatabaseTools.FileExists(TheDictionary.DictFilePath, TheDictionary.DictFileName, false, ref ifAbsolutePath))
            {
                return;
            }

            DictionaryCodes = new DictionaryEntry[1];
            List<DictionaryEntry> entryList = new List<DictionaryEntry>();

            string fileFormat = TheDictionary.DictFileFormat ?? string.Empty;

            // TEXT-COMMA and TEXT-TAB differ only in their delimiter. The first line holds the
            // column names, and each later non-blank line holds one entry.
            if (fileFormat == "TEXT-COMMA" || fileFormat == "TEXT-TAB")
            {
                string theDel;
                if (TheDictionary.DictFileFormat == "TEXT-COMMA")
                    theDel = ",";
                else
                    theDel = "\t";

                Encoding encod;
                // The three file names that RetrieveUserCodes redirects to are read as UTF-8, and
                // the name test ignores case. Every other text list uses the laboratory's
                // configured code page.
                if ((new string[] { "SEROTYPE.TXT", "ARGCODES.TXT", "FOOD.TXT" }).Contains(TheDictionary.DictFileName.ToUpperInvariant()))
                {
                    encod = Encoding.UTF8;
                }
                else
                {
                    encod = Encoding.GetEncoding(Globals.Laboratory.CodeListCodePage);
                }

                using (var reader = new StreamReader(TheDictionary.DictFilePath + TheDictionary.DictFileName, encod))
                {
                    if (!reader.EndOfStream)
                    {
                        var textLine = reader.ReadLine();
                        // The header row is parsed into DictionaryHeaders. codeFieldCount receives
                        // its count and is passed to the later ParseDelimitedLine calls for the
                        // data lines.
                        Misc.ParseDelimitedLine(textLine, theDel, true, ref codeFieldCount, ref DictionaryHeaders,0,true);

                        // Finds the code and description columns among the headers. If the code
                        // column is missing, ifBadDictionary is set and no rows are read.
                        FindDictionaryCodeFields(TheDictionary, DictionaryHeaders, ref ifBadDictionary, ref dictFieldNumDescription, ref dictFieldNumCalnevioCode);

                        if (!ValidityCheck)
                        {
                            if (!ifBadDictionary)
                            {
                                theEntryCounter = 0;

                                var defaultMatchingStrings = new string[1];
                                while (!reader.EndOfStream)
                                {
                                    textLine = reader.ReadLine();
                                    if (!string.IsNullOrWhiteSpace(textLine))
                                    {
                                        Misc.ParseDelimitedLine(textLine, theDel, true, ref defaultCodeCount, ref defaultMatchingStrings, codeFieldCount, true);

                                        ifRetainEntry = false;
                                        // A row that ends before the code column, or whose code is
                                        // empty, is dropped. Example: with the code in column 2
                                        // and the description in column 3, a row parsed only up to
                                        // index 2 keeps its code and uses the code as its
                                        // description.
                                        if (dictFieldNumCalnevioCode <= Information.UBound(defaultMatchingStrings, 1))
                                        {
                                            theCalnevioCode = defaultMatchingStrings[dictFieldNumCalnevioCode];
                                            if (!string.IsNullOrEmpty(theCalnevioCode))
                                            {
                                                ifRetainEntry = true;
                                                if (dictFieldNumDescription <= Information.UBound(defaultMatchingStrings, 1))
                                                {
                                                    theDescription = defaultMatchingStrings[dictFieldNumDescription];
                                                }
                                                else
                                                {
                                                    theDescription = theCalnevioCode;
                                                }

                                            }
                                        }

                                        if (ifRetainEntry)
                                        {
                                            theEntryCounter++;
                                            // An empty description cell also falls back to the
                                            // code, so every entry kept from a text file has
                                            // display text.
                                            if (string.IsNullOrEmpty(theDescription))
                                            {
                                                theDescription = theCalnevioCode;
                                            }

                                            // Codes longer than TheDataCodeLength are truncated,
                                            // not rejected.
                                            var entry = new DictionaryEntry { DictCalnevioCode = Strings.Left(theCalnevioCode, TheDataCodeLength), DictFullText = DynamicTranslator.CodeList(theDescription) };
                                            entryList.Add(entry);
                                        }
                                    }

                                }
                            }
                            else
                            {
                                // A bad dictionary resets DictionaryCodes here; the message and
                                // the choice not to cache are handled after the format branches.
                                DictionaryCodes = new DictionaryEntry[1];
                            }
                        }
                    }
                }
            }
            else if (fileFormat == (DataFileFormats.SQLite ?? ""))
            {
                // For SQLite, the table named after the field (DictFieldName) is read from the
                // database file.
                using (var conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(TheDictionary.DictFilePath + TheDictionary.DictFileName)))
                {
                    conn.Open();
                    {
                        using (var sqliteSchema = SQLite_Database.Get_SQLiteSchemaDataTable(conn, TheDictionary.DictFieldName))
                        {
                            // Column names from the schema table are stored from index 1, in
                            // schema row order, because FindDictionaryCodeFields scans headers
                            // from index 1.
                            DictionaryHeaders = new string[sqliteSchema.Rows.Count + 1];
                            for (int a2 = 1, loopTo = sqliteSchema.Rows.Count; a2 <= loopTo; a2++)
                                DictionaryHeaders[a2] = DatabaseHelper.NullSafeString(sqliteSchema.Rows[a2 - 1]["COLUMN_NAME"]);
                        }

                        FindDictionaryCodeFields(TheDictionary, DictionaryHeaders, ref ifBadDictionary, ref dictFieldNumDescription, ref dictFieldNumCalnevioCode);
                        // The table and column names go inside square brackets, with any ']'
                        // doubled so that a name cannot close the quoting early. The empty string
                        // is passed as a parameter. The query skips rows whose code is null or
                        // blank after trimming.
                        string tableName = (TheDictionary.DictFieldName ?? string.Empty).Replace("]", "]]");
                        string codeColumnName = (TheDictionary.DictFieldNameCalnevioCode ?? string.Empty).Replace("]", "]]");
                        string sqlCommand = string.Format("SELECT * FROM [{0}] WHERE [{1}] IS NOT NULL AND TRIM([{1}]) <> @empty", tableName, codeColumnName);
                        if (!ifBadDictionary)
                        using (var retrieveDictCommand = new SQLiteCommand(sqlCommand, conn))
                        {
                            retrieveDictCommand.Parameters.AddWithValue("@empty", string.Empty);
                            using (var reader = retrieveDictCommand.ExecuteReader())
                            {
                                theEntryCounter = 0;
                                while (reader.Read())
                                {
                                    theCalnevioCode = DatabaseHelper.NullSafeString(reader[TheDictionary.DictFieldNameCalnevioCode]).Trim();
                                    // The description is read by position. Header indexes start at
                                    // 1 and reader ordinals at 0, hence the minus one: a
                                    // description header at index 3 is read from reader column 2.
                                    // This holds when SELECT * returns the columns in schema
                                    // order. With no description column the description is empty.
                                    if (dictFieldNumDescription > 0)
                                        theDescription = DatabaseHelper.NullSafeString(reader[dictFieldNumDescription - 1]).Trim();
                                    else
                                        theDescription = string.Empty;
                                    // The code is checked again after the .NET Trim, which also
                                    // strips whitespace other than spaces that SQLite's TRIM
                                    // leaves.
                                    if (!string.IsNullOrEmpty(theCalnevioCode))
                                    {
                                        ifRetainEntry = true;

                                        // In this branch an empty description is kept as it is,
                                        // not replaced by the code.
                                        theDescription = DynamicTranslator.CodeList(theDescription);
                                        if (ifRetainEntry)
                                        {
                                            theEntryCounter++;
                                            var entry = new DictionaryEntry { DictCalnevioCode = Strings.Left(theCalnevioCode, TheDataCodeLength), DictFullText = theDescription };
                                            entryList.Add(entry);
                                        }
                                    }
                                }
                            }
                        }

                    }
                }
            }
            else if (fileFormat == (DataFileFormats.dBASE ?? ""))
            {
                // dBASE files are decoded with the encoding that WindowsSystemDefaultOemEncoding
                // returns for the laboratory's country code.
                using (var reader = new TorroTec.dBASE_Library.Reader(TheDictionary.DictFilePath + TheDictionary.DictFileName, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
                {
                    // Gets one header slot per reader field; names are copied from field index 1
                    // onward into the same indexes.
                    DictionaryHeaders = new string[reader.Fields.Count()];
                    for (int a2 = 1, loopTo1 = reader.Fields.Count() - 1; a2 <= loopTo1; a2++)
                    {
                        DictionaryHeaders[a2] = reader.Fields[a2].dbName;
                    }

                    FindDictionaryCodeFields(TheDictionary, DictionaryHeaders, ref ifBadDictionary, ref dictFieldNumDescription, ref dictFieldNumCalnevioCode);
                    theEntryCounter = 0;
                    DictionaryCodes = new DictionaryEntry[1];

                    Dictionary<string, object> record;
                    // GetNextRecord returns null after the last record. Each record maps column
                    // names to values, so the code and the description are looked up by name.
                    record = reader.GetNextRecord();
                    while (record != null && !ifBadDictionary)
                    {
                        theCalnevioCode = DatabaseHelper.NullSafeString(record[TheDictionary.DictFieldNameCalnevioCode]).Trim();
                        // The description column is read only when FindDictionaryCodeFields found
                        // it (index above 0); otherwise the description is empty. Records with an
                        // empty code are skipped.
                        if (dictFieldNumDescription > 0)
                        {
                            theDescription = DatabaseHelper.NullSafeString(record[TheDictionary.DictFieldNameDescription]).Trim();
                        }
                        else
                        {
                            theDescription = string.Empty;
                        }

                        if (!string.IsNullOrEmpty(theCalnevioCode))
                        {
                            theDescription = DynamicTranslator.CodeList(theDescription);
                            theEntryCounter++;
                            var entry = new DictionaryEntry { DictCalnevioCode = Strings.Left(theCalnevioCode, TheDataCodeLength), DictFullText = theDescription };
                            entryList.Add(entry);
                        }

                        record = reader.GetNextRecord();
                    }
                }
            }

            // A missing code column shows a message naming the file, unless in batch mode, and
            // nothing is cached, so the file is read again on the next call.
            if (ifBadDictionary)
            {
                if (!Globals.s_batchMode)
                {
                    Interaction.MsgBox(TheDictionary.DictFileName + "\r\r" + TorroTec.TorroTec_Resources.Resources.TheDictionaryIsMissingSomeRequiredFields);
                }
            }
            else
            {
                // Builds the result with an empty slot 0 followed by the entries in file order,
                // then caches it with the headers unless only the header was checked. Because of
                // the cache check at the top, Add only runs for a field name not yet stored.
                DictionaryCodes = new DictionaryEntry[1];
                DictionaryCodes = DictionaryCodes.Concat(entryList).ToArray();

                if (!ValidityCheck)
                    s_knownCodeListsDictionary.Add(TheDictionary.DictFieldName, new Tuple<DictionaryEntry[], string[]>(DictionaryCodes, DictionaryHeaders));
            }

        }

        /// <summary>
        /// either a dictionary (table) or a txt or dbf file
        /// </summary>
        private static void FindDictionaryCodeFields(DictionaryInfo theDictionary, string[] dictionaryHeaders, ref bool badDictionary, ref int dictFieldNumDescription, ref int dictFieldNumCalnevioCode)
        {
            // Compares header names from index 1, ignoring case. A header that matches the code
            // column name becomes the code column even if it also matches the description name,
            // and with duplicate headers the last match wins. The indexes are written only on a
            // match, so callers pass 0 to mean not found. Only a missing code column marks the
            // dictionary bad, and this method never clears that flag.
            for (int a = 1; a <= Information.UBound(dictionaryHeaders, 1); a++)
            {
                if (Strings.StrComp(theDictionary.DictFieldNameCalnevioCode, dictionaryHeaders[a], Constants.vbTextCompare) == 0)
                {
                    dictFieldNumCalnevioCode = a;
                }
                else if (Strings.StrComp(theDictionary.DictFieldNameDescription, dictionaryHeaders[a], Constants.vbTextCompare) == 0)
                {
                    dictFieldNumDescription = a;
                }
            }

            if (dictFieldNumCalnevioCode == 0)
            {
                badDictionary = true;
            }
        }

        #endregion KnowCodeLists
        #endregion Methods
    }
}
