/*
 * Turns one tab-split row of the specimen file into a specimen's number, category flags and
 * per-language name and code, and answers lookups in the current specimen language with an English
 * fallback. The constructor reads fixed columns through the header map, then ReadTranslations
 * pulls a text column and a "_Code" column for each language in the shared, lazily built language
 * table. get_Code and get_DisplayText read the language from SpecimenTranslator.SpecimenLanguage,
 * so it must be set before they are called.
 */
using System;
using System.Collections.Generic;

namespace TorroTec
{
    public class SpecimenTranslation
    {
        /// <summary>
        /// A flag column counts as true only when the cell is exactly "1"; "0", "", "true" or "1 "
        /// all give false.
        /// </summary>
        private const string One = "1";
        /// <summary>
        /// Shared by all instances and filled on first use through AvailableLanguages.
        /// </summary>
        private static Dictionary<string, Tuple<string, string>> s_internalAvailableLanguages;

        /// <summary>
        /// Every name in SpecimenColumns must be in headerMap and each row must reach those
        /// indexes, or a KeyNotFoundException or IndexOutOfRangeException is thrown; a non-integer
        /// NUMERIC cell throws FormatException from int.Parse.
        /// </summary>
        public SpecimenTranslation(string[] dataValues, Dictionary<string, int> headerMap)
        {
            Numeric = int.Parse(dataValues[headerMap[SpecimenColumns.NUMERIC]]);
            Primary = dataValues[headerMap[SpecimenColumns.PRIMARY]] == One;
            Human = dataValues[headerMap[SpecimenColumns.HUMAN]] == One;
            Animal = dataValues[headerMap[SpecimenColumns.ANIMAL]] == One;
            Food = dataValues[headerMap[SpecimenColumns.FOOD]] == One;
            Feed = dataValues[headerMap[SpecimenColumns.FEED]] == One;
            Plant = dataValues[headerMap[SpecimenColumns.PLANT]] == One;
            Environment = dataValues[headerMap[SpecimenColumns.ENVIRO]] == One;
            ShortList = dataValues[headerMap[SpecimenColumns.SHORTLIST]] == One;
            GLASS = dataValues[headerMap[SpecimenColumns.GLASS]] == One;

            ReadTranslations(dataValues, headerMap);
        }

        public int Numeric { get; private set; }
        public bool Primary { get; private set; }
        public bool Human { get; private set; }
        public bool Animal { get; private set; }
        public bool Food { get; private set; }
        public bool Feed { get; private set; }
        public bool Plant { get; private set; }
        public bool Environment { get; private set; }
        public bool ShortList { get; private set; }
        public bool GLASS { get; private set; }

        /// <summary>
        /// Keyed by language name; Item1 is the display text and Item2 the code, so a language with
        /// only a code still gets an entry, with empty text.
        /// </summary>
        private Dictionary<string, Tuple<string, string>> Translations { get; set; } = new Dictionary<string, Tuple<string, string>>();

        /// <summary>
        /// Rebuilt whenever the cache is null or empty; each rebuild adds a SpanishElretia entry
        /// with culture "es" to what SupportedLanguages returns, so the file must also carry that
        /// language's columns.
        /// </summary>
        private static Dictionary<string, Tuple<string, string>> AvailableLanguages
        {
            get
            {
                if (s_internalAvailableLanguages == null || s_internalAvailableLanguages.Count == 0)
                {
                    s_internalAvailableLanguages = SupportedLanguages.GenerateLanguageInfo();
                    s_internalAvailableLanguages.Add(Properties.Resources.LanguageNamesInEnglish.SpanishElretia, new Tuple<string, string>("es", TorroTec.Properties.Languages.Spanish));
                }
                return s_internalAvailableLanguages;
            }
        }

        /// <summary>
        /// For a language key K the row must have columns K and K_Code; the language is stored only
        /// when at least one of them is non-empty, so the getters fall back to English when it is
        /// absent.
        /// </summary>
        private void ReadTranslations(string[] dataValues, Dictionary<string, int> headerMap)
        {
            foreach (KeyValuePair<string, Tuple<string, string>> language in AvailableLanguages)
            {
                string columnCode = $"{language.Key}_Code";
                string code = dataValues[headerMap[columnCode]];
                string text = dataValues[headerMap[language.Key]];

                if (!string.IsNullOrEmpty(code) || !string.IsNullOrEmpty(text))
                {
                    Translations.Add(language.Key, new Tuple<string, string>(text, code));
                }
            }
        }

        public string get_Code(string countryCode)
        {
            string language = SpecimenTranslator.SpecimenLanguage;

            // Argentina reads the SpanishElretia entry instead of plain Spanish; for example,
            // language Spanish with countryCode "ARG" looks in Translations[SpanishElretia], and
            // if that code is empty the English code is returned.
            if (language == Properties.Resources.LanguageNamesInEnglish.Spanish && countryCode == "ARG")
            {
                language = Properties.Resources.LanguageNamesInEnglish.SpanishElretia;
            }

            // An absent language and an empty code both fall back to English.
            if (Translations.ContainsKey(language) && !string.IsNullOrEmpty(Translations[language].Item2))
            {
                return Translations[language].Item2;
            }

            return EnglishCode;
        }

        public string get_DisplayText(string countryCode)
        {
            string language = SpecimenTranslator.SpecimenLanguage;

            if (language == Properties.Resources.LanguageNamesInEnglish.Spanish && countryCode == "ARG")
            {
                language = Properties.Resources.LanguageNamesInEnglish.SpanishElretia;
            }

            if (Translations.ContainsKey(language) && !string.IsNullOrEmpty(Translations[language].Item1))
            {
                return Translations[language].Item1;
            }

            return EnglishDisplayText;
        }

        /// <summary>
        /// Requires an English entry in Translations; a row whose English name and code are both
        /// empty has none, and this getter then throws KeyNotFoundException.
        /// </summary>
        public string EnglishCode
        {
            get { return Translations[Properties.Resources.LanguageNamesInEnglish.English].Item2; }
        }

        public string EnglishDisplayText
        {
            get { return Translations[Properties.Resources.LanguageNamesInEnglish.English].Item1; }
        }
    }
}
