using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// File checks of data entry before a dBASE data file is read.
    /// </summary>
    internal static class ModuleOWC
    {
        /// <summary>
        /// Whether the dBASE data file can be read: NoError when it is a dBASE table that can be opened for reading,
        /// Open when another program holds it, Invalid when it is missing or no dBASE table.
        /// </summary>
        public static dBASE_Library.dBASE_FileStatus CheckFileStatusReadOnly(string filePath)
        {
            DataField[] fields = new DataField[0];
            return dBASE_Library.IsValid_dBASE(filePath, ref fields);
        }
    }
}
