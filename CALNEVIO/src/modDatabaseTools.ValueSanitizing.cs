/*
 * Cleans and checks imported field values, and holds the static code lists and patterns used for
 * it. SanitizeValue is called with a column name and a raw value, and it passes the value through,
 * rewrites it (ages in days, weeks or months become whole years) or blanks it. Each result for a
 * sanitized column is stored in the caller-owned codeListValueMap, one inner dictionary per
 * column, so a raw value seen again is answered from that cache. AgeCodes turns a number and a
 * unit into a bounded age string, and IncludeField decides whether a column is written out. The
 * two PutDataFieldInfo methods copy field descriptions between a DataField array and four parallel
 * arrays that start at index 1.
 */
#pragma warning disable RCS1090

using AMR_Engine;
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modDatabaseTools
    {
        /// <summary>
        /// MIC concentrations in which each step is roughly double the one before, from .003 up to
        /// 768. Lookups compare floats exactly, so a value is found only if it equals one of these
        /// literals once converted to float; 0.19f is found, but 0.1875f is not.
        /// </summary>
        public static HashSet<float> MicHalfDilutions { get; private set; } = new HashSet<float> { .003f, .006f, .012f, .023f, .047f, .094f, .19f, .38f, .75f, 1.5f, 3, 6, 12, 24, 48, 96, 192, 384, 768 };
        /// <summary>
        /// Matches the whole name "COLUMN" followed by one or more digits, in any letter case, so
        /// "column12" matches and "COLUMN" or "COLUMN1A" do not.
        /// </summary>
        private static readonly Regex s_columnFieldsRegex = new Regex(@"^COLUMN\d+$", RegexOptions.Compiled | RegexOptions.CultureInvariant | RegexOptions.IgnoreCase);
        /// <summary>
        /// Uses the default string comparer, so membership is case-sensitive, unlike
        /// s_sanitizedDataFields, which ignores case.
        /// </summary>
        private static HashSet<string> IndexedDatabaseColumns { get; set; } = new HashSet<string>
        {
            "ORGANISMS",
            CommonFields.Microbiology.Organism,
            "DRUG_CODE1",
            CommonFields.ResistanceProfiles.Profile,
            CommonFields.Specimen.SpecimenDate,
            "ClustNum",
            "ISOLATES",
            "CODE1",
            "CODE2",
            "CODE3"
        };
        /// <summary>
        /// Matches exactly one ASCII capital letter; as with any .NET "$", a single trailing
        /// newline after the letter is also accepted.
        /// </summary>
        private static readonly Regex s_uppercaseAtoZRegex = new Regex(@"^[A-Z]$", RegexOptions.Compiled);
        /// <summary>
        /// The same single-letter test for ASCII lowercase letters.
        /// </summary>
        private static readonly Regex s_lowercaseAtoZRegex = new Regex(@"^[a-z]$", RegexOptions.Compiled);
        /// <summary>
        /// Three-letter lowercase codes held with the default, case-sensitive comparer, so "PMA" is
        /// not a member while "pma" is.
        /// </summary>
        private static readonly HashSet<string> s_nfrExceptions = new() { "pma", "pae", "pce", "bnc", "bcx", "bmu", "bvt", "btb", "bam", "bdo", "bah", "bpy", "bub" };
        /// <summary>
        /// Columns whose values SanitizeValue checks and rewrites; any other column name is
        /// returned unchanged. The comparer ignores case, and SanitizeValue relies on that set also
        /// giving back the stored spelling of a name.
        /// </summary>
        private static readonly HashSet<string> s_sanitizedDataFields = new(StringComparer.InvariantCultureIgnoreCase)
        {
            CommonFields.Hidden.Origin,
            CommonFields.Microbiology.Organism,
            CommonFields.Hidden.OrganismType,
            CommonFields.Specimen.SpecimenType,
            CommonFields.Hidden.SpecimenTypeNumeric,
            CommonFields.Origin.Sex,
            CommonFields.Origin.Age,
            CommonFields.Location.WardType,
            CommonFields.Microbiology.BetaLactamase,
            CommonFields.Microbiology.ESBL,
            CommonFields.Microbiology.MRSA,
            CommonFields.Microbiology.VRE,
            CommonFields.Microbiology.MrsaScreeningTest,
            CommonFields.Microbiology.InducibleClindamycinResistance,
            CommonFields.Microbiology.BLNAR,
            CommonFields.Microbiology.CarbapenemResistance,
            CommonFields.Microbiology.AmpC
        };
        /// <summary>
        /// Whole-string matches for an integer followed by a unit letter, in either case; "12D"
        /// counts as days and "12 d" matches no pattern.
        /// </summary>
        private static readonly Regex s_ageInDays = new Regex(@"^\d+d$", RegexOptions.Compiled | RegexOptions.IgnoreCase);
        private static readonly Regex s_ageInWeeks = new Regex(@"^\d+w$", RegexOptions.Compiled | RegexOptions.IgnoreCase);
        private static readonly Regex s_ageInMonths = new Regex(@"^\d+m$", RegexOptions.Compiled | RegexOptions.IgnoreCase);
        /// <summary>
        /// The "(|y)" group makes the suffix optional, so both "45" and "45Y" count as years; a
        /// lone "y" fails because at least one digit is required.
        /// </summary>
        private static readonly Regex s_ageInYears = new Regex(@"^\d+(|y)$", RegexOptions.Compiled | RegexOptions.IgnoreCase);
        /// <summary>
        /// The only Origin values kept; any other value is stored and returned as empty. Case is
        /// ignored, so "H" passes.
        /// </summary>
        private static readonly HashSet<string> s_originValueSet = new(StringComparer.InvariantCultureIgnoreCase) { "h", "a", "f", "e" };
        /// <summary>
        /// Accepted values for every sanitized column that has no case of its own in
        /// SanitizeValue's switch, such as the resistance and screening flags.
        /// </summary>
        private static readonly HashSet<string> s_flagFieldValueSet = new(StringComparer.InvariantCultureIgnoreCase) { "+", "-" };

        /// <summary>
        /// Age unit codes, their upper limits and a formatter that applies those limits.
        /// </summary>
        public class AgeCodes
        {
            public const string Day = "d", Week = "w", Month = "m", Year = "y";

            private static HashSet<string> s_myAllCodes;
            /// <summary>
            /// Built on first read and reused afterwards.
            /// </summary>
            public static HashSet<string> AllCodes => s_myAllCodes ?? (s_myAllCodes = new(new[] { Day, Month, Week, Year }));

            private static Dictionary<string, int> s_myMaxAcceptedValues;
            /// <summary>
            /// Inclusive upper limits per unit: 60 days, 52 weeks, 24 months, 150 years.
            /// FormatNumericAge reads them, and the week limit is handled specially there.
            /// </summary>
            public static Dictionary<string, int> MaxAcceptedValue
            {
                get
                {
                    return s_myMaxAcceptedValues ?? (s_myMaxAcceptedValues = new Dictionary<string, int>
                    {
                        { Day, 60 },
                        { Month, 24 },
                        { Week, 52 },
                        { Year, 150 }
                    });
                }
            }

            /// <summary>
            /// Returns the age with its unit letter appended, a bare number for years, or empty
            /// when the age is above its unit's limit. Only upper limits are checked. Examples:
            /// (45) gives "45", (10, "d") gives "10d", (61, "d") gives "", (30, "w") gives "30w",
            /// (52, "w") gives "1".
            /// </summary>
            public static string FormatNumericAge(int age, string ageCode = Year)
            {
                // The code is lowercased before matching, so "D" selects days. Any code that is
                // not d, w or m, including "y" and unknown codes, falls to the year branch.
                switch (ageCode.NullSafeLowerInvariant())
                {
                    case Day:
                        // The limit is inclusive: 60 days gives "60d" and 61 days gives empty.
                        if (age <= MaxAcceptedValue[Day])
                        {
                            return $"{age}{Day}";
                        }

                        break;
                    case Week:
                        // The week check is strict, so the limit value itself takes the next
                        // branch instead of giving "52w".
                        if (age < MaxAcceptedValue[Week])
                        {
                            return $"{age}{Week}";
                        }
                        else if (age == MaxAcceptedValue[Week])
                        {
                            return 1.ToString(); // max value supported in the supplemental fields is 52 weeks - 1 year
                        }

                        break;
                    case Month:
                        if (age <= MaxAcceptedValue[Month])
                        {
                            return $"{age}{Month}";
                        }

                        break;
                    // Covers the year code and every unrecognized code; 150 gives "150" and 151
                    // gives empty.
                    default:
                        if (age <= MaxAcceptedValue[Year])
                        {
                            return age.ToString();
                        }

                        break;
                }

                // invalid age or age value out of range
                return string.Empty;
            }
        }

        /// <summary>
        /// Returns the value to store for one field. Unchanged values come back for columns outside
        /// s_sanitizedDataFields and for accepted codes, while rejected values come back as empty
        /// and ages in days, weeks or months come back as whole years. The first time a column is
        /// seen, an inner dictionary is created for it in codeListValueMap. Each raw value gets its
        /// result stored there, and a repeated value is answered from the cache before any list is
        /// searched again. Most inner dictionaries ignore case, so after "h" is cached for Origin,
        /// a later "H" returns "h".
        /// </summary>
        private static string SanitizeValue(Dictionary<string, Dictionary<String, String>> codeListValueMap, string columnName, string originalValue)
        {
            // an unrecognized value will be cached in the codeListValueMap dictionary with an empty/null
            // value (i.e. string.Empty). Next time around, the set value (null/empty) is returned

            if (!(s_sanitizedDataFields.Contains(columnName)))
            {
                // basically there are data fields that get sanitized and those that only get validated (with a warning)
                // see modImportData.ImportedDataRecordValidator(). Field validation can be controlled using the Query settings
                return originalValue;
            }

            // Replaces the caller's spelling with the one stored in the set, so "origin" in any
            // case reaches the matching case label and all spellings share one cache key in
            // codeListValueMap.
            s_sanitizedDataFields.TryGetValue(columnName, out columnName);
            // Every case except Age follows the same pattern: return a cached result if there is
            // one, or else test the value against a code list, cache "" on a miss and return it,
            // or cache the value itself on a hit and fall through to the final return.
            switch (columnName)
            {
                case CommonFields.Hidden.Origin:
                    // On the first call for this column the else branch creates the inner
                    // dictionary, so a column's entry exists once any value of it has been seen.
                    if (codeListValueMap.ContainsKey(columnName))
                    {
                        // A value rejected before is cached as "", so the same invalid value keeps
                        // returning empty without a second check.
                        if (codeListValueMap[columnName].ContainsKey(originalValue))
                        {
                            return codeListValueMap[columnName][originalValue];
                        }
                        else
                        {
                            // The test is case-insensitive against h, a, f and e.
                            bool match = s_originValueSet.Contains(originalValue);

                            if (match == false)
                            {
                                // Storing the rejection ensures the next occurrence of this value
                                // takes the cached branch.
                                codeListValueMap[columnName].Add(originalValue, string.Empty);

                                // no match return empty/unknown
                                return string.Empty;
                            }
                            else
                            {
                                // An accepted value maps to itself and leaves the switch through
                                // break, so the original value is returned at the end of the
                                // method.
                                codeListValueMap[columnName].Add(originalValue, originalValue);
                            }
                        }
                    }
                    else
                    {
                        // The new per-column cache ignores case, like the column set, so later
                        // case variants of this value hit the same entry.
                        Dictionary<String, String> codeListValue = new(StringComparer.InvariantCultureIgnoreCase);

                        bool match = s_originValueSet.Contains(originalValue);

                        if (match == false)
                        {
                            codeListValue.Add(originalValue, string.Empty);

                            codeListValueMap.Add(columnName, codeListValue);

                            // no match return empty/unknown
                            return string.Empty;
                        }
                        else
                        {
                            codeListValue.Add(originalValue, originalValue);

                            codeListValueMap.Add(columnName, codeListValue);
                        }
                    }

                    // Only accepted values reach this point; rejected ones have already returned
                    // "".
                    break;

                case CommonFields.Microbiology.Organism:
                    if (codeListValueMap.ContainsKey(columnName))
                    {
                        if (codeListValueMap[columnName].ContainsKey(originalValue))
                        {
                            return codeListValueMap[columnName][originalValue];
                        }
                        else
                        {
                            // A value is valid only if it equals some organism's
                            // CALNEVIO_ORG_CODE, compared by ordinal, case-sensitive string
                            // equality.
                            bool match = AMR_Engine.Organism.AllOrganisms.Any(o => o.CALNEVIO_ORG_CODE == originalValue);

                            if (match == false)
                            {
                                codeListValueMap[columnName].Add(originalValue, string.Empty);

                                // no match return empty/unknown
                                return string.Empty;
                            }
                            else
                            {
                                codeListValueMap[columnName].Add(originalValue, originalValue);
                            }
                        }
                    }
                    else
                    {
                        Dictionary<String, String> codeListValue = new(StringComparer.InvariantCultureIgnoreCase);

                        bool match = AMR_Engine.Organism.AllOrganisms.Any(o => o.CALNEVIO_ORG_CODE == originalValue);

                        if (match == false)
                        {
                            codeListValue.Add(originalValue, string.Empty);

                            codeListValueMap.Add(columnName, codeListValue);

                            // no match return empty/unknown
                            return string.Empty;
                        }
                        else
                        {
                            codeListValue.Add(originalValue, originalValue);

                            codeListValueMap.Add(columnName, codeListValue);
                        }
                    }

                    break;

                case CommonFields.Hidden.OrganismType:
                    if (codeListValueMap.ContainsKey(columnName))
                    {
                        if (codeListValueMap[columnName].ContainsKey(originalValue))
                        {
                            return codeListValueMap[columnName][originalValue];
                        }
                        else
                        {
                            // The first entry of the default organism type list is skipped, so its
                            // code counts as unknown and is blanked.
                            bool match = OrganismTypeCodes.DefaultList.Skip(1)
                                                                      .Any(t => t.Code == originalValue);

                            if (match == false)
                            {
                                codeListValueMap[columnName].Add(originalValue, string.Empty);

                                // no match return empty/unknown
                                return string.Empty;
                            }
                            else
                            {
                                codeListValueMap[columnName].Add(originalValue, originalValue);
                            }
                        }
                    }
                    else
                    {
                        Dictionary<String, String> codeListValue = new();

                        bool match = OrganismTypeCodes.DefaultList.Skip(1)
                                                                  .Any(t => t.Code == originalValue);

                        if (match == false)
                        {
                            codeListValue.Add(originalValue, string.Empty);

                            codeListValueMap.Add(columnName, codeListValue);

                            // no match return empty/unknown
                            return string.Empty;
                        }
                        else
                        {
                            codeListValue.Add(originalValue, originalValue);

                            codeListValueMap.Add(columnName, codeListValue);
                        }
                    }

                    break;

                case CommonFields.Specimen.SpecimenType:
                    if (codeListValueMap.ContainsKey(columnName))
                    {
                        if (codeListValueMap[columnName].ContainsKey(originalValue))
                        {
                            return codeListValueMap[columnName][originalValue];
                        }
                        else
                        {
                            // The specimen code must match an entry of the loaded specimen list,
                            // leaving out its first entry.
                            bool match = Globals.s_specimens.Skip(1)
                                                                  .Any(s => s.SpecimenCode == originalValue);

                            if (match == false)
                            {
                                codeListValueMap[columnName].Add(originalValue, string.Empty);

                                // no match return empty/unknown
                                return string.Empty;
                            }
                            else
                            {
                                codeListValueMap[columnName].Add(originalValue, originalValue);
                            }
                        }
                    }
                    else
                    {
                        Dictionary<String, String> codeListValue = new(StringComparer.InvariantCultureIgnoreCase);

                        bool match = Globals.s_specimens.Skip(1)
                                                                  .Any(s => s.SpecimenCode == originalValue);

                        if (match == false)
                        {
                            codeListValue.Add(originalValue, string.Empty);

                            codeListValueMap.Add(columnName, codeListValue);

                            // no match return empty/unknown
                            return string.Empty;
                        }
                        else
                        {
                            codeListValue.Add(originalValue, originalValue);

                            codeListValueMap.Add(columnName, codeListValue);
                        }
                    }

                    break;

                case CommonFields.Hidden.SpecimenTypeNumeric:
                    if (codeListValueMap.ContainsKey(columnName))
                    {
                        if (codeListValueMap[columnName].ContainsKey(originalValue))
                        {
                            return codeListValueMap[columnName][originalValue];
                        }
                        else
                        {
                            // The same specimen list is used, but the value is compared against
                            // each entry's SpecimenTypeNumber.
                            bool match = Globals.s_specimens.Skip(1)
                                                                  .Any(s => s.SpecimenTypeNumber == originalValue);

                            if (match == false)
                            {
                                codeListValueMap[columnName].Add(originalValue, string.Empty);

                                // no match return empty/unknown
                                return string.Empty;
                            }
                            else
                            {
                                codeListValueMap[columnName].Add(originalValue, originalValue);
                            }
                        }
                    }
                    else
                    {
                        Dictionary<String, String> codeListValue = new(StringComparer.InvariantCultureIgnoreCase);

                        bool match = Globals.s_specimens.Skip(1)
                                                                  .Any(s => s.SpecimenTypeNumber == originalValue);

                        if (match == false)
                        {
                            codeListValue.Add(originalValue, string.Empty);

                            codeListValueMap.Add(columnName, codeListValue);

                            // no match return empty/unknown
                            return string.Empty;
                        }
                        else
                        {
                            codeListValue.Add(originalValue, originalValue);

                            codeListValueMap.Add(columnName, codeListValue);
                        }
                    }

                    break;

                case CommonFields.Origin.Sex:
                    if (codeListValueMap.ContainsKey(columnName))
                    {
                        if (codeListValueMap[columnName].ContainsKey(originalValue))
                        {
                            return codeListValueMap[columnName][originalValue];
                        }
                        else
                        {
                            // Accepted codes are m, f, u and o, compared without regard to case;
                            // anything else, including "male", becomes empty.
                            bool match = new[]{ "m", "f", "u", "o" }
                                .Any(s => string.Equals(s, originalValue, StringComparison.InvariantCultureIgnoreCase));

                            if (match == false)
                            {
                                codeListValueMap[columnName].Add(originalValue, string.Empty);

                                // no match return empty/unknown
                                return string.Empty;
                            }
                            else
                            {
                                codeListValueMap[columnName].Add(originalValue, originalValue);
                            }
                        }
                    }
                    else
                    {
                        Dictionary<String, String> codeListValue = new(StringComparer.InvariantCultureIgnoreCase);

                        bool match = new[] { "m", "f", "u", "o" }
                            .Any(s => string.Equals(s, originalValue, StringComparison.InvariantCultureIgnoreCase));

                        if (match == false)
                        {
                            codeListValue.Add(originalValue, string.Empty);

                            codeListValueMap.Add(columnName, codeListValue);

                            // no match return empty/unknown
                            return string.Empty;
                        }
                        else
                        {
                            codeListValue.Add(originalValue, originalValue);

                            codeListValueMap.Add(columnName, codeListValue);
                        }
                    }

                    break;

                case CommonFields.Origin.Age:
                    if (codeListValueMap.ContainsKey(columnName))
                    {
                        // Age returns in every branch instead of breaking, because the stored
                        // value can differ from the raw one.
                        if (codeListValueMap[columnName].ContainsKey(originalValue))
                        {
                            return codeListValueMap[columnName][originalValue];
                        }
                        else
                        {
                            string validSanitizedValue;

                            // Days, weeks and months are turned into whole years by integer
                            // division, which truncates: "400d" gives 400/365 = 1, so "1"; "30d"
                            // gives "0"; "104w" gives "2"; "18m" gives "1". A digit run too long
                            // for int makes int.Parse throw OverflowException, and nothing here
                            // catches it.
                            if (s_ageInDays.IsMatch(originalValue))
                            {
                                // Age in days - convert to years and store the computed number
                                validSanitizedValue = (int.Parse(originalValue.Remove(originalValue.Length - 1)) / 365).ToInvariant();
                            }
                            else if (s_ageInWeeks.IsMatch(originalValue))
                            {
                                // Age in weeks - convert to years and store the computed number
                                validSanitizedValue = (int.Parse(originalValue.Remove(originalValue.Length - 1)) / 52).ToString();
                            }
                            else if (s_ageInMonths.IsMatch(originalValue))
                            {
                                // Age in months - convert to years and store the computed number
                                validSanitizedValue = (int.Parse(originalValue.Remove(originalValue.Length - 1)) / 12).ToInvariant();
                            }
                            else if (s_ageInYears.IsMatch(originalValue))
                            {
                                // "45Y" is stored as "45". A bare "45" is kept as it is.
                                if (originalValue.EndsWith("y", StringComparison.InvariantCultureIgnoreCase) && originalValue.Length > 1)
                                {
                                    // age already recorded in years with the suffix of "y" or "Y", we only store the numeric portion
                                    validSanitizedValue = originalValue.Remove(originalValue.Length - 1);
                                }
                                else
                                {
                                    // No special suffix to trim so just copy it over. 
                                    // (Note: we validated it above so we know it is a valid value)
                                    validSanitizedValue = originalValue;
                                }
                            }
                            else
                            {
                                // unrecognized age format
                                validSanitizedValue = string.Empty;
                            }

                            // An unrecognized age format such as "45 years" is cached as empty as
                            // well, so it keeps returning "" on later calls.
                            codeListValueMap[columnName].Add(originalValue, validSanitizedValue);

                            return validSanitizedValue;
                        }
                    }
                    else
                    {
                        // First call for the Age column. The parsing below matches the cached
                        // branch above, and the result is stored under the raw value in a new
                        // case-insensitive dictionary.
                        Dictionary<String, String> codeListValue = new(StringComparer.InvariantCultureIgnoreCase);

                        string valueToReturn;

                        if (s_ageInDays.IsMatch(originalValue))
                        {
                            // Age in days - convert to years and store the computed number
                            valueToReturn = (int.Parse(originalValue.Remove(originalValue.Length - 1)) / 365).ToInvariant();
                        }
                        else if (s_ageInWeeks.IsMatch(originalValue))
                        {
                            // Age in weeks - convert to years and store the computed number
                            valueToReturn = (int.Parse(originalValue.Remove(originalValue.Length - 1)) / 52).ToString();
                        }
                        else if (s_ageInMonths.IsMatch(originalValue))
                        {
                            // Age in months - convert to years and store the computed number
                            valueToReturn = (int.Parse(originalValue.Remove(originalValue.Length - 1)) / 12).ToInvariant();
                        }
                        else if (s_ageInYears.IsMatch(originalValue))
                        {
                            if (originalValue.EndsWith("y", StringComparison.InvariantCultureIgnoreCase) && originalValue.Length > 1)
                            {
                                // age already recorded in years with the suffix of "y" or "Y", we only store the numeric portion
                                valueToReturn = originalValue.Remove(originalValue.Length - 1);
                            }
                            else
                            {
                                // No special suffix to trim so just copy it over. 
                                // (Note: we validated it above so we know it is a valid value)
                                valueToReturn = originalValue;
                            }
                        }
                        else
                        {
                            // unrecognized age format
                            valueToReturn = string.Empty;
                        }

                        // The cache key is the raw text, so "400d" and "1" are cached separately
                        // even though both give "1".
                        codeListValue.Add(originalValue, valueToReturn);

                        codeListValueMap.Add(columnName, codeListValue);

                        return valueToReturn;
                    }

                case CommonFields.Location.WardType:
                    if (codeListValueMap.ContainsKey(columnName))
                    {
                        if (codeListValueMap[columnName].ContainsKey(originalValue))
                        {
                            return codeListValueMap[columnName][originalValue];
                        }
                        else
                        {
                            // Ward type codes come from the default location type list for the
                            // application code path, leaving out the first entry. The list is
                            // built on every cache miss for this column.
                            bool match = LocationTypes.DefaultList(Globals.s_applicationCodePath).Skip(1)
                                                                  .Any(lt => lt.Code == originalValue);

                            if (match == false)
                            {
                                codeListValueMap[columnName].Add(originalValue, string.Empty);

                                // no match return empty/unknown
                                return string.Empty;
                            }
                            else
                            {
                                codeListValueMap[columnName].Add(originalValue, originalValue);
                            }
                        }
                    }
                    else
                    {
                        Dictionary<String, String> codeListValue = new(StringComparer.InvariantCultureIgnoreCase);

                        bool match = LocationTypes.DefaultList(Globals.s_applicationCodePath).Skip(1)
                                                                  .Any(lt => lt.Code == originalValue);

                        if (match == false)
                        {
                            codeListValue.Add(originalValue, string.Empty);

                            codeListValueMap.Add(columnName, codeListValue);

                            // no match return empty/unknown
                            return string.Empty;
                        }
                        else
                        {
                            codeListValue.Add(originalValue, originalValue);

                            codeListValueMap.Add(columnName, codeListValue);
                        }
                    }

                    break;

                // Reached by each remaining sanitized column, such as the beta-lactamase, ESBL,
                // MRSA, VRE and carbapenem flags, all of which accept only "+" or "-".
                default:
                    if (codeListValueMap.ContainsKey(columnName))
                    {
                        if (codeListValueMap[columnName].ContainsKey(originalValue))
                        {
                            return codeListValueMap[columnName][originalValue];
                        }
                        else
                        {
                            bool match = s_flagFieldValueSet.Contains(originalValue);

                            if (match == false)
                            {
                                codeListValueMap[columnName].Add(originalValue, string.Empty);

                                // no match return empty/unknown
                                return string.Empty;
                            }
                            else
                            {
                                codeListValueMap[columnName].Add(originalValue, originalValue);
                            }
                        }
                    }
                    else
                    {
                        Dictionary<String, String> codeListValue = new(StringComparer.InvariantCultureIgnoreCase);

                        bool match = s_flagFieldValueSet.Contains(originalValue);

                        if (match == false)
                        {
                            codeListValue.Add(originalValue, string.Empty);

                            codeListValueMap.Add(columnName, codeListValue);

                            // no match return empty/unknown
                            return string.Empty;
                        }
                        else
                        {
                            codeListValue.Add(originalValue, originalValue);

                            codeListValueMap.Add(columnName, codeListValue);
                        }
                    }

                    break;
            }

            // Reached by accepted codes in every case except Age, which returns directly.
            return originalValue;
        }

        /// <summary>
        /// Three-letter country codes, compared case-sensitively. Some codes, such as CHE and RUS,
        /// are also in EARSNetCountries, so being in one set does not rule out the other.
        /// </summary>
        public static HashSet<string> CaesarCountries { get; private set; } = new HashSet<string>
        {   // https://worldpopulationreview.com/country-rankings/europe-continent-countries
            // Turkey + Caesar participants
            "TUR", "ARM", "AZE", "BLR", "GEO", "KAZ", "KGZ", "MDA", "RUS", "TJK", "TKM", "URK", "UZB", "ALB", "BIH", "MKD", "MNE", "SRB", "ISR", "CHE", "GBR"
        };

        /// <summary>
        /// Three-letter country codes checked with the default case-sensitive comparer, so
        /// lowercase "aut" is not found.
        /// </summary>
        public static HashSet<string> EARSNetCountries { get; private set; } = new HashSet<string>
        {
            // EU
            "AUT", "BEL", "BGR", "HRV", "CZE", "DNK", "DEU", "EST", "FIN", "FRA", "GRC", "HUN", "ISL", "IRL", "ITA", "LVA", "LTU", "LUX", "MLT", "NLD", "NOR", "POL", "PRT", "ROM", "RUS", "ESP", "SVK", "SVN", "SWE",
            // Non-EU but still: 
            "CHE", "UKR"
        };

        /// <summary>
        /// Decides whether a column is exported. The three text formats include every field. For
        /// other formats, a NO_EXPORT status excludes the field, EXPORTABLE includes it only when
        /// columnHasData is true, and any other status, null included, includes it.
        /// </summary>
        private static bool IncludeField(string databaseFormat, string exportStatus, bool columnHasData)
        {
            // This test comes before the status switch, so for text output even a NO_EXPORT column
            // is written.
            if (databaseFormat == DataFileFormats.Text_CALNEVIO || databaseFormat == DataFileFormats.Text || databaseFormat == DataFileFormats.Text_Pipe)
            {
                return true;
            }

            switch (exportStatus)
            {
                case "NO_EXPORT":
                    return false;

                case "EXPORTABLE":
                    return columnHasData;

                // A null status also lands here, since a switch on a null string runs the default
                // branch.
                default:
                    return true;
            }
        }

        /// <summary>
        /// Rebuilds TheDataFields from the four parallel arrays. The arrays are used from index 1
        /// upward, so slot 0 of the new DataField array keeps its default value. TheFieldNames sets
        /// the length, so each of the other arrays needs at least as many elements, or an
        /// IndexOutOfRangeException is thrown.
        /// </summary>
        public static void PutDataFieldInfoInVariable(ref DataField[] TheDataFields, ref string[] TheFieldNames, ref string[] TheFieldTypes, ref int[] TheFieldLengths, ref string[] TheFieldDescriptions)
        {
            // UBound is the last index, so UBound + 1 elements give the new array the same index
            // range as TheFieldNames; a five-element names array gives indices 0 to 4.
            TheDataFields = new DataField[Information.UBound(TheFieldNames, 1) + 1];

            {
                int loopTo = Information.UBound(TheDataFields, 1);
                // Starting at 1 keeps the convention that index 0 holds no field.
                for (int iCounter = 1; iCounter <= loopTo; iCounter++)
                {
                    // The ref local aliases the array slot, so the four assignments change the
                    // stored element rather than a copy.
                    ref var withBlock = ref TheDataFields[iCounter];
                    withBlock.dbName = TheFieldNames[iCounter];
                    withBlock.dbType = TheFieldTypes[iCounter];
                    withBlock.dbLength = TheFieldLengths[iCounter];
                    withBlock.Description = TheFieldDescriptions[iCounter];
                }
            }
        }

        /// <summary>
        /// Does the reverse of PutDataFieldInfoInVariable. It replaces all four arrays with new
        /// ones sized to TheDataFields and copies each element's name, type, length and description
        /// into them. Index 0 of each new array is left at null or 0.
        /// </summary>
        public static void PutDataFieldInfoInArrays(ref DataField[] TheDataFields, ref string[] TheFieldNames, ref string[] TheFieldTypes, ref int[] TheFieldLengths, ref string[] TheFieldDescriptions)
        {
            // All four arrays get the same length as TheDataFields, so they stay index-aligned
            // with it and with each other.
            TheFieldNames = new string[Information.UBound(TheDataFields, 1) + 1];
            TheFieldTypes = new string[Information.UBound(TheDataFields, 1) + 1];
            TheFieldLengths = new int[Information.UBound(TheDataFields, 1) + 1];
            TheFieldDescriptions = new string[Information.UBound(TheDataFields, 1) + 1];

            {
                int loopTo = Information.UBound(TheDataFields, 1);
                // Index 0 is skipped here as well, so a field stored at slot 0 of TheDataFields is
                // not copied.
                for (int iCounter = 1; iCounter <= loopTo; iCounter++)
                {
                    ref var withBlock = ref TheDataFields[iCounter];
                    TheFieldNames[iCounter] = withBlock.dbName;
                    TheFieldTypes[iCounter] = withBlock.dbType;
                    TheFieldLengths[iCounter] = withBlock.dbLength;
                    TheFieldDescriptions[iCounter] = withBlock.Description;
                }
            }
        }
    }
}
