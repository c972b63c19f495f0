using System;
using System.IO;
using System.IO.Compression;

namespace TorroTec {
    /// <summary>
    /// This class wraps .Net 4.5 ZipArchive class
    /// </summary>
    public class NetZipCompression {
        public static bool CreateFolderArchive(string inputFolder, string outputFolder, string archiveName) {
            string archivePath = $"{outputFolder}\\{archiveName}";
            Int64 numFiles = 0;

            // ZipArchiveMode.Create throws if the archive file already exists.
            using(var archive = ZipFile.Open(archivePath, ZipArchiveMode.Create)) {
                foreach(var file in Directory.EnumerateFiles(inputFolder, "*", SearchOption.AllDirectories)) {
                    numFiles++;
                    // Only the leading folder path is removed,
                    // and the backslashes around it are trimmed to leave a relative entry name.
                    string entryPath = file.Substring(inputFolder.Length).Trim(new char[1] { '\\' });
                    archive.CreateEntryFromFile(file, entryPath, CompressionLevel.Optimal);
                }
            }
            // An empty folder still creates an archive file, but the method reports false.
            return numFiles > 0 && File.Exists(archivePath) == true;
        }
    }
}
