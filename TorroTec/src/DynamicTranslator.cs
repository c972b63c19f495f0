using CsvHelper;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using TorroTec.Properties;

namespace TorroTec
{
    /// <summary>
    /// Static translation store: one table per category, keyed by the upper-case English text, then
    /// by the English name of the language.
    /// </summary>
    public class DynamicTranslator
    {
        //if we don't specify this, then lookups will just return the english name, since that's the closest we can get

        private static Dictionary<string, System.Tuple<string, string>> s_myLanguageDict;

        /// <summary>
        /// Internal method used to store the DataFieldsLanguage Property.
        /// </summary>
        private static string InternalDataFieldLanguage { get; set; }
        /// <summary>
        /// Represents the current application-wide language for all data fields.
        /// If this value is not specified, English will be used by default
        /// </summary>
        public static string DataFieldsLanguage
        {
            // Null until a setter is called; GenericLookup then returns the English text
            // unchanged.
            get => InternalDataFieldLanguage;
            private set => InternalDataFieldLanguage = value;
        }

        // Internal method used to store the AntibioticsLanguage Property.
        private static string InternalAntibioticsLanguage { get; set; }
        /// <summary>
        /// Represents the current application-wide language for all antibiotics.
        /// If this value is not specified, English will be used by default
        /// </summary>
        public static string AntibioticsLanguage
        {
            get => InternalAntibioticsLanguage;
            private set => InternalAntibioticsLanguage = value;
        }

        // Internal method used to store the CountriesLanguage Property.
        private static string InternalCountriesLanguage { get; set; }
        /// <summary>
        /// Represents the current application-wide language for all countries.
        /// If this value is not specified, English will be used by default
        /// </summary>
        public static string CountriesLanguage
        {
            get => InternalCountriesLanguage;
            private set => InternalCountriesLanguage = value;
        }

        // Internal method used to store the ExpertRulesLanguage Property.
        private static string InternalExpertRulesLanguage { get; set; }
        /// <summary>
        /// Represents the current application-wide language for all interpretive rules.
        /// If this value is not specified, English will be used by default
        /// </summary>
        public static string ExpertRulesLanguage
        {
            get => InternalExpertRulesLanguage;
            private set => InternalExpertRulesLanguage = value;
        }

        // Internal method used to store the OrganismsLanguage Property.
        private static string InternalOrganismsLanguage { get; set; }
        /// <summary>
        /// Represents the current application-wide language for all organisms.
        /// If this value is not specified, English will be used by default.
        /// </summary>
        public static string OrganismsLanguage
        {
            // Unlike the first four categories, this one has a public setter, so callers can
            // assign a language name directly without going through LookupLanguage.
            get => InternalOrganismsLanguage;
            set => InternalOrganismsLanguage = value;
        }

        // Internal method used to store the CodeListLanguage Property.
        private static string InternalCodeListLanguage { get; set; }
        /// <summary>
        /// Represents the current application-wide language for all code lists and code types (i.e. specimen source).
        /// If this value is not specified, English will be used by default.
        /// </summary>
        public static string CodeListLanguage
        {
            get => InternalCodeListLanguage;
            set => InternalCodeListLanguage = value;
        }

        // Internal method used to store the ReportsLanguage Property.
        private static string InternalReportsLanguage { get; set; }
        /// <summary>
        /// Represents the current application-wide language for all report and chart names.
        /// If this value is not specified, English will be used by default.
        /// </summary>
        public static string ReportsLanguage
        {
            get => InternalReportsLanguage;
            set => InternalReportsLanguage = value;
        }

        //This is a critical table of which languages we support, and its accompanying dictionary that maps an English language name to a culture code
        //The string is the English name of the language
        //The first string in the tuple is the culture code that ties to this language so we can manipulate the UI
        //The second string in the tuple is the localized string in the language it describes (i.e. if I wanted to manually
        //go through and build the translations, I would know what the text description of that Language should be)
        public static Dictionary<string, System.Tuple<string, string>> AvailableLanguages
        {
            // Built lazily on first use; the null check has no lock, so concurrent first calls may
            // each build the dictionary, with the last one kept.
            get 
            {
                //build the language dictionary if necessary
                if (s_myLanguageDict == null)
                {
                    s_myLanguageDict = SupportedLanguages.GenerateLanguageInfo();
                }
                return s_myLanguageDict;
            }
        }

        /// <summary>
        /// Sets the application wide language for all data fields
        /// If this value is not specified, English will be used by default.
        /// This method will attempt to look up the culture code which will have been passed in during initial
        /// start up if the system's language code was anything else than English.
        /// </summary>
        /// <param name="cultureCode">The code as passed in during initial start up if the system's language code was anything else than English.
        /// </param>
        public static void SetDataFieldsCulture(string cultureCode) => DataFieldsLanguage = LookupLanguage(cultureCode);

        /// <summary>
        /// Sets the application wide language for all antibiotics
        /// If this value is not specified, English will be used by default
        /// This method will attempt to look up the culture code which will have been passed in during initial
        /// start up if the system's language code was anything else than English.
        /// </summary>
        /// <param name="cultureCode">The code as passed in during initial start up if the system's language code was anything else than English.
        /// </param>
        public static void SetAntibioticsCulture(string cultureCode) => AntibioticsLanguage = LookupLanguage(cultureCode);

        /// <summary>
        /// Sets the application wide language for all countries
        /// If this value is not specified, English will be used by default
        /// This method will attempt to look up the culture code which will have been passed in during initial
        /// start up if the system's language code was anything else than English.
        /// </summary>
        /// <param name="cultureCode">The code as passed in during initial start up if the system's language code was anything else than English.
        /// </param>
        public static void SetCountriesCulture(string cultureCode) => CountriesLanguage = LookupLanguage(cultureCode);

        /// <summary>
        /// Sets the application wide language for all interpretive rules
        /// If this value is not specified, English will be used by default
        /// This method will attempt to look up the culture code which will have been passed in during initial
        /// start up if the system's language code was anything else than English.
        /// </summary>
        /// <param name="cultureCode">The code as passed in during initial start up if the system's language code was anything else than English.
        /// </param>
        public static void SetExpertRulesCulture(string cultureCode) => ExpertRulesLanguage = LookupLanguage(cultureCode);

        /// <summary>
        /// Sets the application wide language for all organisms
        /// If this value is not specified, English will be used by default
        /// This method will attempt to look up the culture code which will have been passed in during initial
        /// start up if the system's language code was anything else than English.
        /// </summary>
        /// <param name="cultureCode">The code as passed in during initial start up if the system's language code was anything else than English.
        /// </param>
        public static void SetOrganismsLanguage(string cultureCode) => OrganismsLanguage = LookupLanguage(cultureCode);

        /// <summary>
        /// Sets the application wide language for all lists of codes and code types (i.e. code fields)
        /// If this value is not specified, English will be used by default
        /// This method will attempt to look up the culture code which will have been passed in during initial
        /// start up if the system's language code was anything else than English.
        /// </summary>
        /// <param name="cultureCode">The code as passed in during initial start up if the system's language code was anything else than English.
        /// </param>
        public static void SetCodeListLanguage(string cultureCode) => CodeListLanguage = LookupLanguage(cultureCode);

        /// <summary>
        /// Sets the application wide language for all reports
        /// If this value is not specified, English will be used by default
        /// This method will attempt to look up the culture code which will have been passed in during initial
        /// start up if the system's language code was anything else than English.
        /// </summary>
        /// <param name="cultureCode">The code as passed in during initial start up if the system's language code was anything else than English.
        /// </param>
        public static void SetReportsLanguage(string cultureCode) => ReportsLanguage = LookupLanguage(cultureCode);

        // These are the filenames of the language translation files.
        // ReSharper disable InconsistentNaming
        private static string DataFieldsTable { get; set; } = "DataFields.txt";
        /// <summary>
        /// Plain file names; LoadAllDynamicTranslations joins them to languagePath with no
        /// separator, so that path must end in one.
        /// </summary>
        private static string AntibioticsTable { get; set; } = "Antibiotics.txt";
        private static string CountriesTable { get; set; } = "Countries.txt";
        private static string ExpertRulesTable { get; set; } = "ExpertRules.txt";
        private static string OrganismsTable { get; set; } = "Organisms.txt";
        private static string CodeListsTable { get; set; } = "CodeLists.txt";
        private static string ReportsTable { get; set; } = "Reports.txt";
        // ReSharper restore InconsistentNaming

        // The objects that store the translations vs the original English string.
        private static Dictionary<string, Dictionary<string, string>> DataFieldTranslations { get; set; } = new Dictionary<string, Dictionary<string, string>>();
        /// <summary>
        /// Each table is only filled by LoadAllDynamicTranslations; until then every lookup falls
        /// back to English.
        /// </summary>
        private static Dictionary<string, Dictionary<string, string>> AntibioticTranslations { get; set; } = new Dictionary<string, Dictionary<string, string>>();
        private static Dictionary<string, Dictionary<string, string>> CountryTranslations { get; set; } = new Dictionary<string, Dictionary<string, string>>();
        private static Dictionary<string, Dictionary<string, string>> ExpertRuleTranslations { get; set; } = new Dictionary<string, Dictionary<string, string>>();
        private static Dictionary<string, Dictionary<string, string>> OrganismTranslations { get; set; } = new Dictionary<string, Dictionary<string, string>>();
        private static Dictionary<string, Dictionary<string, string>> CodeListTranslations { get; set; } = new Dictionary<string, Dictionary<string, string>>();
        private static Dictionary<string, Dictionary<string, string>> ReportTranslations { get; set; } = new Dictionary<string, Dictionary<string, string>>();

        /// <summary>
        /// Loads all the translations for all resources into memory. It is recommended that this be called at start up
        /// to prevent multiple parsings of the same translation file.
        /// </summary>
        public static void LoadAllDynamicTranslations(string languagePath)
        {
            //generate all the dictionary tables in parallel
            Parallel.Invoke(
                () => GenerateTranslationDictionary(DataFieldTranslations, $"{languagePath}{DataFieldsTable}"),
                () => GenerateTranslationDictionary(AntibioticTranslations, $"{languagePath}{AntibioticsTable}"),
                () => GenerateTranslationDictionary(CountryTranslations, $"{languagePath}{CountriesTable}"),
                () => GenerateTranslationDictionary(ExpertRuleTranslations, $"{languagePath}{ExpertRulesTable}"),
                () => GenerateTranslationDictionary(OrganismTranslations, $"{languagePath}{OrganismsTable}"),
                () => GenerateTranslationDictionary(CodeListTranslations, $"{languagePath}{CodeListsTable}"),
                () => GenerateTranslationDictionary(ReportTranslations, $"{languagePath}{ReportsTable}"));
        }

        /// <summary>
        /// Takes an unlocalized string representing a data field (i.e. "patient code") and returns
        /// it as a localized string (i.e. "patient-code-es" for Spanish). If there is a problem with the languageLookup,
        /// such as an invalid language, this function will return the English value regardless.
        /// </summary>
        /// <param name="dataFieldNameEnglish">The string name of the data field in English.</param>
        /// <returns>Returns the translated data field or the original English field if an error occurred during
        /// lookups.</returns>
        public static string DataField(string dataFieldNameEnglish) => GenericLookup(DataFieldTranslations, dataFieldNameEnglish, DataFieldsLanguage);

        /// <summary>
        /// Takes an unlocalized string representing a data field (i.e. "Amoxicilin") and returns
        /// it as a localized string (i.e. "opkw-es" for Spanish). If there is a problem with the languageLookup,
        /// such as an invalid language, this function will return the English value regardless.
        /// </summary>
        /// <param name="antibioticFieldNameEnglish">The string name of the data field in English.</param>
        /// <returns>Returns the translated data field or the original English field if an error occurred during
        /// lookups.</returns>
        public static string Antibiotic(string antibioticFieldNameEnglish) => GenericLookup(AntibioticTranslations, antibioticFieldNameEnglish, AntibioticsLanguage);

        /// <summary>
        /// Takes an unlocalized string representing a data field (i.e. "Korea") and returns
        /// it as a localized string (i.e. "corea-es" for Spanish). If there is a problem with the languageLookup,
        /// such as an invalid language, this function will return the English value regardless.
        /// </summary>
        /// <param name="countryNameEnglish">The string name of the data field in English.</param>
        /// <returns>Returns the translated data field or the original English field if an error occurred during
        /// lookups.</returns>
        public static string Country(string countryNameEnglish) => GenericLookup(CountryTranslations, countryNameEnglish, CountriesLanguage);

        /// <summary>
        /// Takes an unlocalized string representing a data field (i.e. "A" [...tested against XXX]) and returns
        /// it as a localized string (i.e. "A-transl" for Spanish). If there is a problem with the languageLookup,
        /// such as an invalid language, this function will return the English value regardless.
        /// </summary>
        /// <param name="expertRuleEnglish">The string name of the data field in English.</param>
        /// <returns>Returns the translated data field or the original English field if an error occurred during
        /// lookups.</returns>
        public static string ExpertRule(string expertRuleEnglish) => GenericLookup(ExpertRuleTranslations, expertRuleEnglish, ExpertRulesLanguage);

        /// <summary>
        /// Takes an unlocalized string representing a data field (i.e. "E. coli") and returns
        /// it as a localized string (i.e. "e-coli-es" for Spanish). If there is a problem with the languageLookup,
        /// such as an invalid language, this function will return the English value regardless.
        /// </summary>
        /// <param name="organismEnglish">The string name of the data field in English.</param>
        /// <returns>Returns the translated data field or the original English field if an error occurred during
        /// lookups.</returns>
        public static string Organism(string organismEnglish) => GenericLookup(OrganismTranslations, organismEnglish, OrganismsLanguage);

        /// <summary>
        /// Takes an unlocalized string representing a data field (i.e. "centimeters H2O") and returns
        /// it as a localized string (i.e. "centimetros-agua" for Spanish). If there is a problem with the languageLookup,
        /// such as an invalid language, this function will return the English value regardless.
        /// </summary>
        /// <param name="englishCodeDescription">The string name of the data field in English.</param>
        /// <returns>Returns the translated data field or the original English field if an error occurred during
        /// lookups.</returns>
        public static string CodeList(string englishCodeDescription) => GenericLookup(CodeListTranslations, englishCodeDescription, CodeListLanguage);

        /// <summary>
        /// Takes an unlocalized string representing a data field (i.e. "ABBOTT MEDS MIC") and returns
        /// it as a localized string (i.e. "ABBOTT-Medici-es" for Spanish). If there is a problem with the languageLookup,
        /// such as an invalid language, this function will return the English value regardless.
        /// </summary>
        /// <param name="englishReportName">The string name of the data field in English.</param>
        /// <returns>Returns the translated data field or the original English field if an error occurred during
        /// lookups.</returns>
        public static string Report(string englishReportName) => GenericLookup(ReportTranslations, englishReportName, ReportsLanguage);

        /// <summary>
        /// Given a particular file containing the translations, this method will load all of the entries within the languages into a
        /// dictionary object, indexed first by the upper case English name of the entry, with the value dictionary object keys
        /// being the English language names, and whose value is the translated string.
        /// </summary>
        /// <param name="targetDictionary">The dictionary object that stores the translations.</param>
        /// <param name="fileName">The full path and file name of the translation file.</param>
        private static void GenerateTranslationDictionary(Dictionary<string, Dictionary<string, string>> targetDictionary, string fileName)
        {
            //reinitialize the entire table at the beginning of our effort, so that we essentially have a .Clear()
            targetDictionary.Clear();

            // Tab-separated with a header row; bad or short rows come back as null instead of
            // throwing.
            var csvReaderOptions = new CsvReaderOptions
            {
                Separator = '\t',
                HasHeader = true,
                MalformedData = CsvMalformedDataHandling.Recover,
                MissingField = CsvMissingFieldHandling.ReturnEmpty,
            };

            // Assigned once the headers are read and before any row is read, so GetColumnIndex
            // always sees it set.
            Dictionary<string, int> headerIndexes;

            int GetColumnIndex(string language)
            {
                if (!headerIndexes.TryGetValue(language, out int index))
                {
                    // Every supported language must have a column, even an empty one; a missing
                    // column stops the whole file from loading.
                    throw new InvalidDataException($"Missing translation column '{language}' in '{fileName}'.");
                }

                return index;
            }

            using (var sr = new StreamReader(fileName))
            using (var csv = CsvReader.Create(sr, csvReaderOptions, false))
            {
                var headers = csv.Headers;

                if (headers.Count == 0)
                {
                    // An empty or header-less file is rejected outright, not loaded as an empty
                    // table.
                    throw new InvalidDataException(fileName);
                }

                headerIndexes = new Dictionary<string, int>(StringComparer.Ordinal);

                for (int i = 0; i < headers.Count; i++)
                {
                    // Duplicate header names keep the first column; later duplicates are ignored.
                    if (!headerIndexes.ContainsKey(headers[i]))
                    {
                        headerIndexes.Add(headers[i], i);
                    }
                }

                while (csv.Read())
                {
                    // A row that is short in the English column gives null here, and
                    // ToUpperInvariant below then throws.
                    string englishLine = csv.GetString(GetColumnIndex(Properties.Resources.LanguageNamesInEnglish.English));
                    string key = englishLine.ToUpperInvariant(); // always using the uppercase string as the lookup key
                    // Add throws on a duplicate key, and keys are upper case, so two rows that
                    // differ only in letter case abort the load.
                    targetDictionary.Add(key, new Dictionary<string, string>());
                    targetDictionary[key].Add(Properties.Resources.LanguageNamesInEnglish.English, englishLine); // put the English line in all its letter cases the English first

                    // AvailableLanguages is the master dictionary of supported languages for the software, and AvailableLanguages.Keys
                    // is the List<> of English language names, which is the lookup key for those language names
                    // We attempt to perform a lookup into all of those added languages, and skip English since we already added it
                    foreach (string tmpLanguage in AvailableLanguages.Keys.Except([Properties.Resources.LanguageNamesInEnglish.English]))
                    {
                        // Empty cells are not stored, so the lookup for that language falls back
                        // to the English text.
                        string translatedData = csv.GetString(GetColumnIndex(tmpLanguage));
                        if (!string.IsNullOrEmpty(translatedData))
                        {
                            targetDictionary[key].Add(tmpLanguage, translatedData);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Performs a generic lookup of any data field using the english data as the key.
        /// </summary>
        /// <param name="targetDictionary">The dictionary object that stores the translations</param>
        /// <param name="englishKey">The English string that ties to this piece of data so that it can be looked up.</param>
        /// <param name="language">The language to use as a lookup value.</param>
        /// <returns>Returns the value from the dictionary, which is expected to be a string containing the target data in the
        /// specified language.</returns>
        private static string GenericLookup(Dictionary<string, Dictionary<string, string>> targetDictionary, string englishKey, string language)
        {
            // Guard against a blank language (e.g. nothing selected yet) or a key missing from the translation table --
            // both return the original English text rather than throwing.
            string key = englishKey.ToUpperInvariant();
            // The check on key runs after ToUpperInvariant, so a null englishKey throws instead of
            // falling back; an empty one returns itself.
            return !string.IsNullOrEmpty(key) && !string.IsNullOrEmpty(language) && targetDictionary.ContainsKey(key) && targetDictionary[key].ContainsKey(language)
                ? targetDictionary[key][language]
                : englishKey;
        }

        /// <summary>
        /// Given a culture code as a string (i.e. "es" for Spanish), this will attempt to look up the language code
        /// and return its name.
        /// </summary>
        /// <param name="cultureCode">A string containing the culture code, which is usually the MS Netframework culture code string.
        /// I.e. English is "en", espa–ol is "es", francais is "fr", and "pt-BR" is Portuguese.
        /// </param>
        /// <returns>Returns the English name of the language as an output based on the provided culture code, or English if
        /// that culture code does not exist.</returns>
        public static string LookupLanguage(string cultureCode)
        {
            // The comparison is exact and case-sensitive; "ES" or "es-MX" does not match "es" and
            // falls back to English. A null code matches an entry with a null culture code.
            if (AvailableLanguages.Any(k => (k.Value.Item1 ?? "") == (cultureCode ?? "")))
            {
                // If several languages share one culture code, the first in dictionary enumeration
                // order is returned.
                return AvailableLanguages.First(k => (k.Value.Item1 ?? "") == (cultureCode ?? "")).Key;
            }
            //if we don't have a match in the available language database, then we default to English
            return Properties.Resources.LanguageNamesInEnglish.English;
        }
    }
}
