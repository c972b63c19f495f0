/*
 * Builds a lookup from each language's English name, taken from the LanguageNamesInEnglish
 * resources, to a pair holding its culture tag and its name from the Languages resources. The
 * class has one static method, which reads every resource property at the moment it runs, so the
 * result reflects the resource values in effect at that call. Nothing is cached or shared, and
 * each call returns its own new dictionary. The tags are BCP 47 style, and some carry script or
 * region subtags.
 */
using System;
using System.Collections.Generic;
using Res = TorroTec.Properties.Resources.LanguageNamesInEnglish;

namespace TorroTec
{
    /// <summary>
    /// Maps each English language name to its culture code and its name from the Languages
    /// resources.
    /// </summary>
    public class SupportedLanguages
    {
        /// <summary>
        /// Keys double as column headers in the specimen file, where each needs a name column and a
        /// "_Code" column. A new dictionary is built on every call, so callers may add entries
        /// without changing later results.
        /// </summary>
        public static Dictionary<string, Tuple<string, string>> GenerateLanguageInfo()
        {
            // The collection initializer calls Add for each entry. If two resource names resolve
            // to the same text, the call throws ArgumentException, and a null name throws
            // ArgumentNullException, so the whole call fails instead of silently dropping an
            // entry. Keys use the default case-sensitive ordinal string comparer, so lookups must
            // match the resource text exactly. Item1 is the culture tag and Item2 the Languages
            // resource name. Variants of one language stay distinct only through subtags, as with
            // "pt-PT" and "pt-BR", "bs-Latn" and "bs-Cyrl", "uz-Latn" and "uz-Cyrl", and "ku-Latn"
            // and "ku-Arab-IR".
            return new Dictionary<string, Tuple<string, string>>()
            {
                { Res.English, new Tuple<string, string>("en", Properties.Languages.English) },
                { Res.Russian, new Tuple<string, string>("ru", Properties.Languages.Russian) },
                { Res.Spanish, new Tuple<string, string>("es", Properties.Languages.Spanish) },
                { Res.French, new Tuple<string, string>("fr", Properties.Languages.French) },
                { Res.Japanese, new Tuple<string, string>("ja", Properties.Languages.Japanese) },
                { Res.ChineseSimplified, new Tuple<string, string>("zh-Hans", Properties.Languages.ChineseSimplified) },
                { Res.Thai, new Tuple<string, string>("th", Properties.Languages.Thai) },
                { Res.ChineseTraditional, new Tuple<string, string>("zh-Hant", Properties.Languages.ChineseTraditional) },
                { Res.Korean, new Tuple<string, string>("ko", Properties.Languages.Korean) },
                { Res.Czech, new Tuple<string, string>("cs", Properties.Languages.Czech) },
                { Res.Romanian, new Tuple<string, string>("ro", Properties.Languages.Romanian) },
                { Res.Croatian, new Tuple<string, string>("hr", Properties.Languages.Croatian) },
                { Res.Slovak, new Tuple<string, string>("sk", Properties.Languages.Slovak) },
                { Res.Hungarian, new Tuple<string, string>("hu", Properties.Languages.Hungarian) },
                { Res.Polish, new Tuple<string, string>("pl", Properties.Languages.Polish) },
                { Res.Slovene, new Tuple<string, string>("sl", Properties.Languages.Slovene) },
                { Res.Albanian, new Tuple<string, string>("sq", Properties.Languages.Albanian) },
                { Res.Bulgarian, new Tuple<string, string>("bg", Properties.Languages.Bulgarian) },
                { Res.Ukrainian, new Tuple<string, string>("uk", Properties.Languages.Ukrainian) },
                { Res.Belarusian, new Tuple<string, string>("be", Properties.Languages.Belarusian) },
                { Res.Serbian, new Tuple<string, string>("sr", Properties.Languages.Serbian) },
                { Res.Catalan, new Tuple<string, string>("ca", Properties.Languages.Catalan) },
                { Res.German, new Tuple<string, string>("de", Properties.Languages.German) },
                { Res.Italian, new Tuple<string, string>("it", Properties.Languages.Italian) },
                { Res.Portuguese, new Tuple<string, string>("pt-PT", Properties.Languages.Portuguese) },
                { Res.PortugueseBrazil, new Tuple<string, string>("pt-BR", Properties.Languages.PortugueseBrazil) },
                { Res.Basque, new Tuple<string, string>("eu", Properties.Languages.Basque) },
                { Res.Afrikaans, new Tuple<string, string>("af", Properties.Languages.Afrikaans) },
                { Res.Indonesian, new Tuple<string, string>("id", Properties.Languages.Indonesian) },
                { Res.Danish, new Tuple<string, string>("da", Properties.Languages.Danish) },
                { Res.Finnish, new Tuple<string, string>("fi", Properties.Languages.Finnish) },
                { Res.Icelandic, new Tuple<string, string>("is", Properties.Languages.Icelandic) },
                { Res.Dutch, new Tuple<string, string>("nl", Properties.Languages.Dutch) },
                { Res.NorwegianNynorsk, new Tuple<string, string>("nn", Properties.Languages.NorwegianNynorsk) },
                { Res.NorwegianBokmal, new Tuple<string, string>("nb", Properties.Languages.NorwegianBokmal) },
                { Res.Swedish, new Tuple<string, string>("sv", Properties.Languages.Swedish) },
                { Res.Greek, new Tuple<string, string>("el", Properties.Languages.Greek) },
                { Res.Turkish, new Tuple<string, string>("tr", Properties.Languages.Turkish) },
                { Res.Hebrew, new Tuple<string, string>("he", Properties.Languages.Hebrew) },
                { Res.Arabic, new Tuple<string, string>("ar", Properties.Languages.Arabic) },
                { Res.Estonian, new Tuple<string, string>("et", Properties.Languages.Estonian) },
                { Res.Latvian, new Tuple<string, string>("lv", Properties.Languages.Latvian) },
                { Res.Lithuanian, new Tuple<string, string>("lt", Properties.Languages.Lithuanian) },
                { Res.Vietnamese, new Tuple<string, string>("vi", Properties.Languages.Vietnamese) },
                { Res.Lao, new Tuple<string, string>("lo", Properties.Languages.Lao) },
                { Res.Georgian, new Tuple<string, string>("ka", Properties.Languages.Georgian) },
                { Res.Mongolian, new Tuple<string, string>("mn-Cyrl", Properties.Languages.Mongolian) },
                { Res.Farsi, new Tuple<string, string>("fa", Properties.Languages.Farsi) },
                { Res.Kazakh, new Tuple<string, string>("kk", Properties.Languages.Kazakh) },
                { Res.Swahili, new Tuple<string, string>("sw", Properties.Languages.Swahili) },
                { Res.Armenian, new Tuple<string, string>("hy", Properties.Languages.Armenian) },
                { Res.Urdu, new Tuple<string, string>("ur", Properties.Languages.Urdu) },
                { Res.Irish, new Tuple<string, string>("ga", Properties.Languages.Irish) },
                { Res.Malay, new Tuple<string, string>("ms", Properties.Languages.Malay) },
                { Res.Macedonian, new Tuple<string, string>("mk", Properties.Languages.Macedonian) },
                { Res.Dhivehi, new Tuple<string, string>("dv-MV", Properties.Languages.Dhivehi) },
                { Res.BosnianLatin, new Tuple<string, string>("bs-Latn", Properties.Languages.BosnianLatin) },
                { Res.BosnianCyrl, new Tuple<string, string>("bs-Cyrl", Properties.Languages.BosnianCyrl) },
                { Res.UzbekLatin, new Tuple<string, string>("uz-Latn", Properties.Languages.UzbekLatin) },
                { Res.UzbekCyrl, new Tuple<string, string>("uz-Cyrl", Properties.Languages.UzbekCyrl) },
                { Res.Azerbaijani, new Tuple<string, string>("az", Properties.Languages.Azerbaijani) },
                { Res.Turkmen, new Tuple<string, string>("tk", Properties.Languages.Turkmen) },
                { Res.Amharic, new Tuple<string, string>("am", Properties.Languages.Amharic) },
                { Res.Bambara, new Tuple<string, string>("bm", Properties.Languages.Bambara) },
                { Res.Bangla, new Tuple<string, string>("bn", Properties.Languages.Bangla) },
                { Res.Khmer, new Tuple<string, string>("km", Properties.Languages.Khmer) },
                { Res.Kyrgyz, new Tuple<string, string>("ky", Properties.Languages.Kyrgyz) },
                { Res.Maltese, new Tuple<string, string>("mt", Properties.Languages.Maltese) },
                { Res.Faeroese, new Tuple<string, string>("fo", Properties.Languages.Faeroese) },
                { Res.Tajik, new Tuple<string, string>("tg", Properties.Languages.Tajik) },
                { Res.Dzongkha, new Tuple<string, string>("dz", Properties.Languages.Dzongkha) },
                { Res.Hindi, new Tuple<string, string>("hi", Properties.Languages.Hindi) },
                { Res.KurdishKurmanji, new Tuple<string, string>("ku-Latn", Properties.Languages.KurdishKurmanji) },
                { Res.KurdishSorani, new Tuple<string, string>("ku-Arab-IR", Properties.Languages.KurdishSorani) },
                { Res.Malagasy, new Tuple<string, string>("mg", Properties.Languages.Malagasy) },
                { Res.Nepali, new Tuple<string, string>("ne", Properties.Languages.Nepali) },
            };
        }
    }
}
