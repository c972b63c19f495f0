/*
 * Converts country codes used in CALNEVIO. GetIsoCountryCode2Letter turns a three-letter code into
 * a two-letter one and reports whether the input appears in either of two country lists held by
 * modDatabaseTools. OldUpdateCountryCode looks up a WHO_AFI or WHO_OLD code in the shared
 * Globals.s_countryTable and returns that row's ISO3_97 code and country name. The two methods do
 * not call each other and keep no state of their own. The lookup sees whatever rows s_countryTable
 * holds at the moment it is called.
 */
using System.Data;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// Static helper module; both methods hand back results through return values and ref
    /// parameters and change no shared data.
    /// </summary>
    internal static class modLang
    {
        /// <summary>
        /// Maps a three-letter code to two letters through a fixed table, falling back to the first
        /// two characters; IfEarssCountry is always overwritten, so its incoming value is ignored.
        /// </summary>
        public static string GetIsoCountryCode2Letter(string TheCountryCodeThreeLetter, ref bool IfEarssCountry)
        {
            // Every branch of the switch assigns this, including the default, so the method never
            // returns null.
            string GetIsoCountryCode2Letterr = null;

            // Membership is tested on the raw input before any mapping, so the flag depends on how
            // the two lists store their codes, not on the returned two-letter result.
            IfEarssCountry = modDatabaseTools.EARSNetCountries.Contains(TheCountryCodeThreeLetter) || modDatabaseTools.CaesarCountries.Contains(TheCountryCodeThreeLetter);

            // the CALNEVIO country list still has the mix, some codes are 2 lettered, some 3,
            // this is an attempt to be smart, but not really
            switch (TheCountryCodeThreeLetter ?? "")
            {
                // West
                case "AUT":
                    // Case labels match case-sensitively, so "aut" misses this case and falls to
                    // the default, giving "au".
                    GetIsoCountryCode2Letterr = "AT";
                    break;
                case "BEL":
                    GetIsoCountryCode2Letterr = "BE";
                    break;
                case "BGR":
                    GetIsoCountryCode2Letterr = "BG";
                    break;
                case "HRV":
                    GetIsoCountryCode2Letterr = "HR";
                    break;
                case "CZE":
                    GetIsoCountryCode2Letterr = "CZ";
                    break;
                case "DNK":
                    GetIsoCountryCode2Letterr = "DK";
                    break;
                case "DEU":
                    GetIsoCountryCode2Letterr = "DE";
                    break;
                case "EST":
                    GetIsoCountryCode2Letterr = "EE";
                    break;
                case "FIN":
                    GetIsoCountryCode2Letterr = "FI";
                    break;
                case "FRA":
                    GetIsoCountryCode2Letterr = "FR";
                    break;
                case "GRC":
                    GetIsoCountryCode2Letterr = "GR";
                    break;
                case "HUN":
                    GetIsoCountryCode2Letterr = "HU";
                    break;
                case "ISL":
                    GetIsoCountryCode2Letterr = "IS";
                    break;
                case "IRL":
                    GetIsoCountryCode2Letterr = "IE";
                    break;
                case "ITA":
                    GetIsoCountryCode2Letterr = "IT";
                    break;
                case "LVA":
                    GetIsoCountryCode2Letterr = "LV";
                    break;
                case "LTU":
                    GetIsoCountryCode2Letterr = "LT";
                    break;
                case "LUX":
                    GetIsoCountryCode2Letterr = "LU";
                    break;
                case "MLT":
                    GetIsoCountryCode2Letterr = "MT";
                    break;
                case "NLD":
                    GetIsoCountryCode2Letterr = "NL";
                    break;
                case "NOR":
                    GetIsoCountryCode2Letterr = "NO";
                    break;
                case "POL":
                    GetIsoCountryCode2Letterr = "PL";
                    break;
                case "PRT":
                    GetIsoCountryCode2Letterr = "PT";
                    break;
                case "ROM":
                    GetIsoCountryCode2Letterr = "RO";
                    break;
                case "RUS":
                    GetIsoCountryCode2Letterr = "RU";
                    break;
                case "ESP":
                    GetIsoCountryCode2Letterr = "ES";
                    break;
                case "SVK":
                    GetIsoCountryCode2Letterr = "SK";
                    break;
                case "SVN":
                    GetIsoCountryCode2Letterr = "SI";
                    break;
                case "SWE":
                    GetIsoCountryCode2Letterr = "SE";
                    break;
                case "CHE":
                    GetIsoCountryCode2Letterr = "CH";
                    break;
                case "UKR":
                    GetIsoCountryCode2Letterr = "UA";
                    break;
                case "GBR":
                    // GBR yields "UK" here rather than the first two letters, so callers comparing
                    // results see "UK" for this input.
                    GetIsoCountryCode2Letterr = "UK";
                    break;
                case "USA":
                    GetIsoCountryCode2Letterr = "US";
                    break;

                // North Africa
                case "DZA":
                    GetIsoCountryCode2Letterr = "DZ";
                    break;
                case "CYP":
                    GetIsoCountryCode2Letterr = "CY";
                    break;
                case "EGY":
                    GetIsoCountryCode2Letterr = "EG";
                    break;
                case "JOR":
                    GetIsoCountryCode2Letterr = "JO";
                    break;
                case "LBN":
                    GetIsoCountryCode2Letterr = "LB";
                    break;
                case "LBY":
                    GetIsoCountryCode2Letterr = "LY";
                    break;
                case "MAR":
                    GetIsoCountryCode2Letterr = "MA";
                    break;
                case "TUN":
                    GetIsoCountryCode2Letterr = "TN";
                    break;
                case "TUR":
                    GetIsoCountryCode2Letterr = "TR";
                    break;

                // East
                case "ARM":
                    GetIsoCountryCode2Letterr = "AM";
                    break;
                case "AZE":
                    GetIsoCountryCode2Letterr = "AZ";
                    break;
                case "BLR":
                    GetIsoCountryCode2Letterr = "BY";
                    break;
                case "GEO":
                    GetIsoCountryCode2Letterr = "GE";
                    break;
                case "KAZ":
                    GetIsoCountryCode2Letterr = "KZ";
                    break;
                case "KGZ":
                    GetIsoCountryCode2Letterr = "KG";
                    break;
                case "MDA":
                    GetIsoCountryCode2Letterr = "MD";
                    break;
                case "TJK":
                    GetIsoCountryCode2Letterr = "TJ";
                    break;
                case "TKM":
                    GetIsoCountryCode2Letterr = "TM";
                    break;
                case "URK":
                    // URK yields "UA", the same result as UKR above, so both spellings end at one
                    // code.
                    GetIsoCountryCode2Letterr = "UA";
                    break;
                case "UZB":
                    GetIsoCountryCode2Letterr = "UZ";
                    break;

                // Balkans
                case "ALB":
                    GetIsoCountryCode2Letterr = "AL";
                    break;
                case "BIH":
                    GetIsoCountryCode2Letterr = "BA";
                    break;
                case "MKD":
                    GetIsoCountryCode2Letterr = "MK";
                    break;
                case "MNE":
                    GetIsoCountryCode2Letterr = "ME";
                    break;
                case "SRB":
                    GetIsoCountryCode2Letterr = "RS";
                    break;

                // Middle East
                case "ISR":
                    GetIsoCountryCode2Letterr = "IL";
                    break;

                //other
                case "WHO":
                    // Left("WHO", 2) would also give "WH", so this case returns the same value the
                    // default would.
                    GetIsoCountryCode2Letterr = "WH";
                    break;

                // last resort fallback
                case "":
                    // A null input lands here too, because the switch tests (input ?? ""), so null
                    // and empty both return an empty string.
                    GetIsoCountryCode2Letterr = string.Empty;
                    break;
                default:
                    // Any unlisted code keeps its first two characters: "XYZ" gives "XY", and a
                    // two-letter code such as "BE" comes back unchanged, which lets the mixed two-
                    // and three-letter list pass through; a one-character input is returned whole.
                    GetIsoCountryCode2Letterr = Strings.Left(TheCountryCodeThreeLetter, 2);
                    break;
            }

            return GetIsoCountryCode2Letterr;
        }
        /// <summary>
        /// Maps a WHO_AFI code, or failing that a WHO_OLD code, to the ISO3_97 value from
        /// s_countryTable and writes that row's COUNTRY into TheCountryName; WhoAfiCountryCode is
        /// only read.
        /// </summary>
        public static string OldUpdateCountryCode(ref string WhoAfiCountryCode, ref string TheCountryName)
        {
            string OldUpdateCountryCodee = null;

            // A new DataView over the shared table, filtered on WHO_AFI; the code goes through
            // EscapeRowFilterTerm before it is placed inside the single-quoted filter literal, and
            // it is not trimmed here, unlike the WHO_OLD lookup below.
            var rows = new DataView(Globals.s_countryTable)
            {
                RowFilter = $"WHO_AFI = '{WhoAfiCountryCode.EscapeRowFilterTerm()}'"
            };
            // When several rows match, only the first in the view's order is used; no Sort is set
            // on the view.
            if (rows.Count > 0)
            {
                OldUpdateCountryCodee = rows[0].Row["ISO3_97"].NullSafeString();
                TheCountryName = rows[0].Row["COUNTRY"].NullSafeString();
            }
            else
            {
                // Second attempt, made only when no WHO_AFI row matched, filtering on WHO_OLD with
                // surrounding whitespace trimmed from the code first.
                rows = new DataView(Globals.s_countryTable)
                {
                    RowFilter = $"WHO_OLD = '{WhoAfiCountryCode.Trim().EscapeRowFilterTerm()}'"
                };
                // TheCountryName is assigned only when a row is found; otherwise it keeps whatever
                // value the caller passed in.
                if (rows.Count > 0)
                {
                    OldUpdateCountryCodee = rows[0].Row["ISO3_97"].NullSafeString();
                    TheCountryName = rows[0].Row["COUNTRY"].NullSafeString();
                }
                else
                    OldUpdateCountryCodee = WhoAfiCountryCode; // no change if we can find no information
            }
            // A code found in neither column comes back exactly as given, with TheCountryName
            // untouched, so a caller can detect a miss only by comparing the result with its
            // input.
            return OldUpdateCountryCodee;
        }
    }
}
