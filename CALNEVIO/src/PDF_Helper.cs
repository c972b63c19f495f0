/*
 * Asks the user whether to open a produced PDF and, on Yes, opens it with the program Windows
 * associates with the file; returns true only when Yes was chosen.
 */
using System.Diagnostics;
using System.Windows.Forms;
using static TorroTec.DataFileFormats;
using static TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    public class PDF_Helper
    {
        /// <summary>
        /// Ask user if he wants to display PDF file.
        /// If yes, then start, (external) PDF viewer process
        /// </summary>
        /// <param name="fullFilePath">full file path of PDF file</param>
        public static bool AskOpenPDF(string fullFilePath)
        {
            string strMessage = DoYouWantToOpenTheFileNow + "\r\n\r\n" + fullFilePath;
            if (MessageBox.Show(strMessage, PDF, MessageBoxButtons.YesNo, MessageBoxIcon.Question, defaultButton: MessageBoxDefaultButton.Button1, options: MessageBoxOptions.DefaultDesktopOnly) == DialogResult.Yes)
            {
                // Any failure to start the viewer, such as a missing file, throws from here rather
                // than returning false.
                Process.Start(fullFilePath);
                return true;
            }
            return false;
        }
    }
}
