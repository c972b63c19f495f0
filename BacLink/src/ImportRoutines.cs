/*
 * Loads code dictionaries and code lists, whose rows pair a CALNEVIO code with an optional local
 * code and description, and holds static import and export state for the ImportRoutines partial
 * class. CreateCodeListDictInfo builds the settings for a comma-separated text dictionary and can
 * seed its file from a template. ImportCodesFromFile then works out the file's format (comma or
 * tab text, dBASE or SQLite), finds the columns through FindCodeFields, and loads the rows into an
 * array of DictionaryInfoEntry. FindTextCodeFields runs the same header scan on a text file
 * without loading rows. Column positions are 1-based, with 0 meaning "not found", and arrays
 * loaded here begin with a blank entry at index 0.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text;
using TorroTec;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using static Microsoft.VisualBasic.Interaction;

namespace BacLink
{

    static partial class ImportRoutines
    {

        // Module
        private const string ModuleName = "ImportRoutines";

        // Defines the max number of possible entities to import
        public const int g_NumWardMax = 100000;
        /// <summary>
        /// Organisms allow ten times as many entries as the other kinds: 1,000,000 against 100,000
        /// for wards, specimens and antibiotics.
        /// </summary>
        public const int g_NumOrgMax = 1000000;
        public const int g_NumSpecMax = 100000;
        public const int g_NumAbxMax = 100000;

        // Sample conversion table

        private static DataTable s_conversionSampleDataTable;
        private static DataTable s_conversionSampleAntibioticDataTable;

        // Structures

        private static Type_AntibioticResults[] s_importAntibioticResults;
        private static Type_AntibioticResults[] s_exportAntibioticResults;

        // Dictionaries

        private static DictionaryInfoEntry[] s_wardDictionaryEntries;
        private static DictionaryInfoEntry[] s_organismDictionaryEntries;
        private static DictionaryInfoEntry[] s_masterOrganismDictionaryEntries;
        private static DictionaryInfoEntry[] s_specimenDictionaryEntries;
        private static DictionaryInfoEntry[] s_masterSpecimenDictionaryEntries;
        private static DictionaryInfoEntry[] s_antibioticDictionaryEntries;
        private static DictionaryInfoEntry[] s_masterAntibioticDictionaryEntries;
        private static DictionaryInfoEntry[] s_newSpecimensFromMasterDictionary;
        private static DictionaryInfoEntry[] s_newOrganismsFromMasterDictionary;
        private static DictionaryInfoEntry[] s_newAntibioticsFromMasterDictionary;

        // Mechanism Codes

        private static string[] s_betaCodes;
        private static string[] s_esblCodes;
        private static string[] s_inducibleClindamycinCodes;
        private static string[] s_carbapenemaseCodes;
        private static string[] s_diskCodes;
        private static string[] s_micCodes;
        private static string[] s_etestCodes;
        private static string[] s_resistantCodes;
        private static string[] s_intermediateCodes;
        private static string[] s_susceptibleCodes;
        private static string[] s_susceptibleDoseDependentCodes;
        private static string[] s_nonSusceptibleCodes;
        private static string[] s_wildTypeCodes;
        private static string[] s_nonWildTypeCodes;
        private static string[] s_betaPositiveCodes;
        private static string[] s_betaNegativeCodes;

        // Import/export settings

        private static string s_currentSpecimenNumber;
        private static string s_currentPatientNumber;
        private static int s_numTestMethods;  // Variable to keep track of the number of test methods that are being exported on one record
        private static int s_singleTestMethod;
        private static float s_ageStartValue;
        private static float s_ageEndValue;
        private static Criteria[] s_importCriteria;

        /// <summary>
        /// Sets up a standard file-type DictionaryInfo structure to pass to different functions.
        /// </summary>
        /// <param name="fieldName"></param>
        /// <param name="fieldNumber"></param>
        /// <param name="fileType"></param>
        /// <param name="sourceFileName"></param>
        /// <param name="copyTemplateFile"></param>
        /// <returns></returns>
        private static DictionaryInfo CreateCodeListDictInfo(string fieldName, int fieldNumber,
            CodeListDictionaryConfiguration.FormModes fileType, string sourceFileName = "", bool copyTemplateFile = true)
        {
            // The file name joins "List" or "Dict", the field name and the configured laboratory
            // code. For example, a CodeDictionary for field "ANTIBIOTIC" gives
            // "CodeDict_ANTIBIOTIC_<lab code>.txt". A code list gets an empty local-code column
            // name, while a dictionary gets "Local code". FindCodeFields' generic branch matches
            // headers against these configured names, so a code list is not set up with a
            // local-code column.
            DictionaryInfo result = new DictionaryInfo()
            {
                DictListType = "FILE",
                DictFieldName = fieldName,
                DictFieldDelimiter = ',',
                DictFieldNameDescription = "Description",
                DictFieldNameLocalCode = DatabaseHelper.NullSafeString(IIf(fileType == CodeListDictionaryConfiguration.FormModes.CodeList, string.Empty, "Local code")),
                DictFieldNameCalnevioCode = "CALNEVIO code",
                DictFieldNumber = fieldNumber,
                DictFileFormat = DictionaryFileFormats.Text_Comma,
                DictFilePath = Globals.ApplicationPath,
                DictFileName = string.Format("Code{0}_{1}_{2}.txt", IIf(fileType == CodeListDictionaryConfiguration.FormModes.CodeList, "List", "Dict"), fieldName, Globals.BaclinkConfig.LaboratoryCode)
            };

            // Copy the template file
            if (copyTemplateFile && !File.Exists(result.DictFilePath + result.DictFileName) && File.Exists(Globals.ApplicationMachinePath +
                sourceFileName))
                File.Copy(Globals.ApplicationMachinePath + sourceFileName, result.DictFilePath + result.DictFileName);

            // The template is copied only when copyTemplateFile is true, the target file is absent
            // and the source exists under the machine path, so an existing dictionary is never
            // overwritten. Paths are joined by plain concatenation, so both path properties are
            // expected to end with a separator.
            return result;
        }

        /// <summary>
        /// Parses the dictionary file and find the correct fields
        /// </summary>
        /// <param Name="fileName">The filename of the dictionary to parse.</param>
        /// <param Name="targetDictionary">The target dictionary the find fields function fills in.</param>
        /// <returns></returns>
        private static void FindTextCodeFields(string fileName, ref DictionaryInfo targetDictionary)
        {
            // When the file does not exist, targetDictionary is returned unchanged, including its
            // delimiter and format.
            if (File.Exists(fileName))
            {
                // Figure out what text format is being used
                string delimiter = GuessDictionaryDelimiter(fileName);
                // Only a guess of exactly "," is treated as comma-separated; every other guess is
                // recorded as tab-separated.
                if (delimiter == ",")
                {
                    targetDictionary.DictFieldDelimiter = ',';
                    targetDictionary.DictFileFormat = DictionaryFileFormats.Text_Comma;
                }
                else
                {
                    // First() turns the one-character string into the tab char that
                    // DictFieldDelimiter holds.
                    targetDictionary.DictFieldDelimiter = "\t".First();
                    targetDictionary.DictFileFormat = DictionaryFileFormats.Text_Tab;
                }

                // The file is decoded with the code page set in the configuration, so header text
                // with non-ASCII letters is compared as decoded under that page.
                using (System.IO.StreamReader sr = new System.IO.StreamReader(fileName, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage)))
                {
                    // Only the header line is read; an empty file gives an empty header line.
                    string buf = sr.ReadLine() ?? string.Empty; // dictionary headers
                    // A blank element is put in front so header positions start at 1, which
                    // FindCodeFields needs because it treats 0 as "not found". For example, "Local
                    // organism code,CALNEVIO organism code" becomes ["", "Local organism code",
                    // "CALNEVIO organism code"], with a field count of 2.
                    string[] dictionaryHeader = new string[] { "" }.Concat(buf.Split(delimiter.First())).ToArray();
                    // These two flags are local, so only the column positions written into
                    // targetDictionary leave this method.
                    bool badDictionary = false; // Assume dictionary is OK to start with
                    bool ifUpdateDictionary = false;

                    // The mode passed is always CodeDictionary, so the stricter dictionary checks
                    // in FindCodeFields apply whatever kind of file was read.
                    FindCodeFields(dictionaryHeader, dictionaryFieldCount: dictionaryHeader.Length - 1,
                         theCodeListOrDictionary: CodeListDictionaryConfiguration.FormModes.CodeDictionary, badDictionary: ref badDictionary,
                         ifUpdateDictionary: ref ifUpdateDictionary, theDictionary: ref targetDictionary);
                }
            }
        }

        /// <summary>
        /// Grabs the various dictionary headers for later use.
        /// </summary>
        /// <param Name="theDictionaryHeaders">An list of strings of the dictionary file's headers.</param>
        /// <param Name="theDictionary">A reference to a DictionaryInfo structure to fill with index locations of code fields.</param>
        /// <param Name="theCodeListOrDictionary">The type of file we passed in whether to CodeList or CodeDictionary.</param>
        /// <param Name="dictionaryFieldCount">The number of fields in the dictionary.</param>
        /// <returns></returns>
        private static void FindCodeFields(string[] theDictionaryHeaders, ref DictionaryInfo theDictionary, CodeListDictionaryConfiguration.FormModes theCodeListOrDictionary,
                                    int dictionaryFieldCount, ref bool badDictionary, ref bool ifUpdateDictionary)
        {
            // Fields should begin with 1
            theDictionary.DictNumFields = 0;
            // Every position is reset to 0 before the scan, so a position left over from an
            // earlier header cannot survive. After the loop, a value of 0 is what the
            // required-column checks test for.
            theDictionary.DictFieldNumDescription = 0;
            theDictionary.DictFieldNumLocalCode = 0;
            theDictionary.DictFieldNumNhsnLocationCode = 0;
            theDictionary.DictFieldNumNhsnLocationSave = 0;
            theDictionary.DictFieldNumCalnevioCode = 0;
            theDictionary.DictFieldNumCalnevioDepartmentCode = 0;
            theDictionary.DictFieldNumCalnevioInstitutionCode = 0;
            theDictionary.DictFieldNumCalnevioLocationType = 0;
            theDictionary.DictFieldNumCalnevioOrganismFlag = 0;
            theDictionary.DictFieldNumCalnevioSpecimenTypeNumber = 0;

            // The loop starts at 1 to skip the placeholder at index 0 and runs to the last index.
            // If two headers match the same role, the later column wins; for example, "Ward name"
            // at 2 and "Location name" at 4 leave the description at 4.
            for (int i = 1, loopTo = Microsoft.VisualBasic.Information.UBound(theDictionaryHeaders, 1); i <= loopTo; i++)
            {
                // The field name picks which header vocabulary applies. Ward, specimen and
                // organism are matched against CommonFields values, and antibiotic against a
                // literal. A null name is compared as an empty string, and any name not listed
                // falls to the generic branch.
                switch ((theDictionary.DictFieldName ?? ""))
                {
                    case var @case when @case == (CommonFields.Location.Ward ?? ""):
                        {
                            // Headers are upper-cased before comparing, so matching ignores case.
                            // They are not trimmed, so a header with extra spaces matches nothing.
                            switch ((Strings.UCase(theDictionaryHeaders[i]) ?? ""))
                            {
                                // The older "ward" wording and the newer "location" wording both
                                // name the same column.
                                case "LOCAL WARD CODE":
                                case "LOCAL LOCATION CODE":
                                    {
                                        theDictionary.DictFieldNumLocalCode = i;
                                        break;
                                    }

                                case "LOCAL WARD NAME":
                                case "LOCAL LOCATION NAME":
                                case "LOCATION NAME":
                                    {
                                        theDictionary.DictFieldNumDescription = i;
                                        break;
                                    }

                                // Only the older ward header asks for the dictionary to be
                                // rewritten; a "CALNEVIO LOCATION CODE" header is taken as current.
                                case "CALNEVIO WARD CODE":
                                    {
                                        theDictionary.DictFieldNumCalnevioCode = i;

                                        // Tell Import_Codes_from_file to update this dictionary with the correct codes
                                        ifUpdateDictionary = true;
                                        break;
                                    }

                                case "CALNEVIO LOCATION CODE":
                                    {
                                        theDictionary.DictFieldNumCalnevioCode = i;

                                        break;
                                    }

                                case "CALNEVIO INSTITUTION CODE":
                                    {
                                        theDictionary.DictFieldNumCalnevioInstitutionCode = i;

                                        break;
                                    }

                                // Service and department headers are treated as the same column.
                                case "CALNEVIO SERVICE CODE":
                                case "CALNEVIO DEPARTMENT CODE":
                                    {
                                        theDictionary.DictFieldNumCalnevioDepartmentCode = i;
                                        break;
                                    }

                                case "CALNEVIO LOCATION TYPE":
                                    {
                                        theDictionary.DictFieldNumCalnevioLocationType = i;
                                        break;
                                    }
                            }

                            break;
                        }

                    case var case1 when case1 == (CommonFields.Specimen.SpecimenType ?? ""):
                        {
                            switch ((Strings.UCase(theDictionaryHeaders[i]) ?? ""))
                            {
                                // Specimen dictionaries have two CALNEVIO columns: the code, and a
                                // specimen number that the dictionary-mode check below requires.
                                case "CALNEVIO SPECIMEN CODE":
                                    {
                                        theDictionary.DictFieldNumCalnevioCode = i;
                                        break;
                                    }

                                case "CALNEVIO SPECIMEN NUMBER":
                                    {
                                        theDictionary.DictFieldNumCalnevioSpecimenTypeNumber = i;
                                        break;
                                    }

                                case "LOCAL SPECIMEN CODE":
                                    {
                                        theDictionary.DictFieldNumLocalCode = i;
                                        break;
                                    }

                                case "LOCAL SPECIMEN NAME":
                                case "SPECIMEN NAME":
                                    {
                                        theDictionary.DictFieldNumDescription = i;
                                        break;
                                    }
                            }

                            break;
                        }

                    case var case2 when case2 == (CommonFields.Microbiology.Organism ?? ""):
                        {
                            switch ((Strings.UCase(theDictionaryHeaders[i]) ?? ""))
                            {
                                // Organism dictionaries also have an optional flag column. Its
                                // absence does not make the dictionary bad; it only requests an
                                // update.
                                case "CALNEVIO ORGANISM CODE":
                                    {
                                        theDictionary.DictFieldNumCalnevioCode = i;
                                        break;
                                    }

                                case "LOCAL ORGANISM CODE":
                                    {
                                        theDictionary.DictFieldNumLocalCode = i;
                                        break;
                                    }

                                case "LOCAL ORGANISM NAME":
                                case "ORGANISM NAME":
                                    {
                                        theDictionary.DictFieldNumDescription = i;
                                        break;
                                    }

                                case "CALNEVIO ORGANISM FLAG":
                                    {
                                        theDictionary.DictFieldNumCalnevioOrganismFlag = i;
                                        break;
                                    }
                            }

                            break;
                        }

                    // Unlike the other cases, antibiotic dictionaries are matched on the literal
                    // field name "ANTIBIOTIC", not on a CommonFields value.
                    case "ANTIBIOTIC":
                        {
                            switch ((Strings.UCase(theDictionaryHeaders[i]) ?? ""))
                            {
                                // If both the old and the new antibiotic code headers are present,
                                // the later column sets the code position and the version. The
                                // update request raised here is never cleared, though. For
                                // example, old at 2 and new at 3 give position 3 and version "B"
                                // with the update still set.
                                case "CALNEVIO ANTIBIOTIC CODE":
                                    {
                                        theDictionary.DictFieldNumCalnevioCode = i;

                                        // This dictionary was the old form (A Codes) and so it needs to be updated
                                        theDictionary.DictVersion = "A";
                                        ifUpdateDictionary = true;
                                        break;
                                    }

                                case "CALNEVIO5 ANTIBIOTIC CODE":
                                    {
                                        theDictionary.DictFieldNumCalnevioCode = i;

                                        // This dictionary is the correct form
                                        theDictionary.DictVersion = "B";
                                        break;
                                    }

                                case "LOCAL ANTIBIOTIC CODE":
                                    {
                                        theDictionary.DictFieldNumLocalCode = i;
                                        break;
                                    }

                                case "LOCAL ANTIBIOTIC NAME":
                                case "ANTIBIOTIC NAME":
                                    {
                                        theDictionary.DictFieldNumDescription = i;
                                        break;
                                    }
                            }

                            break;
                        }

                    // Headers are compared with the configured column names using text comparison,
                    // which ignores case. The names are tried in the order local code, CALNEVIO
                    // code, description, and a header takes only the first role it matches.
                    default:
                        {
                            // Generic dictionary/codelist
                            if (Strings.StrComp(theDictionary.DictFieldNameLocalCode, theDictionaryHeaders[i], Microsoft.VisualBasic.CompareMethod.Text) == 0)
                            {
                                theDictionary.DictFieldNumLocalCode = i;
                            }
                            else if (Strings.StrComp(theDictionary.DictFieldNameCalnevioCode, theDictionaryHeaders[i], Microsoft.VisualBasic.CompareMethod.Text) == 0)
                            {
                                theDictionary.DictFieldNumCalnevioCode = i;
                            }
                            else if (Strings.StrComp(theDictionary.DictFieldNameDescription, theDictionaryHeaders[i], Microsoft.VisualBasic.CompareMethod.Text) == 0)
                            {
                                theDictionary.DictFieldNumDescription = i;
                            }

                            break;
                        }
                }
            }

            // Check to make sure fields were found for code list or dictionary
            theDictionary.DictNumFields = dictionaryFieldCount;
            // The count leaves out the placeholder. For example, three real headers make an array
            // of length 4 and a count of 3.
            if (theDictionary.DictFieldNumCalnevioCode == 0)
            {
                // At least this field is required
                badDictionary = true;
            }

            // A code list needs only the CALNEVIO code column; a code dictionary must also have a
            // local code column.
            if (theCodeListOrDictionary == CodeListDictionaryConfiguration.FormModes.CodeDictionary)
            {
                // For code dictionaries (not code lists) we need to find all fields, code list will only have what
                // is specified on the form, the description is an additional optional field.
                if (theDictionary.DictFieldNumLocalCode == 0)
                {
                    // Both missing-column checks only set the flag and carry on, so every missing
                    // column is looked at before the caller sees the result.
                    badDictionary = true;
                }

                switch ((theDictionary.DictFieldName ?? ""))
                {
                    case var case4 when case4 == (CommonFields.Specimen.SpecimenType ?? ""):
                        {
                            // A specimen dictionary without the specimen number column is bad and
                            // the method returns at once. No other check follows it in this path.
                            if (theDictionary.DictFieldNumCalnevioSpecimenTypeNumber == 0)
                            {
                                badDictionary = true;
                                return;
                            }

                            break;
                        }

                    case var case5 when case5 == (CommonFields.Microbiology.Organism ?? ""):
                        {
                            // A missing organism flag column only asks for the dictionary to be
                            // rewritten; the dictionary stays usable.
                            if (theDictionary.DictFieldNumCalnevioOrganismFlag == 0)
                                ifUpdateDictionary = true;
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Imports a list of codes into a given dictionary variable from a file.
        /// </summary>
        /// <param Name="TheCodeListOrDictionary">The file type to parse, a code list or a code dictionary.</param>
        /// <param Name="TheDictionary">The DictionaryInfo structure to fill with fields.</param>
        /// <param Name="TheDictionaryHeaders">The headers of the dictionary file.</param>
        /// <param Name="TheDictionaryCodes">The actual codes from the dictionary.</param>
        /// <param Name="NUMCODESMAX">The maximum number of codes in the dictionary.</param>
        /// <returns>Whether it was successful or not.</returns>
        public static bool ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes TheCodeListOrDictionary, ref DictionaryInfo TheDictionary,
                                               ref string[] TheDictionaryHeaders, ref DictionaryInfoEntry[] TheDictionaryCodes, ref int NUMCODESMAX, ref bool IfValidDictionaryCheck, ref bool IfUpdateDictionary)
        {
            // badDictionary is filled by the header scan in each branch and decides between the
            // message box and false, or true, at the end.
            bool badDictionary = false;
            int localCodesNotFoundOnConversionCounter = 0;
            // The output array is replaced before any early return, so a caller that gets false
            // still sees a fresh one-element array and no earlier contents.
            TheDictionaryCodes = new DictionaryInfoEntry[1];

            // User has found the dictionary name ok.
            if (string.IsNullOrEmpty(TheDictionary.DictFileName))
            {
                // An empty file name fails quietly, with no message shown to the user.
                return false;
            }

            bool blnIfExists = false, blnIsSystemFile = false;
            int fieldLength;
            string theFirstLine;
            // A missing file is created as a user code file in the configured code page. In that
            // case the format is not re-detected, so the one already in TheDictionary (Text_Comma
            // from CreateCodeListDictInfo, for instance) is used to read it.
            if (!modDatabaseRoutines.FileExists(TheDictionary.DictFilePath, TheDictionary.DictFileName, ref blnIfExists, ref blnIsSystemFile))
            {
                if (!CodeFileLibrary.CreateUserCodeFile(ref TheDictionary, ref TheCodeListOrDictionary, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage)))
                {
                    return false;
                }
            }
            else if (String_Ext.Is_dBASE(TheDictionary.DictFileName))
            {
                // dBASE and SQLite files are recognised from the file name alone, before any text
                // sniffing.
                TheDictionary.DictFileFormat = DictionaryFileFormats.DBASE;
            }
            else if (String_Ext.IsSQLite(TheDictionary.DictFileName))
            {
                // Explicitly treat file as an SQLite dictionary
                TheDictionary.DictFileFormat = DictionaryFileFormats.SQLite;
            }
            else
            {
                // Only a result of "," is recorded as Text_Comma. Every other result is recorded
                // as Text_Tab, and its first character becomes the field delimiter.
                theFirstLine = GuessDictionaryDelimiter(TheDictionary.DictFilePath + TheDictionary.DictFileName);
                if (theFirstLine == ",")
                {
                    TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Comma;
                }
                else
                {
                    TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Tab;
                }

                TheDictionary.DictFieldDelimiter = theFirstLine.First();
            }

            // The maximum code length depends on the field: 7 for antibiotics and 3 for organisms.
            // Wards and specimens take their export field's database length, and any other field
            // takes the length of the field at DictFieldNumber. Only the text import receives this
            // value.
            switch ((TheDictionary.DictFieldName ?? ""))
            {
                case "ANTIBIOTIC":
                    {
                        fieldLength = 7;
                        break;
                    }

                case var case1 when case1 == (CommonFields.Location.Ward ?? ""):
                    {
                        fieldLength = Globals.BacLinkFields[Globals.FieldNumber.Location].ExportField.dbLength;
                        break;
                    }

                case var case2 when case2 == (CommonFields.Specimen.SpecimenType ?? ""):
                    {
                        fieldLength = Globals.BacLinkFields[Globals.FieldNumber.SpecimenType].ExportField.dbLength;
                        break;
                    }

                case var case3 when case3 == (CommonFields.Microbiology.Organism ?? ""):
                    {
                        fieldLength = 3;
                        break;
                    }

                default:
                    {
                        fieldLength = Globals.BacLinkFields[TheDictionary.DictFieldNumber].ExportField.dbLength;
                        break;
                    }
            }


            // The format string chosen above decides which reader loads the rows. Text goes to
            // ImportTextDictionary, and dBASE and SQLite are read here.
            switch ((TheDictionary.DictFileFormat ?? ""))
            {
                case var case4 when case4 == (DictionaryFileFormats.Text_Comma ?? ""):
                    {
                        string empty = string.Empty;
                        // The text reader reports missing columns back through badDictionary,
                        // which is checked after the switch.
                        ImportTextDictionary(ref TheDictionaryHeaders, ref TheDictionaryCodes, ref TheDictionary,
                                             TheCodeListOrDictionary, NUMCODESMAX, fieldLength, ref empty, Conversions.ToString(TheDictionary.DictFieldDelimiter), ref badDictionary, IfValidDictionaryCheck, IfUpdateDictionary);

                        break;
                    }

                case var case5 when case5 == (DictionaryFileFormats.Text_Tab ?? ""):
                    {
                        string empty = string.Empty;
                        // A file guessed as tab-separated gets a second try as comma-separated
                        // when the first pass finds it bad. If the second try works, the format is
                        // changed to Text_Comma. If it also fails, the format stays Text_Tab while
                        // the delimiter is now ','.
                        ImportTextDictionary(ref TheDictionaryHeaders, ref TheDictionaryCodes, ref TheDictionary, TheCodeListOrDictionary, NUMCODESMAX, fieldLength, ref empty, Conversions.ToString(TheDictionary.DictFieldDelimiter), ref badDictionary, IfValidDictionaryCheck, IfUpdateDictionary);
                        if (badDictionary)
                        {
                            badDictionary = false;

                            // Try importing it as a comma-delimited dictionary
                            TheDictionary.DictFieldDelimiter = ',';
                            ImportTextDictionary(ref TheDictionaryHeaders, ref TheDictionaryCodes, ref TheDictionary, TheCodeListOrDictionary, NUMCODESMAX, fieldLength, ref empty, Conversions.ToString(TheDictionary.DictFieldDelimiter), ref badDictionary, IfValidDictionaryCheck, IfUpdateDictionary);
                            if (!badDictionary)
                            {
                                TheDictionary.DictFileFormat = DictionaryFileFormats.Text_Comma;
                            }
                        }

                        break;
                    }

                case var case6 when case6 == (DictionaryFileFormats.DBASE ?? ""):
                    {
                        // dBASE text is decoded with the Windows OEM encoding for the configured
                        // country, not with the dictionary code page that the text files use.
                        using (TorroTec.dBASE_Library.Reader TheDictionaryReader = new TorroTec.dBASE_Library.Reader(TheDictionary.DictFilePath + TheDictionary.DictFileName,
                               MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode)))
                        {
                            // Field 0 is the deleted field so we add an empty string at the zeroth index
                            TheDictionaryHeaders = new string[TheDictionaryReader.Fields.Count()];
                            // The array is as long as the reader's field count and slot 0 stays
                            // unset. For example, 4 reader fields fill headers 1 to 3 and give a
                            // count of 3.
                            for (int i = 1, loopTo = TheDictionaryReader.Fields.Count() - 1; i <= loopTo; i++)
                                TheDictionaryHeaders[i] = TorroTec.DatabaseHelper.NullSafeString(TheDictionaryReader.Fields[i].dbName);

                            // The caller's mode and update flag are passed on, so the dBASE
                            // headers are checked by the same rules as text headers, and any
                            // request to rewrite the dictionary reaches the caller.
                            FindCodeFields(TheDictionaryHeaders, ref TheDictionary, theCodeListOrDictionary: TheCodeListOrDictionary,
                                           dictionaryFieldCount: TheDictionaryHeaders.Length - 1, ref badDictionary, ref IfUpdateDictionary);

                            // Rows are read by the configured column names, which a bad dictionary lacks.
                            if (badDictionary)
                                break;

                            // The blank first entry keeps real codes at index 1 and up, in line
                            // with the 1-based convention.
                            List<DictionaryInfoEntry> aDictionary = new List<DictionaryInfoEntry>() { new DictionaryInfoEntry() };  // Start collection with a dummy blank entry
                            Dictionary<string, object> TheDictionaryReaderRow;
                            TheDictionaryReaderRow = TheDictionaryReader.GetNextRecord();
                            while (TheDictionaryReaderRow is not null)
                            {
                                string newLocalCode = string.Empty;
                                string newDescription = string.Empty;

                                // The CALNEVIO code is trimmed but the local code and description
                                // read below are not, so any padding in those dBASE values is
                                // kept.
                                string newCalnevioCode = DatabaseHelper.NullSafeString(TheDictionaryReaderRow[TheDictionary.DictFieldNameCalnevioCode]).Trim();

                                // The positions found by the header scan decide whether a column
                                // exists. The value is then read by its configured name.
                                if (TheDictionary.DictFieldNumLocalCode > 0)
                                    newLocalCode = DatabaseHelper.NullSafeString(TheDictionaryReaderRow[TheDictionary.DictFieldNameLocalCode]);

                                if (TheDictionary.DictFieldNumDescription > 0)
                                    newDescription = DatabaseHelper.NullSafeString(TheDictionaryReaderRow[TheDictionary.DictFieldNameDescription]);

                                // Rows with a blank CALNEVIO code are dropped, so the array can be
                                // shorter than the file.
                                if (!string.IsNullOrWhiteSpace(newCalnevioCode))
                                {
                                    DictionaryInfoEntry newDictionaryEntry = new DictionaryInfoEntry()
                                    {
                                        DictCalnevioCode = newCalnevioCode,
                                        DictLocalCode = newLocalCode,
                                        DictFullText = newDescription
                                    };

                                    aDictionary.Add(newDictionaryEntry);
                                }

                                TheDictionaryReaderRow = TheDictionaryReader.GetNextRecord();
                            }

                            // A file with no rows that have a CALNEVIO code yields just the single
                            // blank entry.
                            TheDictionaryCodes = aDictionary.ToArray();
                        }
                        break;
                    }
                case var case7 when case7 == (DictionaryFileFormats.SQLite ?? ""):
                    {
                        // The header scan does not run for SQLite, so this branch never sets
                        // badDictionary. The table is the one named by DictFieldName, and rows are
                        // sorted by description. For example, names "CALNEVIO code",
                        // "Description", "Local code" and "WARD" give SELECT [CALNEVIO code] AS
                        // [Code], [Description] AS [Description], [Local code] AS [Local] FROM
                        // [WARD] ORDER BY [Description] ASC.
                        string theQuery = string.Format(@"SELECT [{0}] AS [Code], [{1}] AS [Description]{2} FROM [{3}] " +
                                                         "ORDER BY [{1}] ASC",
                                                         EscapeSqlIdentifier(TheDictionary.DictFieldNameCalnevioCode), EscapeSqlIdentifier(TheDictionary.DictFieldNameDescription),
                                                         IIf(string.IsNullOrEmpty(TheDictionary.DictFieldNameLocalCode), string.Empty,
                                                         string.Format(", [{0}] AS [Local]", EscapeSqlIdentifier(TheDictionary.DictFieldNameLocalCode))), EscapeSqlIdentifier(TheDictionary.DictFieldName));
                        List<DictionaryInfoEntry> aDictionary = new List<DictionaryInfoEntry>() { new DictionaryInfoEntry() };  // Start collection with a dummy blank entry
                        // Connection, command and reader are all disposed when the loop ends or an
                        // exception leaves it.
                        using (SQLiteConnection cn = new SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(TheDictionary.DictFilePath + TheDictionary.DictFileName)))
                        {
                            cn.Open();
                            using (SQLiteCommand cm = new SQLiteCommand(theQuery, cn))
                            {
                                using (SQLiteDataReader dr = cm.ExecuteReader())
                                {
                                    while (dr.Read())
                                    {
                                        string newLocalCode = string.Empty;
                                        // Rows whose trimmed code is empty are skipped, as in the
                                        // dBASE branch.
                                        string newCalnevioCode = DatabaseHelper.NullSafeString(dr["Code"]).Trim();
                                        string newFullText = string.Empty;

                                        // The Local column exists in the result only when a
                                        // local-code name was configured, so reading it is gated
                                        // on the same test that built the query.
                                        if (!string.IsNullOrEmpty(TheDictionary.DictFieldNameLocalCode))
                                            newLocalCode = DatabaseHelper.NullSafeString(dr["Local"]).Trim();

                                        if (!string.IsNullOrEmpty(TheDictionary.DictFieldNameDescription))
                                            newFullText = DatabaseHelper.NullSafeString(dr["Description"]).Trim();

                                        if (!string.IsNullOrEmpty(newCalnevioCode))
                                        {
                                            DictionaryInfoEntry newDictionaryEntry = new DictionaryInfoEntry()
                                            {
                                                DictCalnevioCode = newCalnevioCode,
                                                DictLocalCode = newLocalCode,
                                                DictFullText = newFullText,
                                            };

                                            aDictionary.Add(newDictionaryEntry);
                                        }
                                    }
                                }
                            }
                        }

                        // As with dBASE, index 0 holds the blank entry and the rows follow in
                        // description order.
                        TheDictionaryCodes = aDictionary.ToArray();

                        break;
                    }
            }

            // The message shows the file name, two carriage returns and the resource text about
            // missing fields. The codes already loaded stay in TheDictionaryCodes.
            if (badDictionary)
            {
                Microsoft.VisualBasic.Interaction.MsgBox(TheDictionary.DictFileName + "\r\r" + TorroTec.TorroTec_Resources.Resources.TheDictionaryIsMissingSomeRequiredFields, Microsoft.VisualBasic.MsgBoxStyle.OkOnly);
                return false;
            }
            else
            {
                // The CALNEVIO drug check runs only for antibiotic dictionaries, and only when this
                // is not a validity check call.
                if (!IfValidDictionaryCheck)
                {
                    // The drug check compares against the literal "ANTIBIOTIC", as the column
                    // switch and the length switch do.
                    if (TheDictionary.DictFieldName == "ANTIBIOTIC")
                        CheckValidCalnevioDrugs(true);
                }
            }

            // true is returned for every format once no missing columns were reported, even when
            // only the blank entry was loaded.
            return true;
        }

        /// <summary>
        /// Quotes a name for use inside square brackets in an SQLite statement.
        /// </summary>
        private static string EscapeSqlIdentifier(string name)
        {
            // A null name becomes empty and each "]" is doubled, which is how SQLite reads a
            // bracket inside [...]. For example, "Code]X" becomes "Code]]X" and is read back as
            // the column Code]X.
            return (name ?? string.Empty).Replace("]", "]]");
        }

    }
}
