/*
 * Static helpers for display text, delimited-line parsing and organism and antibiotic naming.
 * ParseDelimitedLine does most of the work: it cleans the line, then reads one record by one of
 * three routes. A single ASCII delimiter goes straight to CsvHelper. A longer or non-ASCII
 * delimiter is first swapped for an unused character through CsvSeparatorStream. Otherwise the
 * line goes to ParseLegacyDelimitedRecord, which calls AddLegacyField for each field. The other
 * methods stand alone, apart from IsAntibioticField sharing the class's compiled regex.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using CsvHelper;
using ExcelDataReader;
using TorroTec.Utility;

namespace TorroTec {
    /// <summary>
    /// This class contains the miscellaneous, leftover, non-CALNEVIO specific functions
    /// </summary>
    public static class Misc {
        // Matches a name that could be an antibiotic field name, e.g., AMP_ND10, AMP_NM, AMP_NE.
        private static readonly Regex s_antibioticFieldNameRegex = new Regex(@"^\w{3}_\w(D.*|M|E)$", RegexOptions.IgnoreCase | RegexOptions.Compiled);

        /// <summary>
        /// Matches a name that could be a disk diffusion antibiotic field name, e.g., AMP_ND10.
        /// </summary>
        public static readonly Regex DiskAntibioticFieldNameRegex = new Regex(@"^\w{3}_\wD.*$", RegexOptions.IgnoreCase | RegexOptions.Compiled);

        /// <summary>
        /// Units are binary: 1 Kb is 1024 bits. For example, 1,500,000 bytes over 2 seconds gives
        /// 6,000,000 bits/s; divided by 1,048,576 that is shown as "5.7 Mb/s".
        /// </summary>
        public static string FormatTransmissionSpeed(long bytesReceived, double elapsedSeconds) {
            double Kb = Math.Pow(2, 10);
            double Mb = Math.Pow(2, 20);
            double Gb = Math.Pow(2, 30);
            double bits = 8 * bytesReceived / elapsedSeconds;
            var transmissionSpeed = "";
            // Only the bit rate is shown with no decimals; every larger unit gets one decimal.
            if(bits < Kb) {
                transmissionSpeed = string.Format("{0:0} b/s", bits);
            } else if(Kb <= bits && bits < Mb) {
                transmissionSpeed = string.Format("{0:0.0} Kb/s", bits / Kb);
            } else if(Mb <= bits && bits < Gb) {
                transmissionSpeed = string.Format("{0:0.0} Mb/s", bits / Mb);
            } else {
                transmissionSpeed = string.Format("{0:0.0} Gb/s", bits / Gb);
            }
            return transmissionSpeed;
        }

        /// <summary>
        /// Each band shows only its two largest units and drops the rest. For example, 125 seconds
        /// gives 2 minutes and 5 seconds, and 3 hours 4 minutes 59 seconds shows no seconds.
        /// Anything under 2 seconds, including a negative span, is given in milliseconds.
        /// </summary>
        public static string FormatTimespan(TimeSpan ts, bool wholeSecondsOnly = false) {
            if(ts.TotalSeconds < 2) {
                return string.Format("{0:0}ms", ts.TotalMilliseconds);
            }

            if(ts.TotalSeconds < 60) {
                // ts.Seconds is the whole-second part of the span, so 12.9 seconds shows as 12
                // here. The fractional branch always uses the plural resource, for example "12.3"
                // followed by the plural word.
                if (wholeSecondsOnly) {
                    return string.Format("{0} {1}",
                        ts.Seconds, ts.Seconds == 1 ? TorroTec_Resources.Resources.Second :  TorroTec_Resources.Resources.Seconds);
                } else {
                    return string.Format("{0:0.0} {1}",
                        ts.TotalSeconds, TorroTec_Resources.Resources.Seconds);
                }
            }

            if(ts.TotalMinutes < 60) {
                return string.Format("{0} {1}, {2} {3}",
                    ts.Minutes, ts.Minutes == 1 ? TorroTec_Resources.Resources.Minute : TorroTec_Resources.Resources.Minutes,
                    ts.Seconds, ts.Seconds == 1 ? TorroTec_Resources.Resources.Second :  TorroTec_Resources.Resources.Seconds);
            }

            if(ts.TotalDays < 1) {
                return string.Format("{0} {1}, {2} {3}",
                    ts.Hours, ts.Hours == 1 ? TorroTec_Resources.Resources.Hour :  TorroTec_Resources.Resources.Hours,
                    ts.Minutes, ts.Minutes == 1 ? TorroTec_Resources.Resources.Minute : TorroTec_Resources.Resources.Minutes);
            }

            return string.Format("{0} {1}, {2} {3}",
                ts.Days, ts.Days == 1 ? TorroTec_Resources.Resources.Day : TorroTec_Resources.Resources.Days,
                ts.Hours, ts.Hours == 1 ? TorroTec_Resources.Resources.Hour : TorroTec_Resources.Resources.Hours);
        }

        /// <summary>
        /// Returns the build date stored in the resources, or DateTime.MinValue if it can't be read.
        /// </summary>
        public static DateTime GetBuildDate() {
            // An exact match on a four-digit year, slash, month, slash and day under the invariant
            // culture is needed. Anything else gives DateTime.MinValue.
            if(DateTime.TryParseExact(Properties.Resources.NonTranslatedResources.BuildDate, "yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture,
                System.Globalization.DateTimeStyles.None, out DateTime buildDate)) {
                return buildDate;
            }
            return DateTime.MinValue;
        }

        /// <summary>
        /// Given a product potency value, return a short form of the number.
        /// Values of 1000 or more are divided by 1000 and given in grams.
        /// </summary>
        public static string MakeShortPotency(ref string ThePotency) {
            // ThePotency is passed by ref but is only read here.
            decimal potency = 0;
            if(ThePotency.TryToInvariantDecimal(ref potency) == true) {
                if(potency == 0) {
                    return string.Empty;
                }
                // For example, 2500 becomes 2.5 and is returned as its invariant text followed by
                // "g".
                if(potency >= 1000) {
                    potency /= 1000;
                    return potency.ToInvariant() + "g";
                }
                // Values below 1000 are cut to their first three characters, not rounded. For
                // example, an invariant text of "125.5" gives "125".
                string shortPotency = potency.ToInvariant();
                return shortPotency.Length > 3 ? shortPotency.Substring(0, 3) : shortPotency;
            }
            return string.Empty;
        }

        /// <summary>
        /// Parse a string with a delimiter into an array of strings. Can treat quoted delimiters as literal
        /// </summary>
        public static void ParseDelimitedLine(string PARSELINE, string DELIMITER, bool CHECKQUOTES, ref int NumParseFields, ref string[] ParseField, int MAXFIELDS = 0,
            bool oneBasedArray = true) {

            // This list becomes ParseField. When oneBasedArray is set, slot 0 holds a null
            // placeholder so that field n sits at index n.
            List<string> parseFields = new List<string>();
            // Field 0 would be at index -1 for the traditional VB1.1 version
            if(oneBasedArray) {
                parseFields.Add(null);
            }

            // A null line, or a blank line that does not contain the delimiter, is not parsed. The
            // result is then zero fields: just the placeholder when one-based, or an empty array.
            if(PARSELINE is null == false && (!string.IsNullOrWhiteSpace(PARSELINE) || PARSELINE.Contains(DELIMITER))) {
                // Remove [char] 0 from PARSELINE (causes the parser to throw an error)
                PARSELINE = PARSELINE.Replace("\0", " ");
                // Replace new line characters with space
                PARSELINE = PARSELINE.Replace(Environment.NewLine, " ");
                // Only the platform newline and lone carriage returns are replaced. A lone line
                // feed can remain; the legacy parser ends the record at it, and the CsvHelper
                // routes read only one record.
                PARSELINE = PARSELINE.Replace("\r", " ");

                // The delimiter is checked only after the line passes the emptiness test, so an
                // unparsed line never raises these errors.
                if(string.IsNullOrEmpty(DELIMITER)) {
                    throw new ArgumentException("The delimiter must not be null or empty.", nameof(DELIMITER));
                }
                // A quote or a line ending as the delimiter would clash with the quote and record
                // handling of every route.
                if(DELIMITER == "\"" || DELIMITER == "\r" || DELIMITER == "\n" || DELIMITER == "\r\n") {
                    throw new ArgumentException("The delimiter conflicts with a quote, whitespace, or line ending.", nameof(DELIMITER));
                }
                // A blank separator, a byte order mark or unpaired surrogates use the historical VB parser.
                bool LEGACYPARSE = DELIMITER == " " ||
                    PARSELINE.StartsWith("\uFEFF", StringComparison.Ordinal) ||
                    ContainsUnpairedSurrogate(PARSELINE) || ContainsUnpairedSurrogate(DELIMITER);
                // A single ASCII character can be passed to CsvHelper as its separator.
                bool useNativeSeparator = DELIMITER.Length == 1 && DELIMITER[0] <= 127;

                // A delimiter longer than one character, or outside ASCII, leaves Separator null.
                // It is used only on the route below, where CsvSeparatorStream puts a
                // single-character replacement in its place. HasHeader is false so the only line
                // is read as data, and CHECKQUOTES picks between quote-aware and no-escape modes.
                CsvHelper.CsvReaderOptions config = new CsvHelper.CsvReaderOptions() {
                    Separator = useNativeSeparator ? (char?)DELIMITER[0] : null,
                    HasHeader = false,
                    SkipEmptyLines = false,
                    Mode = CHECKQUOTES ? CsvHelper.CsvMode.Rfc4180 : CsvHelper.CsvMode.NoEscape,
                    MalformedData = CsvHelper.CsvMalformedDataHandling.Recover,
                    MissingField = CsvHelper.CsvMissingFieldHandling.ReturnEmpty
                };

                // A delimiter such as "||" on the line "a||b" has no partial matches, and
                // character U+0001 is absent from both strings. That makes U+0001 the replacement,
                // and the line is read through the wrapping stream.
                if(!LEGACYPARSE && useNativeSeparator) {
                    using(CsvHelper.CsvReader csv = CsvHelper.CsvReader.FromText(PARSELINE, config)) {
                        AddDelimitedRecord(csv, parseFields);
                    }
                } else if(!LEGACYPARSE && TryGetSeparatorReplacement(PARSELINE, DELIMITER, out char separatorReplacement)) {
                    // The delimiter is replaced by an unused single character; CsvHelper still owns RFC-4180 quote state.
                    using(MemoryStream lineStream = new MemoryStream(Encoding.UTF8.GetBytes(PARSELINE)))
                    using(CsvSeparatorStream separatorStream = new CsvSeparatorStream(lineStream, DELIMITER, separatorReplacement, false))
                    using(CsvReader csv = CsvReader.Create(separatorStream, config, false)) {
                        AddDelimitedRecord(csv, parseFields);
                    }
                } else {
                    // Reached when LEGACYPARSE is set, or when no replacement character can be
                    // found for a longer delimiter.
                    ParseLegacyDelimitedRecord(PARSELINE, DELIMITER, CHECKQUOTES, parseFields);
                }

                // NP counts real fields, without the placeholder. Extra fields are dropped, not
                // joined onto the last field. For example, a one-based list with 5 fields and
                // MAXFIELDS 3 has a Count of 6. firstRemovedIndex is 4, so 2 entries are removed,
                // leaving the placeholder and 3 fields.
                int NP = parseFields.Count - (oneBasedArray ? 1 : 0);
                if(MAXFIELDS > 0 && NP > MAXFIELDS) {
                    int firstRemovedIndex = MAXFIELDS + (oneBasedArray ? 1 : 0);
                    parseFields.RemoveRange(firstRemovedIndex, parseFields.Count - firstRemovedIndex);
                }
            }

            NumParseFields = oneBasedArray ? parseFields.Count - 1 : parseFields.Count;
            ParseField = parseFields.ToArray();
        }

        /// <summary>
        /// Only the first record is read, and each field is trimmed of surrounding white space. If
        /// Read returns false, no fields are added.
        /// </summary>
        private static void AddDelimitedRecord(CsvHelper.CsvReader csv, List<string> values) {
            // Count is not set until the reader has enough content to read a complete record.
            if(csv.Read()) {
                for(int field = 0; field < csv.FieldCount; field++) {
                    values.Add(csv.GetString(field).Trim());
                }
            }
        }

        /// <summary>
        /// Picks the lowest ASCII character from U+0001 up to 127 that is not CR, LF, quote or
        /// backslash and does not occur in the line or the delimiter. If every candidate is used,
        /// it returns false and the caller falls back to the legacy parser.
        /// </summary>
        private static bool TryGetSeparatorReplacement(string line, string delimiter, out char replacement) {
            replacement = '\0';
            // A delimiter over 16 UTF-8 bytes, one containing a quote or line ending, or a line
            // with a partial match all make the method refuse a replacement.
            if(Encoding.UTF8.GetByteCount(delimiter) > 16 || delimiter.IndexOfAny(new[] { '"', '\r', '\n' }) >= 0 ||
                HasPartialDelimiterMatch(line, delimiter)) {
                // Long delimiters, quotes, line endings and partial matches can't be replaced safely.
                return false;
            }
            for(char candidate = '\u0001'; candidate <= 127; candidate++) {
                if(candidate != '\r' && candidate != '\n' && candidate != '"' && candidate != '\\' &&
                    line.IndexOf(candidate) < 0 && delimiter.IndexOf(candidate) < 0) {
                    replacement = candidate;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Full matches are stepped over whole, so they never overlap. A run that matches two or
        /// more characters but not the whole delimiter counts as partial, and so does a prefix that
        /// reaches the end of the line. For delimiter "ab": "xaby" is a full match, "xac" is not
        /// partial because only one character matched, and "xa" is partial because it runs into the
        /// end. A one-character delimiter can never match partially.
        /// </summary>
        private static bool HasPartialDelimiterMatch(string line, string delimiter) {
            for(int index = 0; index < line.Length; index++) {
                if(line[index] != delimiter[0]) {
                    continue;
                }
                int match = 1;
                for(; match < delimiter.Length && index + match < line.Length &&
                    line[index + match] == delimiter[match]; match++) {
                }
                if(match == delimiter.Length) {
                    index += match - 1;
                    continue;
                }
                if(match > 1 || index + match == line.Length) {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// A high surrogate must be followed directly by a low one, and the pair is skipped as a
        /// unit. A low surrogate found on its own is unpaired.
        /// </summary>
        private static bool ContainsUnpairedSurrogate(string value) {
            for(int index = 0; index < value.Length; index++) {
                if(char.IsHighSurrogate(value[index])) {
                    if(index + 1 == value.Length || !char.IsLowSurrogate(value[index + 1])) {
                        return true;
                    }
                    index++;
                } else if(char.IsLowSurrogate(value[index])) {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// A single pass tracks where the current field starts and how many quotes it holds.
        /// checkingStart records that the field opened with a quote, quoted that the scan is inside
        /// quotes, and malformedQuote that a quote was out of place. While quoted, the delimiter
        /// and line feed are ignored. A line feed outside quotes ends the record, and the rest of
        /// the line is discarded.
        /// </summary>
        private static void ParseLegacyDelimitedRecord(string line, string delimiter, bool checkQuotes, List<string> values) {
            int fieldStart = 0, quoteCount = 0;
            bool checkingStart = false, quoted = false, malformedQuote = false;
            char previous = '\0';
            int index = 0;

            while(index < line.Length) {
                char current = line[index];
                if(checkQuotes) {
                    bool atFieldStart = index == fieldStart;
                    if(atFieldStart) {
                        checkingStart = current == '"';
                    }
                    if(checkingStart) {
                        if(current == '"') {
                            quoteCount++;
                            // A quote after a closing quote is accepted only when the previous
                            // character was also a quote, as in a doubled quote. Any other quote
                            // marks the field as malformed, and from then on quoted stops
                            // toggling.
                            if(!quoted && !atFieldStart && previous != '"') {
                                malformedQuote = true;
                            } else if(!malformedQuote) {
                                quoted = !quoted;
                            }
                        }
                        if(quoted) {
                            previous = current;
                            index++;
                            continue;
                        }
                    } else if(current == '"') {
                        malformedQuote = true;
                    }
                }

                if(current == delimiter[0]) {
                    int match = 1;
                    for(; match < delimiter.Length && index + match < line.Length &&
                        line[index + match] == delimiter[match]; match++) {
                    }
                    if(match == delimiter.Length) {
                        // The field ends just before the delimiter. The last delimiter character
                        // becomes previous so that a quote right after it is read against it.
                        AddLegacyField(line, fieldStart, index - fieldStart, checkQuotes, malformedQuote, quoteCount, values);
                        previous = line[index + match - 1];
                        index += match;
                        fieldStart = index;
                        quoteCount = 0;
                        malformedQuote = false;
                        // A terminal delimiter is followed by an empty final field.
                        if(index == line.Length) {
                            values.Add(string.Empty);
                            return;
                        }
                    } else if(index + match == line.Length) {
                        AddLegacyField(line, fieldStart, line.Length - fieldStart - delimiter.Length,
                            checkQuotes, malformedQuote, quoteCount, values);
                        values.Add(string.Empty);
                        return;
                    } else {
                        // In a partial match, the matched characters stay in the field and
                        // scanning resumes after them.
                        previous = line[index + match - 1];
                        index += match;
                    }
                    continue;
                }
                if(current == '\n') {
                    AddLegacyField(line, fieldStart, index - fieldStart, checkQuotes, malformedQuote, quoteCount, values);
                    return;
                }
                previous = current;
                index++;
            }

            // A line ending in a complete delimiter has already added its empty final field and
            // returned. An empty remainder here adds nothing.
            if(fieldStart < line.Length) {
                AddLegacyField(line, fieldStart, line.Length - fieldStart, checkQuotes, malformedQuote, quoteCount, values);
            }
        }

        /// <summary>
        /// The field must not be negative in length, and an empty field is added as an empty
        /// string. With quote checking on, a quoted field must be at least two characters long and
        /// both start and end with a quote; a bad field or a misplaced quote throws. For example,
        /// "a""b" (four quotes) loses its outer quotes, and each quote then keeps the next
        /// character, which gives a"b. Trimming comes last, so spaces inside quotes are also
        /// removed.
        /// </summary>
        private static void AddLegacyField(string line, int start, int length, bool checkQuotes,
            bool badField, int quoteCount, List<string> values) {
            if(length < 0) {
                throw new InvalidDataException("A partial delimiter extends beyond the start of the field.");
            }
            if(length == 0) {
                values.Add(string.Empty);
                return;
            }
            string field = line.Substring(start, length);
            if(checkQuotes) {
                bool malformed = quoteCount > 0 && (length == 1 || field[0] != '"' || field[length - 1] != '"');
                if(badField || malformed) {
                    throw new InvalidDataException("A delimited field contains malformed quotes.");
                }
                if(quoteCount > 0) {
                    field = field.Substring(1, length - 2);
                    if(quoteCount > 2) {
                        StringBuilder unescaped = new StringBuilder(field.Length);
                        bool escaped = false;
                        foreach(char current in field) {
                            if(escaped) {
                                unescaped.Append(current);
                                escaped = false;
                            } else if(current == '"') {
                                escaped = true;
                            } else {
                                unescaped.Append(current);
                            }
                        }
                        field = unescaped.ToString();
                    }
                }
            }
            values.Add(field.Trim());
        }

        /// <summary>
        /// Look up the full text name for an organism given the code.  Needed when printing antibiograms
        /// matched using ORG_CODE where ORG_NAME is not available.
        /// </summary>
        /// <param name="orgCode">Three-letter organism or microorganism code for lookup</param>
        /// <param name="currentOrganismsTable">Organisms table to search - organisms list (orgs.dbf) or microorganism list (tsa.dbf)</param>
        /// <returns>The full name of the organism, or the original code if no name was found</returns>
        public static string LookupOrganismDescription(string orgCode, DataTable currentOrganismsTable) {
            // CodeLookup.MatchOrganism gets this instance by ref, and Name is read from it
            // afterwards. When no match is found, the caller gets the code it passed in.
            Organism foundOrganism = new Organism() { Code = orgCode };
            bool foundIt = CodeLookup.MatchOrganism(ref foundOrganism, currentOrganismsTable);
            return foundIt ? foundOrganism.Name : orgCode;
        }

        /// <summary>
        /// Format an organism name from TSA to ORGANISM form.
        /// </summary>
        public static string FormatOrganismName(string organismName) {
            // When the species after the genus is repeated after " ss. ", the redundant subspecies
            // is dropped. For example, "Genus alpha ss. alpha" becomes "Genus alpha". A name with
            // no species before " ss. ", such as "Genus ss. alpha", is kept as it is.
            if(organismName.Contains(" ss. ")) {
                int first_space = organismName.IndexOf(' ');
                int ssIndex = organismName.IndexOf(" ss. ");
                // This takes the text between the first space and the first " ss. ". When " ss. "
                // begins at the first space, the value is null, which never equals the text after
                // it.
                string genus = ssIndex > first_space ? organismName.Substring(first_space + 1, ssIndex - first_space - 1) : null;
                // Everything after the first " ss. " is compared. So "Genus alpha ss. alpha beta"
                // does not match and is returned unchanged.
                string secondGenus = organismName.Substring(ssIndex + " ss. ".Length);
                if(genus == secondGenus) {
                    return organismName.Substring(0, ssIndex);
                }
            }
            return organismName;
        }

        /// <summary>
        /// Translates the org type reporting heading for pseudo-organism codes.
        /// </summary>
        public static string GetOrganismTypeDescription(string organismTypeCode) {
            // A code with no match is returned as it came, null included. Null codes on either
            // side are compared as empty strings, and the first match in this order wins.
            string organismTypeDescription = organismTypeCode;
            string code = organismTypeCode ?? string.Empty;
            if(code == (OrganismTypeCodes.GramPositiveOrganisms.Code ?? string.Empty)) {
                // Gram-positive, gram-negative and other-organism headings come from localized
                // resources; the other headings use each code's own Text.
                organismTypeDescription = TorroTec_Resources.Resources.AerobicGramPositiveBacteria;
            } else if(code == (OrganismTypeCodes.GramNegativeOrganisms.Code ?? string.Empty)) {
                organismTypeDescription = TorroTec_Resources.Resources.AerobicGramNegativeBacteria;
            } else if(code == (OrganismTypeCodes.Anaerobes.Code ?? string.Empty)) {
                organismTypeDescription = OrganismTypeCodes.Anaerobes.Text;
            } else if(code == (OrganismTypeCodes.Mycobacteria.Code ?? string.Empty)) {
                organismTypeDescription = OrganismTypeCodes.Mycobacteria.Text;
            } else if(code == (OrganismTypeCodes.Fungi.Code ?? string.Empty)) {
                organismTypeDescription = OrganismTypeCodes.Fungi.Text;
            } else if(code == (OrganismTypeCodes.Insect.Code ?? string.Empty)) {
                organismTypeDescription = OrganismTypeCodes.Insect.Text;
            } else if(code == (OrganismTypeCodes.Parasites.Code ?? string.Empty)) {
                organismTypeDescription = OrganismTypeCodes.Parasites.Text;
            } else if(code == (OrganismTypeCodes.Virus.Code ?? string.Empty)) {
                organismTypeDescription = OrganismTypeCodes.Virus.Text;
            } else if(code == (OrganismTypeCodes.OtherBacteria.Code ?? string.Empty)) {
                organismTypeDescription = OrganismTypeCodes.OtherBacteria.Text;
            } else if(code == (OrganismTypeCodes.OtherOrganisms.Code ?? string.Empty)) {
                organismTypeDescription = TorroTec_Resources.Resources.OtherResults;
            }
            return organismTypeDescription;
        }

        /// <summary>
        /// Is TheDrugCodeComplete an antibiotic name column field (i.e., not a component drug)?
        /// e.g., AMP_ND10, AMP_NM, AMP_NE.  After the underscore it must end with a disk flag or MIC/E flag.
        /// </summary>
        public static bool IsAntibioticField(string TheDrugCodeComplete) {
            // The ABX_ check is case-sensitive, while the regex ignores case. The regex needs
            // exactly three word characters, an underscore and one word character. After that
            // comes either D followed by anything, or a single M or E to end the name. So "AMP_NM"
            // matches, while "AMPI_NM" and "AMP_NMX" do not.
            bool isAntibioticAssayColumn;
            if(TheDrugCodeComplete.StartsWith("ABX_")) {
                isAntibioticAssayColumn = false; // Specifically ignore full-scale ABX_#M, ABX_#E, and ABX_#DD fields
            } else {
                isAntibioticAssayColumn = s_antibioticFieldNameRegex.IsMatch(TheDrugCodeComplete);
            }
            return isAntibioticAssayColumn;
        }
    }
}
