/*
 * Runs 7za.exe from the application root to extract an archive, waits for it to finish, and
 * reports success when the exit code is 0.
 */
using System.Diagnostics;

namespace TorroTec
{
    public class SevenZipCompression
    {
        public static string BinaryName { get; private set; } = "7za.exe";

        public static bool Extract(string applicationRootPath, string archiveFullPath, string extractionLocation)
        {
            using (var process = new Process())
            {
                // x keeps folder paths and -aoa overwrites existing files; applicationRootPath is
                // joined directly, so it needs a trailing separator.
                process.StartInfo = new ProcessStartInfo(applicationRootPath + BinaryName, $"x -aoa \"{archiveFullPath}\" -o\"{extractionLocation}\"")
                {
                    UseShellExecute = false,
                    CreateNoWindow = true
                };
                process.Start();

                process.WaitForExit();

                return (process.ExitCode == 0);
            }
        }
    }
}
