/*
 * Creates an empty Access database file by writing a template stored in the project's resources.
 */
using System.Buffers;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.IO.Compression;
using System.Windows.Forms;

namespace TorroTec
{
    public class LegacyDatabaseLibrary
    {
        

        /// <summary>
        /// Folder and name are joined directly, so filePath needs a trailing separator; an existing
        /// file is overwritten.
        /// </summary>
        public static void CreateAccessFile(string filePath, string fileName)
        {
            // https://www.microsoft.com/en-us/download/details.aspx?id=13255
            // https://www.microsoft.com/en-us/download/details.aspx?id=54920
            // https://www.microsoft.com/en-us/download/details.aspx?id=11350
            File.WriteAllBytes(path: filePath + fileName, bytes: Properties.Resources.NonTranslatedResources.EmptyAccessTemplate);
        }
    }
}
