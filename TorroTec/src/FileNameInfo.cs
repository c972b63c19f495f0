using System.IO;

/// <summary>
/// Provides a struct for saving information about a file and its path.
/// </summary>
namespace TorroTec
{
    public class FileNameInfo
    {
        public FileNameInfo(string FileName_ = "", string FilePath_ = "") {
            FilePath = FilePath_;
            FileName = FileName_;
        }

        /// <summary>
        /// For "C:\data\a.mdb" this stores FileName "a.mdb" and FilePath "C:\data\", so FullPath
        /// rebuilds the input.
        /// </summary>
        public FileNameInfo(string fullPath_)
        {
            FileName = Path.GetFileName(fullPath_);
            string p_ = Path.GetDirectoryName(fullPath_);
            char pathSeparator = Path.DirectorySeparatorChar;
            // A separator is always appended, so a bare file name gives FilePath of just the
            // separator character.
            FilePath = p_ + pathSeparator;
        }

        /// <summary>
        /// The path to the file. Directory name combined with directory separator.
        /// </summary>
        public string FilePath { get; private set; }

        /// <summary>
        /// The name of the file excluding the filepath.
        /// </summary>
        public string FileName { get; private set; }

        /// <summary>
        /// Combines the FileName and FilePath strings to provide full path to the file.
        /// </summary>
        public string FullPath => FilePath + FileName;
    }
}
