/*
 * Holds the name of each supported language written in that language, one const string per field.
 * The field names follow LanguageNamesInEnglish, so the same field gives a language's English name
 * there and its own name here; Spanish (Elretia) has a field only there. The values use Latin,
 * Cyrillic, Greek, Arabic, Hebrew and several other scripts, so the source file has to be saved in
 * an encoding that keeps them all. As const values, they are copied into each caller when it is
 * compiled.
 */
namespace TorroTec.Properties
{
    /// <summary>
    /// The name of each supported language in that language, as shown in the language lists.
    /// </summary>
    public static class Languages
    {
        /// <summary>
        /// Some native names are the same text as the English name, as here and for Afrikaans and
        /// Malagasy, so the text alone cannot show which class it came from.
        /// </summary>
        public const string English = "English";
        public const string Russian = "Русский";
        public const string Spanish = "Español";
        public const string French = "Français";
        public const string Japanese = "日本語";
        public const string ChineseSimplified = "简体中文";
        public const string Thai = "ไทย";
        public const string ChineseTraditional = "繁體中文";
        public const string Korean = "한국어";
        public const string Czech = "Čeština";
        public const string Romanian = "Română";
        public const string Croatian = "Hrvatski";
        public const string Slovak = "Slovenčina";
        public const string Hungarian = "Magyar";
        public const string Polish = "Polski";
        public const string Slovene = "Slovenščina";
        public const string Albanian = "Shqip";
        public const string Bulgarian = "Български";
        public const string Ukrainian = "Українська";
        public const string Belarusian = "Беларуская";
        public const string Serbian = "Srpski";
        public const string Catalan = "Català";
        public const string German = "Deutsch";
        public const string Italian = "Italiano";
        public const string Portuguese = "Português";
        public const string PortugueseBrazil = "Português (Brasil)";
        public const string Basque = "Euskara";
        public const string Afrikaans = "Afrikaans";
        public const string Indonesian = "Bahasa Indonesia";
        public const string Danish = "Dansk";
        public const string Finnish = "Suomi";
        public const string Icelandic = "Íslenska";
        public const string Dutch = "Nederlands";
        /// <summary>
        /// The Norwegian qualifiers are in lower case here, unlike the capitalised ones in the
        /// English list.
        /// </summary>
        public const string NorwegianNynorsk = "Norsk (nynorsk)";
        public const string NorwegianBokmal = "Norsk (bokmål)";
        public const string Swedish = "Svenska";
        public const string Greek = "Ελληνικά";
        public const string Turkish = "Türkçe";
        public const string Hebrew = "עברית";
        /// <summary>
        /// Hebrew, Arabic, Farsi, Urdu, Dhivehi and Sorani Kurdish are written right to left,
        /// unlike the other names in this class.
        /// </summary>
        public const string Arabic = "العربية";
        public const string Estonian = "Eesti";
        public const string Latvian = "Latviešu";
        public const string Lithuanian = "Lietuvių";
        public const string Vietnamese = "Tiếng Việt";
        public const string Lao = "ລາວ";
        public const string Georgian = "ქართული";
        public const string Mongolian = "Монгол";
        public const string Farsi = "فارسی";
        public const string Kazakh = "Қазақ";
        public const string Swahili = "Kiswahili";
        public const string Armenian = "Հայերեն";
        public const string Urdu = "اردو";
        public const string Irish = "Gaeilge";
        public const string Malay = "Bahasa Melayu";
        public const string Macedonian = "Македонски";
        public const string Dhivehi = "ދިވެހިބަސް";
        /// <summary>
        /// Unlike the English names, the Bosnian and Uzbek native names carry no bracketed script;
        /// each pair differs only in the script it is written in.
        /// </summary>
        public const string BosnianLatin = "Bosanski";
        public const string BosnianCyrl = "Босански";
        public const string UzbekLatin = "O'zbek";
        public const string UzbekCyrl = "Ўзбек";
        public const string Azerbaijani = "Azərbaycan";
        public const string Turkmen = "Türkmen";
        public const string Amharic = "አማርኛ";
        public const string Bambara = "Bamanankan";
        public const string Bangla = "বাংলা";
        public const string Khmer = "ខ្មែរ";
        public const string Kyrgyz = "Кыргызча";
        public const string Maltese = "Malti";
        public const string Faeroese = "Føroyskt";
        public const string Tajik = "Тоҷикӣ";
        public const string Dzongkha = "རྫོང་ཁ";
        public const string Hindi = "हिन्दी";
        /// <summary>
        /// The two Kurdish names use different scripts: Kurmanji is in Latin letters with a
        /// bracketed qualifier, and Sorani is in Arabic script.
        /// </summary>
        public const string KurdishKurmanji = "Kurdî (Kurmancî)";
        public const string KurdishSorani = "کوردی";
        public const string Malagasy = "Malagasy";
        public const string Nepali = "नेपाली";
    }
}
