using System;
using System.Data.SQLite;
using System.IO;
using System.IO.Compression;
using System.Linq;

namespace TorroTec.DataManipulation
{
    /// <summary>
    /// Static helpers that write zip archives named with a millisecond local-time stamp, so
    /// repeated runs normally produce distinct file names.
    /// </summary>
    public static class Compression
    {
        /// <summary>
        /// Creates an archive of the single file specified in 'fileToCompress', and saves it to folder specified in 'archiveOutputDirectory'.
        /// The archive filenanme is {archiveName}_DateTime.Now() stamp.zip.
        /// </summary>
        /// <param name="fileToCompress">
        /// A file name, including a path (surrounded by quotes if there are embedded spaces)
        /// </param>
        /// <param name="archiveName">
        /// The output name of the archive (without the extension)
        /// </param>
        /// <param name="archiveOutputDirectory">
        /// The output directory for the archive
        /// </param>
        public static void CreateArchive(string fileToCompress, string archiveName, string archiveOutputDirectory)
        {
            // If no archive name was provided for the output, use the name of the file to compress
            if (string.IsNullOrWhiteSpace(archiveName))
            {
                archiveName = Path.GetFileNameWithoutExtension(fileToCompress);
            }

            // If no output directory is specified, use the same output directory as the file to compress
            if (string.IsNullOrEmpty(archiveOutputDirectory))
            {
                archiveOutputDirectory = Path.GetDirectoryName(fileToCompress);
            }

            // The stamp "yyyy-MM-dd_HH-mm-ss-fff" gives names like
            // "report_2024-01-31_14-05-09-123.zip", which sort chronologically as plain text.
            string zipArchive = $@"{archiveOutputDirectory}\{archiveName}_{DateTime.Now.ToString("yyyy-MM-dd_HH-mm-ss-fff")}.zip";

            // A zero timeout means a second writer targeting the same archive path fails at once
            // with OutputDestinationInUseException instead of waiting.
            using (SharedResourceLock.TryAcquireOrNull("destination", SharedResourceLock.NormalizePath(zipArchive), TimeSpan.Zero)
                   ?? throw new OutputDestinationInUseException(zipArchive))
            {
                Console.WriteLine($@"Creating zip archive: '{zipArchive}'");
                using (ZipArchive archive = ZipFile.Open(zipArchive, ZipArchiveMode.Create))
                {
                    // The entry is named archiveName with no extension, so the file inside the zip
                    // does not keep the source file's extension.
                    archive.CreateEntryFromFile(fileToCompress, archiveName, CompressionLevel.Optimal);
                }
            }
        }

        /// <summary>
        /// Creates a .zip archive that contains ALL subfolders and files from an input folder
        /// </summary>
        /// <param name="outputFolder">
        /// The folder where the .zip file will be saved (could be different from input folder)
        /// </param>
        public static void CreateFolderArchive(string inputFolder, string outputFolder, string archiveName = "")
        {
            string zipArchive;
            // Without a name, the folder archive falls back to the "CALNEVIO_Backup" prefix rather
            // than the input folder's name.
            if (string.IsNullOrEmpty(archiveName))
            {
                zipArchive = $@"{outputFolder}\CALNEVIO_Backup_{DateTime.Now.ToString("yyyy-MM-dd_HH-mm-ss-fff")}.zip";
            }
            else
            {
                zipArchive = $@"{outputFolder}\{archiveName}_{DateTime.Now.ToString("yyyy-MM-dd_HH-mm-ss-fff")}.zip";
            }

            Console.WriteLine($@"Creating folder archive: '{zipArchive}'");

            long includedFilesCount = 0;
            using (ZipArchive archive = ZipFile.Open(zipArchive, ZipArchiveMode.Create))
            {
                // AllDirectories walks every subfolder, so the whole tree is captured and empty
                // folders get no entry.
                foreach (string file in Directory.EnumerateFiles(inputFolder, "*", SearchOption.AllDirectories))
                {
                    includedFilesCount++;
                    // Create a relative path by removing the input path from output path
                    string relativePath = file.Replace(inputFolder, string.Empty).Trim('\\');

                    archive.CreateEntryFromFile(file, relativePath, CompressionLevel.Optimal);
                }
            }

            Console.WriteLine($@"Files included in archive: {includedFilesCount}");
        }
    }
}
