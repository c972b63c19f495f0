/*
 * Holds the English name of each supported language as one const string per field. A language with
 * more than one variant gets the base name followed by the variant in brackets, as in Chinese
 * (Simplified) or Portuguese (Brazil). Each of the 77 fields has a field of the same name in
 * Languages, which holds the names written in each language, except SpanishElretia, which only
 * this class has. Because the fields are const, each caller gets a copy of the text when it is
 * compiled, so a changed value reaches callers only after they are rebuilt.
 */
namespace TorroTec.Properties.Resources
{
    /// <summary>
    /// The English name of each supported language. The names are the keys of
    /// SupportedLanguages and the column headers of the translation and specimen files.
    /// </summary>
    public static class LanguageNamesInEnglish
    {
        /// <summary>
        /// A value is the exact text that keys and column headers are matched against, so any
        /// change here also has to be made in those keys and headers.
        /// </summary>
        public const string English = "English";
        public const string Russian = "Russian";
        public const string Spanish = "Spanish";
        /// <summary>
        /// This is the only field with no counterpart in Languages.
        /// </summary>
        public const string SpanishElretia = "Spanish (Elretia)";
        public const string French = "French";
        public const string Japanese = "Japanese";
        public const string ChineseSimplified = "Chinese (Simplified)";
        public const string Thai = "Thai";
        public const string ChineseTraditional = "Chinese (Traditional)";
        public const string Korean = "Korean";
        public const string Czech = "Czech";
        public const string Romanian = "Romanian";
        public const string Croatian = "Croatian";
        public const string Slovak = "Slovak";
        public const string Hungarian = "Hungarian";
        public const string Polish = "Polish";
        public const string Slovene = "Slovene";
        public const string Albanian = "Albanian";
        public const string Bulgarian = "Bulgarian";
        public const string Ukrainian = "Ukrainian";
        public const string Belarusian = "Belarusian";
        public const string Serbian = "Serbian";
        public const string Catalan = "Catalan";
        public const string German = "German";
        public const string Italian = "Italian";
        public const string Portuguese = "Portuguese";
        public const string PortugueseBrazil = "Portuguese (Brazil)";
        public const string Basque = "Basque";
        public const string Afrikaans = "Afrikaans";
        public const string Indonesian = "Indonesian";
        public const string Danish = "Danish";
        public const string Finnish = "Finnish";
        public const string Icelandic = "Icelandic";
        public const string Dutch = "Dutch";
        public const string NorwegianNynorsk = "Norwegian (Nynorsk)";
        /// <summary>
        /// The field name spells Bokmal in plain ASCII, but the value keeps the å, so the source
        /// file's encoding must preserve that character for the text to match.
        /// </summary>
        public const string NorwegianBokmal = "Norwegian (Bokmål)";
        public const string Swedish = "Swedish";
        public const string Greek = "Greek";
        public const string Turkish = "Turkish";
        public const string Hebrew = "Hebrew";
        public const string Arabic = "Arabic";
        public const string Estonian = "Estonian";
        public const string Latvian = "Latvian";
        public const string Lithuanian = "Lithuanian";
        public const string Vietnamese = "Vietnamese";
        public const string Lao = "Lao";
        public const string Georgian = "Georgian";
        public const string Mongolian = "Mongolian";
        public const string Farsi = "Farsi";
        public const string Kazakh = "Kazakh";
        public const string Swahili = "Swahili";
        public const string Armenian = "Armenian";
        public const string Urdu = "Urdu";
        public const string Irish = "Irish";
        public const string Malay = "Malay";
        public const string Macedonian = "Macedonian";
        public const string Dhivehi = "Dhivehi";
        public const string BosnianLatin = "Bosnian (Latin)";
        /// <summary>
        /// The field name shortens Cyrillic to Cyrl while the value spells it out. The two Bosnian
        /// entries differ only in the bracketed script, and so do the two Uzbek ones.
        /// </summary>
        public const string BosnianCyrl = "Bosnian (Cyrillic)";
        public const string UzbekLatin = "Uzbek (Latin)";
        public const string UzbekCyrl = "Uzbek (Cyrillic)";
        public const string Azerbaijani = "Azerbaijani";
        public const string Turkmen = "Turkmen";
        public const string Amharic = "Amharic";
        public const string Bambara = "Bambara";
        public const string Bangla = "Bangla";
        public const string Khmer = "Khmer";
        public const string Kyrgyz = "Kyrgyz";
        public const string Maltese = "Maltese";
        public const string Faeroese = "Faeroese";
        public const string Tajik = "Tajik";
        public const string Dzongkha = "Dzongkha";
        public const string Hindi = "Hindi";
        /// <summary>
        /// The two Kurdish entries differ only in their bracketed variant.
        /// </summary>
        public const string KurdishKurmanji = "Kurdish (Kurmanji)";
        public const string KurdishSorani = "Kurdish (Sorani)";
        public const string Malagasy = "Malagasy";
        public const string Nepali = "Nepali";
    }
}
