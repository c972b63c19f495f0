/*
 * String helpers for: file-type checks by extension, delimited-text quoting and placeholder
 * encoding, DataView filter escaping, SQLite date parsing, SQL parameter names and date-format
 * expansion. Quote and Unquote follow the doubled-quote convention, and ToLine applies Quote with
 * the delimiter as the character that forces quoting. EncodeDoubleQuotes and DecodeDoubleQuotes
 * work as a pair: the first hides delimiters and quotes behind placeholders inside one pair of
 * quotes, and the second strips all quotes and restores them.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public static class String_Ext
    {
        private const string DelimiterPlaceholder = "$D$";
        private const string DoubleQuotePlaceholder = "$Q$";
        private const string AtSymbol = "@";

        /// <summary>
        /// Holds the file-name-invalid characters plus +, - and space, without duplicates. A
        /// character's index here is what ToParameterName substitutes for it.
        /// </summary>
        private static readonly string s_invalidParameterNameChars = new string(Path.GetInvalidFileNameChars()
            .Concat(Path.GetInvalidFileNameChars().Concat(new char[] { '+', '-', ' ' }))
            .Distinct()
            .ToArray());

        public static string NullSafeUpperInvariant(this string s)
        {
            return DatabaseHelper.NullSafeString(s).ToUpperInvariant();
        }

        public static string NullSafeLowerInvariant(this string s)
        {
            return DatabaseHelper.NullSafeString(s).ToLowerInvariant();
        }

        /// <summary>
        /// Extension matching ignores case, and null or empty names match no type.
        /// </summary>
        public static bool IsAccess(this string fileName)
        {
            return !string.IsNullOrEmpty(fileName)
                && (fileName.EndsWith(FileExtensions.Access, StringComparison.InvariantCultureIgnoreCase)
                    || fileName.EndsWith(FileExtensions.LegacyAccess, StringComparison.InvariantCultureIgnoreCase));
        }

        public static bool Is_dBASE(this string fileName)
        {
            return !string.IsNullOrEmpty(fileName)
                && fileName.EndsWith(FileExtensions.dBASE, StringComparison.InvariantCultureIgnoreCase);
        }

        public static bool IsSQLite(this string fileName)
        {
            return !string.IsNullOrEmpty(fileName)
                && fileName.EndsWith(FileExtensions.SQLite, StringComparison.InvariantCultureIgnoreCase);
        }

        public static bool IsText(this string fileName)
        {
            return !string.IsNullOrEmpty(fileName)
                && (fileName.EndsWith(FileExtensions.Text, StringComparison.InvariantCultureIgnoreCase)
                    || fileName.EndsWith(FileExtensions.CSV, StringComparison.InvariantCultureIgnoreCase));
        }

        public static string Truncate(this string str, int maxLength)
        {
            if (string.IsNullOrEmpty(str))
            {
                return string.Empty;
            }

            // A negative maxLength makes Substring throw.
            if (str.Length > maxLength)
            {
                return str.Substring(0, maxLength);
            }

            return str;
        }

        public static string TrimDirectorySeparator(this string str)
        {
            if (string.IsNullOrEmpty(str))
            {
                return string.Empty;
            }

            // Also trims whitespace and upper-cases, so the result suits comparisons, not display.
            // All trailing separators are removed.
            str = str.Trim().ToUpperInvariant();
            if (str.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                str = str.TrimEnd(Path.DirectorySeparatorChar);
            }

            return str;
        }

        public static string Quote(this string input, string disallowedCharacters = " ", bool quoteAllStrings = false, string quoteEscapeSequence = "\"\"")
        {
            if (!quoteAllStrings)
            {
                // Unless every string is quoted, input without a disallowed character or a quote
                // is returned as is, null and empty included.
                if (string.IsNullOrEmpty(input)
                    || (!input.Intersect(disallowedCharacters).Any() && !input.Contains("\"")))
                {
                    return input;
                }
            }

            if (input != null && input.Contains("\""))
            {
                input = input.Replace("\"", quoteEscapeSequence);
            }

            // For example, the text a "b" becomes "a ""b""". Null with quoteAllStrings gives two
            // quotes, since concatenating null adds nothing.
            if (quoteAllStrings || input.Intersect(disallowedCharacters).Any() || input.Contains("\""))
            {
                return "\"" + input + "\"";
            }

            return input;
        }

        public static string Unquote(this string input)
        {
            if (!string.IsNullOrEmpty(input) && input.Contains("\""))
            {
                // Outer quotes are stripped only when both are present and the string is longer
                // than one character; doubled inner quotes are then collapsed.
                if (input.StartsWith("\"") && input.EndsWith("\"") && input.Length != 1)
                {
                    input = input.Substring(1, input.Length - 2);
                }

                input = input.Replace("\"\"", "\"");
            }

            return input;
        }

        public static string ToLine(this IEnumerable<string> inputCollection, string delimiter, bool quoteAllStrings = false, string quoteEscapeSequence = "\"\"")
        {
            return string.Join(delimiter, inputCollection.Select(s => s.Quote(delimiter, quoteAllStrings, quoteEscapeSequence)));
        }

        public static string EncodeDoubleQuotes(this string rawString, char delimiter)
        {
            if (string.IsNullOrEmpty(rawString))
            {
                // Empty or null input encodes to a pair of quotes.
                return new string('"', 2);
            }

            // For example, a,b with ',' becomes "a$D$b". No raw delimiter or quote remains inside,
            // so splitting on the delimiter cannot cut the field.
            rawString = rawString.Replace(delimiter.ToString(), DelimiterPlaceholder).Replace("\"", DoubleQuotePlaceholder);
            rawString = string.Format("{0}{1}{0}", "\"", rawString);
            return rawString;
        }

        public static string DecodeDoubleQuotes(this string encodedString, char delimiter)
        {
            if (string.IsNullOrEmpty(encodedString))
            {
                return string.Empty;
            }

            // Removing every quote first drops the outer pair; the quotes that belong in the text
            // come back from the placeholder.
            return encodedString.Replace("\"", string.Empty)
                .Replace(DoubleQuotePlaceholder, "\"")
                .Replace(DelimiterPlaceholder, delimiter.ToString());
        }

        public static string EncodeCommaDelimited(this string rawString)
        {
            return rawString.EncodeDoubleQuotes(',');
        }

        public static string DecodeCommaDelimited(this string encodedString)
        {
            return encodedString.DecodeDoubleQuotes(',');
        }

        public static string EncodeTabDelimited(this string rawString)
        {
            return rawString.EncodeDoubleQuotes('\t');
        }

        public static string DecodeTabDelimited(this string encodedString)
        {
            return encodedString.DecodeDoubleQuotes('\t');
        }

        public static DateTime FromSQLiteDate(this string sqliteDateString)
        {
            if (string.IsNullOrEmpty(sqliteDateString))
            {
                return DateTime.MinValue;
            }

            // The text must match the pattern exactly, or FormatException is thrown. Empty input
            // gives MinValue, the same unset value that ConvertToDatabaseDate maps to DBNull.
            return DateTime.ParseExact(sqliteDateString, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
        }

        public static string EscapeRowFilterTerm(this string term)
        {
            // Escapes text for DataView RowFilter string literals and LIKE patterns: apostrophes
            // are doubled, and brackets and wildcards are wrapped in brackets, so 50% becomes
            // 50[%].
            return string.Concat(term.Select(c =>
            {
                switch (c)
                {
                    case '\'':
                        return "''";
                    case '[':
                        return "[[]";
                    case ']':
                        return "[]]";
                    case '*':
                        return "[*]";
                    case '%':
                        return "[%]";
                    default:
                        return c.ToString();
                }
            }));
        }

        public static string ToParameterName(this string fieldName)
        {
            if (string.IsNullOrWhiteSpace(fieldName))
            {
                throw new ArgumentException($"{Resources.InvalidEntry} '{fieldName}'");
            }

            fieldName = fieldName.Trim();
            // Each distinct invalid character is replaced everywhere by the decimal digits of its
            // index in s_invalidParameterNameChars; blank names throw.
            foreach (char invalidChar in fieldName.Intersect(s_invalidParameterNameChars))
            {
                fieldName = fieldName.Replace(invalidChar.ToString(), s_invalidParameterNameChars.IndexOf(invalidChar).ToInvariant());
            }

            return AtSymbol + fieldName;
        }

        public static string[] ExpandDateFormat(this string bacLinkDateFormat)
        {
            if (string.IsNullOrWhiteSpace(bacLinkDateFormat))
            {
                return Array.Empty<string>();
            }

            // Upper-case D and Y are lowered to the .NET day and year tokens.
            bacLinkDateFormat = bacLinkDateFormat.Replace("D", "d").Replace("Y", "y");
            List<string> formats = new List<string>();
            // A format with only single y tokens yields two candidates, so M/D/Y gives M/d/yy and
            // M/d/yyyy. A format with no y gives the same format twice.
            if (!bacLinkDateFormat.Contains("yyyy") && !bacLinkDateFormat.Contains("yy"))
            {
                formats.Add(bacLinkDateFormat.Replace("y", "yy"));
                formats.Add(bacLinkDateFormat.Replace("y", "yyyy"));
            }
            else
            {
                formats.Add(bacLinkDateFormat);
            }

            return formats.ToArray();
        }
    }
}
