/*
 * Holds the name of the AMASS batch file and builds the default AMASS 3.1 folder path, a subfolder
 * under Globals.ApplicationPath.
 */
using System.IO;

namespace CALNEVIO
{
    public class AMASS
    {
        /// <summary>
        /// The setter is private, so outside code can read this name but not change it.
        /// </summary>
        public static string AMASS_BatchFileName { get; private set; } = "AMASS.bat";

        public static string DefaultAMASS_3_1_Path
        {
            get
            {
                // Path.GetFullPath turns the joined string into an absolute path. No separator is
                // added between the two parts, so ApplicationPath must already end with one for
                // the subfolder name to join correctly.
                return Path.GetFullPath(string.Format("{0}AMASS3.1\\", Globals.ApplicationPath));
            }
        }
    }

}
