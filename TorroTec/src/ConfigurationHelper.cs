using System.IO;
using System.Linq;
using System.Text;

namespace TorroTec
{
    /// <summary>
    /// Configuration files are "key = value" text files. Files written as UTF-8 carry the encoding line
    /// right after their header line; older files were written in the code page of the computer.
    /// </summary>
    public static class ConfigurationHelper
    {
        public static string UTF8EncodingPropertyName { get; private set; } = "Character encoding";

        public static string UTF8EncodingLine { get; private set; } = UTF8EncodingPropertyName + " = UTF-8";

        /// <summary>
        /// True for an existing file without the UTF-8 encoding line that holds characters outside
        /// 7-bit ASCII, i.e. text whose code page must be chosen before it can be read correctly.
        /// </summary>
        public static bool UpgradeRequired(string configFile)
        {
            if (!File.Exists(configFile))
            {
                return false;
            }
            byte[] bytes = File.ReadAllBytes(configFile);
            string asciiText = Encoding.ASCII.GetString(bytes);
            if (asciiText.IndexOf(UTF8EncodingPropertyName, System.StringComparison.OrdinalIgnoreCase) >= 0)
            {
                return false;
            }
            return bytes.Any(b => b > 127);
        }

        /// <summary>
        /// Rewrites the file as UTF-8, reading it with the given code page, and adds the encoding line
        /// after the header line (the first line when it is a [section] header).
        /// </summary>
        public static void UpgradeConfigurationFileToUTF8(string configFile, Encoding currentEncoding)
        {
            var lines = File.ReadAllLines(configFile, currentEncoding).ToList();
            int insertAt = lines.Count > 0 && lines[0].TrimStart().StartsWith("[") ? 1 : 0;
            lines.Insert(insertAt, UTF8EncodingLine);
            File.WriteAllLines(configFile, lines, new UTF8Encoding(true));
        }
    }
}
