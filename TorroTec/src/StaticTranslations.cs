/*
 * Makes a culture's resource assembly available by keeping {root}{culture}\TorroTec.resources.dll
 * identical to the copy under Language\Static translations, comparing file hashes and copying
 * again when the target is missing or differs.
 */
using System;
using System.IO;

namespace TorroTec
{
    public class StaticTranslations
    {
        private const string ResourceDllFileName = "TorroTec.resources.dll";

        public static string DefaultCultureCode { get; private set; } = "en";

        /// <summary>
        /// applicationRootPath is joined with no separator, so it must end with a backslash. The
        /// default culture returns true without touching files; any exception, such as a missing
        /// template, returns false.
        /// </summary>
        public static bool EnableLanguage(string cultureCode, string applicationRootPath)
        {
            try
            {
                if (cultureCode != DefaultCultureCode)
                {
                    string targetDllPath = $@"{applicationRootPath}{cultureCode}\";
                    string targetDllFilePath = targetDllPath + ResourceDllFileName;
                    string templateFile = $@"{applicationRootPath}Language\Static translations\{cultureCode}\{ResourceDllFileName}";

                    if (!File.Exists(targetDllFilePath) || FileHashing.ComputeFileHash(targetDllFilePath) != FileHashing.ComputeFileHash(templateFile))
                    {
                        if (!Directory.Exists(targetDllPath))
                        {
                            Directory.CreateDirectory(targetDllPath);
                        }

                        // The template is copied to the temporary path FileHelper supplies rather
                        // than straight onto the target.
                        FileHelper.WriteFileUnderLock(targetDllFilePath, temporaryFile => File.Copy(templateFile, temporaryFile));
                    }
                }

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
