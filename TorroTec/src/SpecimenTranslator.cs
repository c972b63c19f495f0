/*
 * Loads the specimen file once into a static cache of SpecimenTranslation rows, converts them into
 * Specimen objects sorted by name in the current specimen language, and filters those for display.
 * SetSpecimenLanguage must run first: it stores the culture code used for sorting and the language
 * name the rows use to pick their translation. GenerateExternalSpecimenList reads the file only
 * while the cache is empty and puts a blank Specimen at index 0, which FilterSpecimenTypes skips
 * by starting at index 1. Filtered results are strings of code, tab, name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace TorroTec
{
    public class SpecimenTranslator
    {
        private const string SpecimensFile = "Specimens.txt";        

        /// <summary>
        /// Set only by SetSpecimenLanguage; while it is null, new CultureInfo in
        /// GenerateExternalSpecimenList throws ArgumentNullException.
        /// </summary>
        private static string InternalSpecimenCultureCode { get; set; }
        private static string InternalSpecimenLanguage { get; set; }

        public static string SpecimenLanguage
        {
            get { return InternalSpecimenLanguage; }
            private set { InternalSpecimenLanguage = value; }
        }

        /// <summary>
        /// Static cache shared by all callers; once filled, later calls ignore their languagePath
        /// argument.
        /// </summary>
        private static List<SpecimenTranslation> TranslatedSpecimenList { get; set; }

        /// <summary>
        /// languagePath is joined to the file name with no separator, so it must end with one. The
        /// first line maps each column name to its zero-based index, and a repeated header makes
        /// Dictionary.Add throw ArgumentException. Each further line becomes one
        /// SpecimenTranslation, so a blank line makes that constructor throw.
        /// </summary>
        private static List<SpecimenTranslation> GenerateInternalTranslatedSpecimenList(string languagePath)
        {
            List<SpecimenTranslation> internalTranslationSpecimenList = new List<SpecimenTranslation>();

            using (StreamReader fileStreamReader = new StreamReader(languagePath + SpecimensFile))
            {
                string header = fileStreamReader.ReadLine();
                char tabDelimiter = '\t';
                string[] columnHeaders = header.Split(tabDelimiter);
                Dictionary<string, int> headerMap = new Dictionary<string, int>();

                for (int i = 0; i <= columnHeaders.Count() - 1; i++)
                {
                    headerMap.Add(columnHeaders[i], i);
                }

                while (!fileStreamReader.EndOfStream)
                {
                    string[] dataValues = fileStreamReader.ReadLine().Split(tabDelimiter);
                    internalTranslationSpecimenList.Add(new SpecimenTranslation(dataValues, headerMap));
                }
            }

            return internalTranslationSpecimenList;
        }

        public static void SetSpecimenLanguage(string cultureCode)
        {
            InternalSpecimenCultureCode = cultureCode;
            // The returned name is matched against the Translations keys in SpecimenTranslation,
            // so it must equal the language names used as file columns.
            SpecimenLanguage = DynamicTranslator.LookupLanguage(cultureCode);
        }

        /// <summary>
        /// countryCode reaches each row only to choose the Argentine Spanish entry; the sort
        /// culture comes from InternalSpecimenCultureCode instead.
        /// </summary>
        public static Specimen[] GenerateExternalSpecimenList(string countryCode, string languagePath)
        {
            string culture = countryCode;
            // Index 0 is a blank placeholder ahead of the sorted rows; FilterSpecimenTypes skips
            // it, so arrays passed there must keep that layout.
            List<Specimen> translatedSpecimenList = new List<Specimen>(1) { new Specimen() };

            if (TranslatedSpecimenList == null || TranslatedSpecimenList.Count == 0)
            {
                TranslatedSpecimenList = GenerateInternalTranslatedSpecimenList(languagePath);
            }

            // Sorts by localized display text, ignoring case, under the stored culture's rules; a
            // row lacking a translation sorts under its English name because get_DisplayText falls
            // back to it.
            foreach (var translatedSpecimen in TranslatedSpecimenList.OrderBy(s => s.get_DisplayText(culture), StringComparer.Create(new System.Globalization.CultureInfo(InternalSpecimenCultureCode), true)))
            {
                Specimen specimen = new Specimen();
                specimen.Initialize();

                specimen.SpecimenTypeNumber = translatedSpecimen.Numeric.ToString();
                specimen.SpecimenCode = translatedSpecimen.get_Code(culture);
                specimen.SpecimenCodeEnglish = translatedSpecimen.EnglishCode;
                specimen.SpecimenName = translatedSpecimen.get_DisplayText(culture);
                specimen.SpecimenNameEnglish = translatedSpecimen.EnglishDisplayText;
                specimen.Human = translatedSpecimen.Human;
                specimen.Animal = translatedSpecimen.Animal;
                specimen.Food = translatedSpecimen.Food;
                specimen.AnimalFeed = translatedSpecimen.Feed;
                specimen.Plant = translatedSpecimen.Plant;
                specimen.Environment = translatedSpecimen.Environment;
                specimen.ShortList = translatedSpecimen.ShortList;
                specimen.GLASS = translatedSpecimen.GLASS;
                specimen.Primary = translatedSpecimen.Primary;

                translatedSpecimenList.Add(specimen);
            }

            return translatedSpecimenList.ToArray();
        }

        public static List<string> FilterSpecimenTypes(Specimen[] specimens, string sourceType, bool shortList, bool GLASS)
        {
            List<string> FilteredList = new List<string>();

            // Starts at 1 to skip the placeholder added by GenerateExternalSpecimenList.
            for (int i = 1; i <= specimens.Count() - 1; i++)
            {
                Specimen item = specimens[i];
                bool isMatch = false;

                // Matching on sourceType ignores case; any other value leaves isMatch false, so an
                // unrecognized source type yields an empty list.
                switch (sourceType.NullSafeLowerInvariant() ?? "")
                {
                    case "human":
                        {
                            isMatch = item.Human;
                            break;
                        }
                    case "animal":
                        {
                            isMatch = item.Animal;
                            break;
                        }
                    case "food":
                        {
                            isMatch = item.Food;
                            break;
                        }
                    case "animal feed":
                        {
                            isMatch = item.AnimalFeed;
                            break;
                        }
                    case "plant":
                        {
                            isMatch = item.Plant;
                            break;
                        }
                    case "environment":
                        {
                            isMatch = item.Environment;
                            break;
                        }
                }

                // shortList takes precedence over GLASS: with both true only ShortList is checked,
                // and with both false no extra filter applies. For example, sourceType "Animal
                // Feed" with shortList false and GLASS true keeps only items whose AnimalFeed and
                // GLASS are both true.
                if (shortList)
                {
                    isMatch = isMatch & item.ShortList;
                }
                else if (GLASS)
                {
                    isMatch = isMatch & item.GLASS;
                }

                // Items with an empty name are dropped; the code is trimmed and joined to the name
                // with a tab.
                if (isMatch && !string.IsNullOrEmpty(item.SpecimenName))
                {
                    FilteredList.Add($"{item.SpecimenCode.Trim()}{"\t"}{item.SpecimenName}");
                }
            }

            return FilteredList;
        }
    }
}
