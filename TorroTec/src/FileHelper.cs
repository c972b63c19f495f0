/*
 * Tracks temporary files in a caller-owned dictionary keyed by path, whose value says whether the
 * file must survive until application shutdown, and deletes them on cleanup. It also writes files
 * by swapping in a temporary sibling while holding a cross-process lock on the target path. It
 * confirms and performs overwrites of existing output.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public class FileHelper
    {
        public FileHelper()
        {
            
        }

        public static void CleanUpTemporaryFiles(Dictionary<string, bool> g_TempFiles, string g_TemporaryFilesPath, bool applicationShutdown = false, string sessionKey = "")
        {
            // Iterates a copy because RemoveTempFile removes entries from g_TempFiles. Preserved
            // files are removed only at shutdown. A file that fails to delete throws before its
            // entry is removed, so it stays tracked for a later pass.
            foreach (KeyValuePair<string, bool> f in new Dictionary<string, bool>(g_TempFiles))
            {
                try
                {
                    if (applicationShutdown || !f.Value)
                        RemoveTempFile(fileName: f.Key, g_TempFiles: g_TempFiles, g_TemporaryFilesPath: g_TemporaryFilesPath);
                }
                catch (Exception)
                {
                }
            }
            // At shutdown, also deletes any file in the temporary folder whose name begins with
            // the session key, tracked or not.
            if (applicationShutdown && !string.IsNullOrWhiteSpace(sessionKey))
            {
                foreach (string f in Directory.GetFiles(g_TemporaryFilesPath, $"{sessionKey}*"))
                {
                    try
                    {
                        File.Delete(f);
                    }
                    catch (Exception)
                    {
                    }
                }
            }
        }

        public static void AddTempFile(string fileName, Dictionary<string, bool> g_TempFiles, string g_TemporaryFilesPath, 
            string nonTempDirectory = null, bool preserveUntilApplicationShutdown = false)
        {
            string tempFolder = g_TemporaryFilesPath;
            if (!string.IsNullOrWhiteSpace(nonTempDirectory))
                tempFolder = nonTempDirectory;

            // Plain concatenation, so the folder must end with a separator, and this key must
            // equal the path later given to RemoveTempFile. An already tracked path keeps its
            // original preserve flag.
            string useThisPath = $"{tempFolder}{fileName}";
            if (!g_TempFiles.ContainsKey(useThisPath))
            {
                g_TempFiles.Add(useThisPath, preserveUntilApplicationShutdown);
            }
        }

        public static void RemoveTempFile(string fileName, Dictionary<string, bool> g_TempFiles, string g_TemporaryFilesPath, bool useTempPath = false)
        {
            if (useTempPath)
                fileName = $"{g_TemporaryFilesPath}{fileName}";
            // Untracked paths are left alone, even if the file exists.
            if (g_TempFiles.ContainsKey(fileName))
            {
                if (File.Exists(fileName))
                {
                    File.Delete(fileName);
                }
                g_TempFiles.Remove(fileName);
            }
        }

        public static bool ConfirmReplace(string filePath, string fileName)
        {
            String getFilePath = DatabaseHelper.NullSafeString(filePath) + DatabaseHelper.NullSafeString(fileName);
            if (MessageBox.Show(Resources.Warning + Environment.NewLine + Environment.NewLine + getFilePath + Environment.NewLine + Environment.NewLine + Resources.TheFileAlreadyExists
                + Environment.NewLine + Resources.AreYouSureThatYouWantToReplaceTheFile, Resources.OverwriteTheFollowingOutputFiles, MessageBoxButtons.YesNo) == DialogResult.No)
            {
                return false;
            }
            return true;
        }

        public static void WriteFileUnderLock(string targetFilePath, Action<string> writeTemporaryFile)
        {
            // The temporary name sits in the target's folder, as File.Replace needs both files on
            // one volume; the GUID keeps concurrent writers from colliding.
            string temporaryFilePath = $"{targetFilePath}.{Guid.NewGuid().ToString("N")}.tmp";
            // Waits up to SharedFileTimeout on a mutex named from the normalized target path and
            // throws SharedResourceBusyException if it is still held. The finally block removes
            // the temporary file if the callback or the swap fails.
            using (SharedResourceLock.Acquire("file", SharedResourceLock.NormalizePath(targetFilePath),
                SharedResourceLock.SharedFileTimeout))
            {
                try
                {
                    writeTemporaryFile(temporaryFilePath);

                    if (File.Exists(targetFilePath))
                        File.Replace(temporaryFilePath, targetFilePath, null);
                    else
                        File.Move(temporaryFilePath, targetFilePath);
                }
                finally
                {
                    if (File.Exists(temporaryFilePath))
                        File.Delete(temporaryFilePath);
                }
            }
        }

        public static bool ReplaceFile(string filePath, string fileName, bool promptOverwrite)
        {
            try
            {
                String getFilePath = DatabaseHelper.NullSafeString(filePath) + DatabaseHelper.NullSafeString(fileName);
                if (promptOverwrite)
                {
                    if (!ConfirmReplace(filePath, fileName))
                        return false;
                }
                // File.Delete does not throw for a missing file, so true also covers there being
                // nothing to remove.
                File.Delete(getFilePath);
                return true;
            }
            catch (Exception ex)
            {
                if (promptOverwrite)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace);
                }
                return false;
            }
        }
    }
}
