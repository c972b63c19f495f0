using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace TorroTec
{
    /// <summary>
    /// Character sets offered for text files (code lists, dictionaries, configuration files), grouped by
    /// the origin of the file: DOS (OEM code pages), Windows (ANSI code pages) or Unicode.
    /// </summary>
    public static class EncodingHelper
    {
        /// <summary>
        /// File origins as saved in the configuration.
        /// </summary>
        public static class FileTypes
        {
            public static string ASCII { get; private set; } = "ASCII";
            public static string ANSI { get; private set; } = "ANSI";
            public static string Unicode { get; private set; } = "UNICODE";
        }

        /// <summary>
        /// Countries (three-letter codes) whose files are usually in Big5 (code page 950).
        /// </summary>
        public static HashSet<string> Big5Countries { get; private set; } = new HashSet<string>() { "TWN", "HKG", "MAC" };

        /// <summary>
        /// Countries (three-letter codes) whose files are usually in simplified Chinese GBK (code page 936).
        /// </summary>
        public static HashSet<string> SimplifiedChineseCountries { get; private set; } = new HashSet<string>() { "CHN", "SGP" };

        private static readonly HashSet<int> s_dosCodePages = new HashSet<int>() { 437, 720, 737, 775, 850, 852, 855, 857, 858, 860, 861, 862, 863, 864, 865, 866, 869 };
        private static readonly HashSet<int> s_ansiCodePages = new HashSet<int>() { 874, 932, 936, 949, 950, 1250, 1251, 1252, 1253, 1254, 1255, 1256, 1257, 1258 };
        private static readonly HashSet<int> s_unicodeCodePages = new HashSet<int>() { 65001, 1200, 1201 };

        public static IEnumerable<EncodingInfo> DOS_Encodings => Encoding.GetEncodings().Where(e => s_dosCodePages.Contains(e.CodePage)).OrderBy(e => e.CodePage);

        public static IEnumerable<EncodingInfo> ANSI_Encodings => Encoding.GetEncodings().Where(e => s_ansiCodePages.Contains(e.CodePage)).OrderBy(e => e.CodePage);

        public static IEnumerable<EncodingInfo> Unicode_Encodings => Encoding.GetEncodings().Where(e => s_unicodeCodePages.Contains(e.CodePage)).OrderByDescending(e => e.CodePage == 65001);
    }
}
