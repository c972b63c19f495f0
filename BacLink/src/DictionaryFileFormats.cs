/*
 * Static identifier strings for dictionary file formats: tab- or comma-separated text, DBASE and
 * SQLite.
 */
namespace BacLink;

public class DictionaryFileFormats
{
    public DictionaryFileFormats()
    {
    }

    /// <summary>
    /// Private setters stop code outside this class from reassigning these values.
    /// </summary>
    public static string Text_Tab { get; private set; } = "TEXT-TAB";

    public static string Text_Comma { get; private set; } = "TEXT-COMMA";

    public static string DBASE { get; private set; } = "DBASE";

    public static string SQLite { get; private set; } = "SQLITE";
}
