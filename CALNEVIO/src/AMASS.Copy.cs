/*
 * Gives the default AMASS 3.1 folder, built by appending a subfolder to ApplicationPath with no
 * separator added, and the batch file name.
 */
using System.IO;
using System.Windows.Forms;
using static TorroTec.TorroTec_Resources.Resources;
using static TorroTec.DataFileFormats;

namespace CALNEVIO
{
    public class AMASS
    {
        public static string DefaultAMASS_3_1_Path {get{ return Path.GetFullPath($"{Globals.ApplicationPath}AMASS3.1\\"); } }
        public static string AMASS_BatchFileName { get; private set; } = "AMASS.bat";
    }
}
