/*
 * Opens an export file for overwriting at the given prefix plus the name pattern filled with the
 * formatted delivery date, using a fixed code-page encoding and CRLF line endings.
 */
using System.IO;
using System.Text;
using TorroTec;

namespace CALNEVIO.GARRARIX {
    class Library {

        private static Encoding GARRARIX_OutputFileEncoding { get; set; } = Encoding.GetEncoding(28605);

        /// <summary>
        /// The prefix is joined by plain concatenation, so it must already end with a directory
        /// separator.
        /// </summary>
        public static StreamWriter OutputFileStreamGenerator(string outputFilePath, string fileNamePattern, System.DateTime plannedDeliveryDate)
            => new StreamWriter(Path.GetFullPath(outputFilePath + string.Format(fileNamePattern, plannedDeliveryDate.ToInvarientString(Constants.DateFormatString))), false, GARRARIX_OutputFileEncoding) {NewLine="\r\n" };
    }
}
