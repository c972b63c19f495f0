/*
 * Asks the user for an output file location and format through a Windows save dialog and returns
 * the choice through ref parameters. GetFileName copies the incoming values into locals, runs the
 * dialog on a separate single-threaded apartment thread and waits for it to end, then writes the
 * locals back only on confirmation. DefineFilter builds the filter list from the output type, and
 * getFormat maps the chosen filter position back to a format name, so both must keep their entries
 * in the same order.
 */
using System.IO;
using System.Threading;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    /// <summary>
    /// Shows a CALNEVIO-relevant file save/export Save dialog
    /// </summary>
    public class NewCALNEVIOFileDialog
    {
        /// <summary>
        /// Gets a file name for an out put file
        /// </summary>
        /// <param name="TheOutputFilePath">Folder of the output file, ending in a directory separator</param>
        /// <param name="TheOutputFileName">Name of the output file</param>
        /// <param name="TheOutputFileType">Kind of output, e.g. "GRAPH"</param>
        /// <param name="TheOutputFileFormat">Format chosen for the output file</param>
        /// <returns>True if the user confirmed the dialog</returns>
        public static bool GetFileName(ref string TheOutputFilePath, ref string TheOutputFileName, ref string TheOutputFileType, ref string TheOutputFileFormat)
        {
            // Locals are needed because a lambda cannot capture ref parameters. They carry the
            // values into the worker thread and the results back out.
            string tempOutputFileType = TheOutputFileType;
            string tempOutputFilePath = TheOutputFilePath;
            string tempOutputFileName = TheOutputFileName;
            string tempOutputFileFormat = TheOutputFileFormat;


            // Starts as Cancel, so closing the dialog any way other than OK leaves the caller's
            // values untouched and the method returns false.
            DialogResult fileDialogResult = DialogResult.Cancel;

            // The dialog needs a single-threaded apartment
            var thread = new Thread((ThreadStart)(() =>
            {
                using (var newSaveFileDialog = new SaveFileDialog())
                {
                    newSaveFileDialog.Filter = DefineFilter(tempOutputFileType);
                    newSaveFileDialog.Title = Resources.SaveAs;
                    newSaveFileDialog.InitialDirectory = tempOutputFilePath;
                    newSaveFileDialog.FileName = tempOutputFileName;

                    if (newSaveFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        fileDialogResult = DialogResult.OK;
                        var newFileInformation = new FileInfo(newSaveFileDialog.FileName);
                        // The separator is appended so the returned path keeps the
                        // trailing-separator form the caller passes in. For example, choosing
                        // C:\out\a.png yields C:\out\ and a.png.
                        tempOutputFilePath = newFileInformation.DirectoryName + Path.DirectorySeparatorChar;
                        tempOutputFileName = newFileInformation.Name;
                        // FilterIndex is one-based, while getFormat expects a zero-based position.
                        // Picking the third graph entry (EMF) therefore gives index 2.
                        tempOutputFileFormat = getFormat(tempOutputFileType, newSaveFileDialog.FilterIndex - 1);
                    }
                }
            }));

            // The apartment state must be set before Start. Join then blocks the caller until the
            // dialog closes, so the locals are final when they are read below.
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            thread.Join();


            if (fileDialogResult == DialogResult.OK)
            {
                TheOutputFileType = tempOutputFileType;
                TheOutputFilePath = tempOutputFilePath;
                TheOutputFileName = tempOutputFileName;
                TheOutputFileFormat = tempOutputFileFormat;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Builds the pipe-separated description|pattern pairs the dialog expects. "GRAPH" selects
        /// the five image types, and any other type, including null, selects the seven data types.
        /// </summary>
        private static string DefineFilter(string theOutputFileType)
        {
            string Filter;
            if (theOutputFileType == "GRAPH")
            {
                Filter = $"JPG {Resources.files}|*.jpg|BMP {Resources.files}|*.bmp" +
                         $"|EMF {Resources.files}|*.emf|GIF {Resources.files}|*.gif" +
                         $"|PNG {Resources.files}|*.png";
            }
            else
            {
                Filter = $"Excel {Resources.files} (*.xlsx)|*.xlsx";
                Filter += "|" + $"{Resources.TextFiles} (*.txt)|*.txt";
                Filter += "|" + $"{Resources.dBASEFiles} (*.dbf)|*.dbf";
                Filter += "|" + $"{Resources.dBASEFiles} (*.*)|*.*";
                Filter += "|" + $"{DataFileFormats.SaTScan} {Resources.files} (*.cas)|*.cas";
                Filter += "|" + $"{DataFileFormats.Text_CALNEVIO} {Resources.files} (*.txt)|*.txt";
                Filter += "|" + $"{DataFileFormats.DalmeRix} {Resources.files} (*.txt)|*.txt";
            }
            return Filter;
        }

        /// <summary>
        /// Maps a zero-based filter position to a format name, following the entry order of
        /// DefineFilter. A position with no matching case leaves the empty string.
        /// </summary>
        private static string getFormat(string theOutputFileType, int index)
        {
            string format = "";
            if (theOutputFileType == "GRAPH")
            {
                switch (index)
                {
                    case 0:
                        format = "JPG";
                        break;
                    case 1:
                        format = "BMP";
                        break;
                    case 2:
                        format = "EMF";
                        break;
                    case 3:
                        format = "GIF";
                        break;
                    case 4:
                        format = "PNG";
                        break;
                }

            }
            else
            {
                // Excel xlsx
                if (index == 0)
                {
                    format = DataFileFormats.Excel;
                }

                // TextFiles
                if (index == 1)
                {
                    format = DataFileFormats.Text;
                }

                // dBASEFiles DB*
                if (index == 2)
                {
                    format = DataFileFormats.dBASE;
                }


                // AllFiles
                if (index == 3)
                {
                    // Position 3 also yields the dBASE format, matching the dBASE label that
                    // DefineFilter gives the *.* entry.
                    format = DataFileFormats.dBASE;
                }

                // SaTScan
                if (index == 4)
                {
                    format = DataFileFormats.SaTScan;
                }


                // LocalAnalysis
                if (index == 5)
                {
                    format = DataFileFormats.Text_CALNEVIO;
                }

                // Ixrovio
                if (index == 6)
                {
                    format = DataFileFormats.DalmeRix;
                }
            }
            return format;
        }
    }
}
