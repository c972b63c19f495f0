/*
 * Handles a print job's end: unless the job was cancelled, it beeps and shows a message box saying
 * the document has been sent to the printer.
 */
using System.Drawing.Printing;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public class PrintLibrary
    {
        public static void PrintCompleted_EventHandler(object s, PrintEventArgs e)
        {
            if (!e.Cancel)
            {

                System.Media.SystemSounds.Beep.Play();
                MessageBox.Show(TorroTec_Resources.Resources.YourDocumentHasBeenSentToThePrinter, TorroTec.Properties.Resources.NonTranslatedResources.CALNEVIO_SoftwareTitle);
            }
        }
    }
}
