/*
 * Shared constants for line-listing exports: code database file, delimiter, date format, fallback
 * codes, a field length, the age cap and its label, and an age pattern.
 */
namespace CALNEVIO.WelveTecExports;

using System.Text.RegularExpressions;

internal class Constants
{

    public const string WelveTec_CodeDatabase = "WHO-LineListings.sqlite";
    public const char Delimiter = ',';
    public const char Underscore = '_';
    public const string DateFormatString = "yyyy-MM-dd";

    public const string OtherCodeOneLetter = "O";
    public const string OtherCodeTwoLetters = "OT";
    public const string UnknownCode = "UNK";

    public enum FieldLengths
    {
        Twelve = 12
    }

    public const int MaximumGLASS_Age = 85;
    public const string MaximumAgeCategory = "85+";

    /// <summary>
    /// Matches only digits followed by one d, m or w in any case, so "28d" and "12M" match, while
    /// "85" and "2y" do not.
    /// </summary>
    public static readonly Regex NonYearAges = new("^\\d+(d|m|w)$", // For 28d, 12m, etc.
        RegexOptions.IgnoreCase | RegexOptions.Compiled
    );
}
