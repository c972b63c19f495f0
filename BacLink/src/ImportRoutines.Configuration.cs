using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// The configuration routines of the VB module modImportRoutines that the C# ImportRoutines
    /// callers use: defaults, completing a configuration after it is read, code lists and the
    /// export criteria.
    /// </summary>
    static partial class ImportRoutines
    {
        /// <summary>Countries whose files default to the Big5 code page (950)</summary>
        private static readonly HashSet<string> Big5Countries = new HashSet<string> { "TWN", "HKG", "MAC" };
        /// <summary>Countries whose files default to the simplified Chinese code page (936)</summary>
        private static readonly HashSet<string> SimplifiedChineseCountries = new HashSet<string> { "CHN", "SGP" };

        // Master dictionary lookups (code -> line), built on first use by MatchDictionary
        private static Dictionary<string, int> MasterOrganismLookup { get; set; }
        private static Dictionary<string, int> MasterAntibioticLookup { get; set; }
        private static Dictionary<string, int> MasterSpecimenTypeLookup { get; set; }

        /// <summary>
        /// Returns the whole conversion configuration to empty defaults before a configuration is
        /// loaded or edited: empty texts and code lists, the four dictionaries with their default
        /// column layout, no fields, drugs or criteria, and no valid-entries temp file.
        /// </summary>
        public static void InitializeConfiguration()
        {
            try
            {
                ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;
                config.Version = string.Empty;
                config.LaboratoryName = string.Empty;
                config.LaboratoryCode = string.Empty;
                config.CountryCode = string.Empty;

                config.MaleCodes = string.Empty;
                config.FemaleCodes = string.Empty;
                config.OtherSexCodes = string.Empty;
                config.UnknownSexCodes = string.Empty;
                config.IgnoredSexCodes = string.Empty;

                config.BetaPositiveCodes = string.Empty;
                config.BetaNegativeCodes = string.Empty;
                config.IgnoredBetaLactamaseCodes = string.Empty;

                config.DiskCodes = string.Empty;
                config.MicCodes = string.Empty;
                config.ETestCodes = string.Empty;
                config.IgnoredTestMethods = string.Empty;

                config.ResistantCodes = string.Empty;
                config.IntermediateCodes = string.Empty;
                config.SusceptibleCodes = string.Empty;
                config.SusceptibleDoseDependentCodes = string.Empty;
                config.NonSusceptibleCodes = string.Empty;
                config.WildTypeCodes = string.Empty;
                config.NonWildTypeCodes = string.Empty;
                config.IgnoredInterpretationCodes = string.Empty;
                config.CLSI_GuidelineCodes = new List<string>();
                config.EUCAST_GuidelineCodes = new List<string>();
                config.SFM_GuidelineCodes = new List<string>();
                config.Ignored_GuidelineCodes = new List<string>();

                config.UseAntibioticDictionary = false;
                config.SupplementalDataFieldList = string.Empty;
                config.DictionaryFileOrigin = string.Empty;
                config.DictionaryFileCodePage = 0;

                config.SpecimenDate.Initialize();
                config.BirthDate.Initialize();
                config.DateAdmission.Initialize();
                config.DateFinalized.Initialize();

                InitializeDictionary(ref config.LocationDictionary, CommonFields.Location.Ward);
                InitializeDictionary(ref config.SpecimenDictionary, CommonFields.Specimen.SpecimenType);
                InitializeDictionary(ref config.OrganismDictionary, CommonFields.Microbiology.Organism);
                // The antibiotic dictionary is keyed by the literal "ANTIBIOTIC" rather than a
                // CommonFields name.
                InitializeDictionary(ref config.AntibioticDictionary, Globals.StandardWhokeys.Antibiotic);

                config.ImportFile.FileFormat = string.Empty;
                config.ImportFile.DataFileLocation = string.Empty;
                config.ImportFile.DataFileName = string.Empty;
                config.ImportFile.DataTableName = string.Empty;
                config.ImportFile.FileOrigin = string.Empty;
                config.ImportFile.CodePage = 0;
                config.ImportFile.FieldDelimiter = string.Empty;
                config.ImportFile.ExcelStartColumn = string.Empty;
                config.ImportFile.ExcelStartRow = 0;
                config.ImportFile.Header = false;
                config.ImportFile.SingleRows = false;
                config.ImportFile.VariableSequence = false;
                config.ImportFile.Proprietary = false;
                config.ImportFile.ProprietaryFixed = false;
                config.ImportFile.MultipleMethodsPerLine = false;
                // This is the only import flag that defaults to true.
                config.ImportFile.HasAntibioticResults = true;
                config.ImportFile.TestGuidelines = string.Empty;
                config.ImportFile.Initialize();

                config.ExportFile.DataFileLocation = string.Empty;
                config.ExportFile.DataFileName = string.Empty;
                config.ExportFile.FilterOrCriteria = false;
                config.ExportFile.DataFilter = 0;

                // Each code list is reduced to a single element, index 0, so loops see an empty list.
                s_betaCodes = s_esblCodes = s_inducibleClindamycinCodes = s_diskCodes = s_micCodes = s_etestCodes = new string[1];
                s_resistantCodes = s_intermediateCodes = s_susceptibleCodes = s_susceptibleDoseDependentCodes = s_nonSusceptibleCodes = new string[1];
                s_wildTypeCodes = s_nonWildTypeCodes = s_carbapenemaseCodes = s_betaPositiveCodes = s_betaNegativeCodes = new string[1];

                Globals.FieldNumber = default;
                // After this the field list is empty, so DefineStandardImportFields must run
                // before any import.
                Globals.BacLinkFields = new Type_ImportExportFields[1];
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[1];
                Globals.Criteria = new Criteria[1];
                Globals.Locations = new CalnevioLocation[1];
                Globals.Institutions = new string[1];
                Globals.Departments = new string[1];

                File.Delete(Globals.TemporaryFilesPath + Globals.ValidEntriesTempFile);
            }
            catch (Exception ex)
            {
                bool cancel = false;
                MainModule.SystemErrorHandler(ex, "InitializeConfiguration", ModuleName, false, ref cancel);
            }
        }

        /// <summary>
        /// An empty tab-delimited text dictionary of the field, with the column layout of its
        /// kind: location (local code, description, CALNEVIO code, institution, department,
        /// location type), specimen (CALNEVIO code, specimen type number, local code,
        /// description), organism (CALNEVIO code, local code, description, flags) or antibiotic
        /// (CALNEVIO code, local code, description).
        /// </summary>
        private static void InitializeDictionary(ref DictionaryInfo theDictionary, string theDictionaryFieldName)
        {
            theDictionary = new DictionaryInfo
            {
                DictFieldName = theDictionaryFieldName,
                DictFileFormat = DictionaryFileFormats.Text_Tab,
                DictFieldDelimiter = '\t'
            };

            if (theDictionaryFieldName == CommonFields.Location.Ward)
            {
                theDictionary.DictNumFields = 6;
                theDictionary.DictFieldNumLocalCode = 1;
                theDictionary.DictFieldNumDescription = 2;
                theDictionary.DictFieldNumCalnevioCode = 3;
                theDictionary.DictFieldNumCalnevioInstitutionCode = 4;
                theDictionary.DictFieldNumCalnevioDepartmentCode = 5;
                theDictionary.DictFieldNumCalnevioLocationType = 6;
            }
            else if (theDictionaryFieldName == CommonFields.Specimen.SpecimenType)
            {
                theDictionary.DictNumFields = 4;
                theDictionary.DictFieldNumLocalCode = 3;
                theDictionary.DictFieldNumCalnevioCode = 1;
                theDictionary.DictFieldNumDescription = 4;
                theDictionary.DictFieldNumCalnevioSpecimenTypeNumber = 2;
            }
            else if (theDictionaryFieldName == CommonFields.Microbiology.Organism)
            {
                theDictionary.DictNumFields = 4;
                theDictionary.DictFieldNumLocalCode = 2;
                theDictionary.DictFieldNumCalnevioCode = 1;
                theDictionary.DictFieldNumDescription = 3;
                theDictionary.DictFieldNumCalnevioOrganismFlag = 4;
            }
            else if (theDictionaryFieldName == Globals.StandardWhokeys.Antibiotic)
            {
                theDictionary.DictNumFields = 3;
                theDictionary.DictFieldNumCalnevioCode = 1;
                theDictionary.DictFieldNumLocalCode = 2;
                theDictionary.DictFieldNumDescription = 3;
            }
        }

        /// <summary>
        /// The code page of a file: Big5 or simplified Chinese for those countries (with messages
        /// in the default language), else the country's OEM page for ASCII files, its ANSI page
        /// for ANSI files and UTF-8 for Unicode files; any other origin gives 0.
        /// </summary>
        private static int DefaultCodePage(string fileOrigin)
        {
            string country = (Globals.BaclinkConfig.CountryCode ?? string.Empty).ToUpperInvariant();
            if (Properties.Settings.Default.MessagesCultureCode == StaticTranslations.DefaultCultureCode)
            {
                if (Big5Countries.Contains(country))
                    return 950;
                if (SimplifiedChineseCountries.Contains(country))
                    return 936;
            }
            if (fileOrigin == EncodingHelper.FileTypes.ASCII)
                return MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode).CodePage;
            if (fileOrigin == EncodingHelper.FileTypes.ANSI)
                return MainModule.WindowsSystemDefaultAnsiEncoding(Globals.BaclinkConfig.CountryCode).CodePage;
            if (fileOrigin == EncodingHelper.FileTypes.Unicode)
                return Encoding.UTF8.CodePage;
            return 0;
        }

        /// <summary>
        /// Completes a configuration just read: default code pages, folders and guideline, the
        /// standard fields and the format's preset layout, fixed values ('US' in quotes), the
        /// valid codes, and the antibiotic checks. A failed check raises SystemCancelConversion.
        /// </summary>
        private static void FinishConfiguration(bool NoMessages, int locDrugResultCount, int locDrugNameCount, string CallingArea)
        {
            ref Type_BacLinkConfiguration config = ref Globals.BaclinkConfig;

            // Additional information left over from earlier versions
            if (string.IsNullOrEmpty(config.DictionaryFileOrigin))
                config.DictionaryFileOrigin = EncodingHelper.FileTypes.ANSI;
            if (config.DictionaryFileCodePage == 0)
                config.DictionaryFileCodePage = DefaultCodePage(config.DictionaryFileOrigin);

            if (string.IsNullOrEmpty(config.ImportFile.DataFileLocation))
            {
                string dataPath = Globals.ApplicationDataPath;
                config.ImportFile.DataFileLocation = MainModule.UsePath(ref dataPath);
            }
            if (string.IsNullOrEmpty(config.ImportFile.FileOrigin))
                config.ImportFile.FileOrigin = EncodingHelper.FileTypes.ANSI;
            if (config.ImportFile.CodePage == 0)
                config.ImportFile.CodePage = DefaultCodePage(config.ImportFile.FileOrigin);

            // A stored NCCLS value is treated as CLSI.
            if (string.IsNullOrEmpty(config.ImportFile.TestGuidelines) || config.ImportFile.TestGuidelines == "NCCLS")
                config.ImportFile.TestGuidelines = "CLSI";

            // At least one field for reading antibiotics; drug arrays are read from index 1.
            if (config.ImportFile.HasAntibioticResults && Globals.ImportFileDrugs.Length == 1)
                Globals.ImportFileDrugs = new Type_ImportAntibioticFields[2];

            // The characteristics of the data fields that depend on the file format
            GetImportFileFormatProperties(ref Globals.BaclinkConfig, false);

            // The standard fields are rebuilt when none exist yet, and always for proprietary
            // fixed formats.
            if (Globals.BacLinkFields.Length == 1 || config.ImportFile.ProprietaryFixed)
                DefineStandardImportFields();
            FindStandardExportFields();

            // An empty organism mapping means no fields are mapped yet, so the format's default
            // layout is loaded.
            if (string.IsNullOrEmpty(Globals.BacLinkFields[Globals.FieldNumber.Organism].ImportField.LocalFieldName))
            {
                string format = config.ImportFile.FileFormat ?? string.Empty;
                if (format == BacLinkInputFileFormats.SIRscan)
                    FileFormatDefaultConfigurations.SirScan();
                else if (format == BacLinkInputFileFormats.Vitek_Observa)
                    FileFormatDefaultConfigurations.VitekObserva();
                else if (format == BacLinkInputFileFormats.Copernico)
                    FileFormatDefaultConfigurations.Copernico();
                else if (format == BacLinkInputFileFormats.NARMS)
                    FileFormatDefaultConfigurations.NARMS();
                else if (format == BacLinkInputFileFormats.MIKRA_Croatia)
                    FileFormatDefaultConfigurations.CroatiaMikra("CROATIA-MIKRA-TEXT");
                else if (format == BacLinkInputFileFormats.MicroscanInterface)
                    FileFormatDefaultConfigurations.MicroscanInterface();
                else if (format == "MICROSCAN (KENTAI)")
                    FileFormatDefaultConfigurations.MicroscanKentai(false);
                else if (format == "MICROSCAN (MAE)")
                    FileFormatDefaultConfigurations.MicroscanMAE(false);
                else if (format == BacLinkInputFileFormats.MicroscanLabPro)
                    FileFormatDefaultConfigurations.MicroscanLabproExport();
                else if (format == BacLinkInputFileFormats.BD_Epicenter)
                    FileFormatDefaultConfigurations.BDEpiCenterExport();
                else if (format == BacLinkInputFileFormats.Vitek_Compact_Vitek2)
                    FileFormatDefaultConfigurations.VitekCompactVitek2();
                else if (format == "MIC 2000")
                    FileFormatDefaultConfigurations.Mic2000(false);
            }

            // The date formats from the configuration, after any format-specific mapping
            Globals.BacLinkFields[Globals.FieldNumber.SpecimenDate].ImportField.DateField = config.SpecimenDate;
            Globals.BacLinkFields[Globals.FieldNumber.DateOfBirth].ImportField.DateField = config.BirthDate;
            // The codes are wrapped in quotes so the loop below turns them into fixed values.
            if (string.IsNullOrEmpty(Globals.BacLinkFields[Globals.FieldNumber.Country].ImportField.LocalFieldName))
                Globals.BacLinkFields[Globals.FieldNumber.Country].ImportField.LocalFieldName = "'" + config.CountryCode + "'";
            if (string.IsNullOrEmpty(Globals.BacLinkFields[Globals.FieldNumber.Laboratory].ImportField.LocalFieldName))
                Globals.BacLinkFields[Globals.FieldNumber.Laboratory].ImportField.LocalFieldName = "'" + config.LaboratoryCode + "'";

            // A field name in single quotes, e.g. 'US', is a fixed value, not a column.
            for (int i = 1; i < Globals.BacLinkFields.Length; i++)
            {
                ref Type_ImportNormalFields field = ref Globals.BacLinkFields[i].ImportField;
                string name = field.LocalFieldName ?? string.Empty;
                if (name.Length >= 2 && name.StartsWith("'") && name.EndsWith("'"))
                {
                    field.LocalFixedValue = name.Substring(1, name.Length - 2);
                    field.LocalFieldName = string.Empty;
                }
            }

            ReadValidCodes(CallingArea == "IMPORT");

            if (config.ImportFile.VariableSequence)
            {
                // There should be one antibiotic code field for each antibiotic result field.
                if (!config.ImportFile.ProprietaryFixed && locDrugNameCount != locDrugResultCount && !NoMessages)
                {
                    if (!Globals.BatchMode)
                        MessageBox.Show(TorroTec_Resources.Resources.TheNumberOfAntibioticCodeFieldsIsDifferentFromTheNumberOfAntibioticResultFields
                            + "\r\r" + TorroTec_Resources.Resources.ReviewYourFileConfiguration);
                    Globals.SystemCancelConversion = true;
                }
                config.UseAntibioticDictionary = true;
            }
            else
            {
                // These formats carry antibiotic codes in the data, so results are matched
                // through the antibiotic dictionary.
                string format = config.ImportFile.FileFormat ?? string.Empty;
                if (format == BacLinkInputFileFormats.SIRscan || format == BacLinkInputFileFormats.MicroscanLabPro
                    || format == BacLinkInputFileFormats.Vitek_Compact_Vitek2 || format == BacLinkInputFileFormats.SENAITE
                    || format == BacLinkInputFileFormats.PrilaLia_Text || format == BacLinkInputFileFormats.PrilaLia_Excel)
                {
                    config.UseAntibioticDictionary = true;
                }
                else
                {
                    // Other layouts map columns directly to CALNEVIO codes. Only the import area
                    // checks that every column has one.
                    config.UseAntibioticDictionary = false;
                    if (CallingArea == "IMPORT")
                    {
                        CheckValidCalnevioDrugs(false);
                        bool missingDrugNames = Globals.ImportFileDrugs.Skip(1).Any(d => string.IsNullOrEmpty(d.DrugCalnevioCode));
                        if (missingDrugNames && !NoMessages)
                        {
                            if (!Globals.BatchMode)
                                MessageBox.Show(TorroTec_Resources.Resources.YouHaveNotDefinedAllOfTheAntibioticFields + "\r\r"
                                    + TorroTec_Resources.Resources.YouShouldReturnToEditFormatFileStructureDataFields + "\r"
                                    + TorroTec_Resources.Resources.SelectDefineForEachAntibioticField);
                            Globals.SystemCancelConversion = true;
                        }
                    }
                }
            }

            // Columns are matched by position only when the file has no header row and nothing
            // has cancelled the conversion.
            if (!Globals.SystemCancelConversion && !config.ImportFile.Header)
                MatchDataFieldNamesWithoutHeader();
        }

        /// <summary>
        /// Reads the code list and code dictionary of every field from the valid-entries temp
        /// file. With importCodes they are kept (s_codeLists, s_codeDictionaries by dbName) for
        /// the conversion. Location, specimen and organism use their dictionary file when one is
        /// named in the configuration.
        /// </summary>
        private static void ReadValidCodes(bool importCodes)
        {
            bool cancel = false;
            try
            {
                if (importCodes)
                {
                    s_codeLists.Clear();
                    s_codeDictionaries.Clear();
                }
                string tempPath = Globals.TemporaryFilesPath;
                string tempFile = Globals.ValidEntriesTempFile;
                bool codeConfiguration = false;
                for (int counter = 1; counter < Globals.BacLinkFields.Length; counter++)
                {
                    string dbName = Globals.BacLinkFields[counter].ExportField.dbName;
                    var validEntries = new DictionaryInfoEntry[1];
                    CodeFileLibrary.RetrieveUserCodes(counter, CodeListDictionaryConfiguration.FormModes.CodeList, ref tempPath, ref tempFile, ref validEntries, ref importCodes, ref codeConfiguration);
                    if (importCodes)
                        s_codeLists[dbName] = validEntries.Skip(1).ToList();

                    validEntries = new DictionaryInfoEntry[1];
                    CodeFileLibrary.RetrieveUserCodes(counter, CodeListDictionaryConfiguration.FormModes.CodeDictionary, ref tempPath, ref tempFile, ref validEntries, ref importCodes, ref codeConfiguration);
                    if (importCodes)
                    {
                        var dictionary = new Dictionary<string, DictionaryInfoEntry>(StringComparer.InvariantCultureIgnoreCase);
                        foreach (DictionaryInfoEntry entry in validEntries.Skip(1))
                            dictionary.Add(entry.DictLocalCode, entry);
                        s_codeDictionaries[dbName] = dictionary;
                    }
                }

                if (Globals.FieldNumber.Organism != 0 && !string.IsNullOrEmpty(Globals.BaclinkConfig.OrganismDictionary.DictFileName))
                    Globals.BacLinkFields[Globals.FieldNumber.Organism].ExportField.CodeDictionary.DictListType = "FILE";
                if (Globals.FieldNumber.SpecimenType != 0 && !string.IsNullOrEmpty(Globals.BaclinkConfig.SpecimenDictionary.DictFileName))
                    Globals.BacLinkFields[Globals.FieldNumber.SpecimenType].ExportField.CodeDictionary.DictListType = "FILE";
                if (Globals.FieldNumber.Location != 0 && !string.IsNullOrEmpty(Globals.BaclinkConfig.LocationDictionary.DictFileName))
                    Globals.BacLinkFields[Globals.FieldNumber.Location].ExportField.CodeDictionary.DictListType = "FILE";
            }
            catch (Exception ex)
            {
                MainModule.SystemErrorHandler(ex, "ReadValidCodes", ModuleName, true, ref cancel);
                Globals.UserCancelConversion = cancel;
            }
        }

        /// <summary>
        /// Reads one "name = value" line of the [EXPORT FILTER] section into Globals.Criteria:
        /// the "at least one criterion" flag, an age range ("0-4"), a list of specimen types
        /// (English codes, kept as local codes), a list of values, or a date range
        /// ("1901-01-01 - 2100-12-31"). The name must equal the field's dbName. A line without
        /// "=" or naming no field adds nothing.
        /// </summary>
        private static bool ReadMacroCriteria(ref string TheParameterLine)
        {
            try
            {
                string parameterLine = TheParameterLine;
                int equalSignLocation = Strings.InStr(parameterLine, "=");
                if (equalSignLocation <= 0)
                    return false;
                string name = Strings.Trim(Strings.Left(parameterLine, equalSignLocation - 1));
                string value = Strings.Trim(Strings.Mid(parameterLine, equalSignLocation + 1));
                if (Strings.UCase(name) == "ISOLATES SATISFY AT LEAST ONE OF THE CRITERIA")
                {
                    // Any value other than TRUE, in any case, turns the flag off.
                    Globals.BaclinkConfig.ExportFile.FilterOrCriteria = Strings.UCase(value) == "TRUE";
                    return false;
                }

                // A value ending in "(Exclude)", e.g. "ur, bl  (Exclude)", leaves out the isolates
                // it matches; the qualifier is taken off the value.
                int open = value.LastIndexOf('('), close = value.LastIndexOf(')');
                bool exclude = open > 0 && close > open && Strings.UCase(value.Substring(open + 1, close - open - 1).Trim()) == "EXCLUDE";
                if (exclude)
                    value = value.Substring(0, open).Trim();

                for (int i = 1; i < Globals.BacLinkFields.Length; i++)
                {
                    // The name is compared case-sensitively with dbName; only the first matching
                    // field gets a criterion.
                    if (name != Globals.BacLinkFields[i].ExportField.dbName)
                        continue;
                    Array.Resize(ref Globals.Criteria, Globals.Criteria.Length + 1);
                    // the format's criteria are its user-defined data filter (the Data Filter screen shows them so)
                    Globals.BaclinkConfig.ExportFile.DataFilter = 2;
                    ref Criteria criteria = ref Globals.Criteria[Globals.Criteria.Length - 1];
                    int hyphen = Strings.InStr(value, "-");
                    criteria.VariableFieldNumber = i;
                    criteria.ExcludeIsolate = exclude;
                    string[] values = new string[1];
                    int count = 0;
                    switch (Globals.BacLinkFields[i].ExportField.dbType)
                    {
                        case "TEXT":
                            if (Globals.BacLinkFields[i].ExportField.dbName == CommonFields.Origin.Age)
                            {
                                // The value must contain a hyphen, e.g. "0-4"; without one Left
                                // raises an error, which is reported.
                                criteria.DisplayTextEnglish = value;
                                criteria.DisplayText = value;
                                criteria.StartAge = Strings.Trim(Strings.Left(value, hyphen - 1));
                                criteria.EndAge = Strings.Trim(Strings.Mid(value, hyphen + 1));
                            }
                            else
                            {
                                // TextValues becomes tab A tab B tab, so each code is matched with
                                // its surrounding tabs; DisplayText becomes "A, B".
                                bool specimens = Globals.BacLinkFields[i].ExportField.dbName == CommonFields.Specimen.SpecimenType;
                                Misc.ParseDelimitedLine(value, ",", true, ref count, ref values, 0, true);
                                var texts = new List<string>();
                                var english = new List<string>();
                                for (int k = 1; k < values.Length; k++)
                                {
                                    string code = specimens ? GetSpecimenCodeLanguage(string.Empty, values[k]) : values[k];
                                    criteria.TextValues = string.Concat(criteria.TextValues, "\t", code);
                                    texts.Add(code);
                                    english.Add(values[k]);
                                }
                                criteria.TextValues = string.Concat(criteria.TextValues, "\t");
                                criteria.DisplayText = string.Concat(criteria.DisplayText, string.Join(", ", texts));
                                criteria.DisplayTextEnglish = specimens ? string.Concat(criteria.DisplayTextEnglish, string.Join(", ", english)) : criteria.DisplayText;
                            }
                            break;

                        case "DATE":
                            // e.g. '1901-2100': everything from 1901 to 2100. Both ends must be
                            // dates in the current culture; otherwise the criterion stays empty.
                            string start = Strings.Trim(Strings.Left(value, hyphen - 1));
                            string end = Strings.Trim(Strings.Mid(value, hyphen + 1));
                            if (Information.IsDate(start) && Information.IsDate(end))
                            {
                                criteria.StartDate = Conversions.ToDate(start);
                                criteria.EndDate = Conversions.ToDate(end);
                                criteria.DisplayText = criteria.StartDate.ToString("d-MMM-yyyy") + " -- " + criteria.EndDate.ToString("d-MMM-yyyy");
                            }
                            break;
                    }
                    break;
                }
                return false;
            }
            catch (Exception ex)
            {
                bool cancel = false;
                MainModule.SystemErrorHandler(ex, "ReadMacroCriteria", ModuleName, false, ref cancel);
                return false;
            }
        }
    }
}
