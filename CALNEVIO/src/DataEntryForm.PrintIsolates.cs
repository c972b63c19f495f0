using System;
using System.Data;
using System.Data.SQLite;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class DataEntryForm
    {
        /// <summary>
        /// Prints isolate reports (twin of VB frmDataEntry.PrintIsolates). For the grid (currentIsolates false) the print
        /// options are asked first; isolates chosen by field values are read from the data file (a dBASE file through a SQLite copy). For the record on
        /// screen the reader holds that record. The reports are laid out by PrintReportsFromReader and sent to the printer
        /// chosen in the print dialog.
        /// </summary>
        private void PrintIsolates(bool currentIsolates, IDataReader reader)
        {
            if (!currentIsolates)
            {
                int printFormatOption = PrintFormatOption;
                int printIsolatesOption = PrintIsolatesOption;
                int printFieldNumber = PrintFieldNumber;
                bool cancel = true;
                var positions = DataFileFieldNumber;
                using (var frm = new PrintResultsConfiguration())
                {
                    frm.LoadForm(DataEntryFields, new[] { positions.PatientNumber, positions.LastName, positions.FirstName, positions.FullName, positions.Location,
                        positions.Department, positions.SpecimenNumber, positions.SpecimenDate, positions.Organism, positions.DateDataEntry },
                        positions.DateDataEntry, printFormatOption, printIsolatesOption, printFieldNumber);
                    FormHelper.ShowModalChild(this, frm);
                    frm.RetrieveFormOptions(ref printFormatOption, ref printIsolatesOption, ref printFieldNumber, ref cancel);
                }
                Refresh();
                if (cancel) return;
                PrintFormatOption = printFormatOption;
                PrintIsolatesOption = printIsolatesOption;
                PrintFieldNumber = printFieldNumber;
            }

            if (!currentIsolates && PrintIsolatesOption == 1)
            {
                string file = Globals.s_dataEntryFileInfo.FullPath;
                if (!Globals.s_dataEntryFileInfo.FileName.IsSQLite())
                {
                    // a dBASE data file is read through a SQLite copy of it (a session file, deleted when the program ends)
                    file = Globals.TemporaryFilesPath + Globals.SessionKey + "_PrintIsolates.sqlite";
                    dBASE_Library.ConvertToSQLite(Globals.s_dataEntryFileInfo.FullPath, file, false, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode));
                }
                using (var cn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(file)))
                {
                    cn.Open();
                    using (var cmd = SelectedIsolatesCommand(cn, Globals.s_criteria[1]))
                    using (var selected = cmd.ExecuteReader())
                    {
                        if (!selected.HasRows)
                        {
                            MessageBox.Show("There are no isolates to print.");
                            return;
                        }
                        SendReportsToPrinter(selected);
                    }
                }
            }
            else
            {
                SendReportsToPrinter(reader);
            }
        }

        /// <summary>
        /// The isolates whose field takes one of the criterion's values, or whose date falls in its range; values bound as parameters.
        /// </summary>
        internal static SQLiteCommand SelectedIsolatesCommand(SQLiteConnection cn, Criteria criterion)
        {
            var cmd = new SQLiteCommand(cn);
            string field = "[" + criterion.FieldName + "]";
            if (string.IsNullOrEmpty(criterion.TextValues))
            {
                cmd.CommandText = string.Format("SELECT * FROM [{0}] WHERE {1} BETWEEN @start AND @end", DatabaseHelper.IsolatesTableName, field);
                cmd.Parameters.AddWithValue("@start", criterion.StartDate.Date);
                cmd.Parameters.AddWithValue("@end", criterion.EndDate.Date);
            }
            else
            {
                string[] values = criterion.TextValues.Split('\t').Where(v => v.Length > 0).ToArray();
                cmd.CommandText = string.Format("SELECT * FROM [{0}] WHERE {1} IN ({2})", DatabaseHelper.IsolatesTableName, field,
                    string.Join(", ", values.Select((v, i) => "@v" + i)));
                for (int i = 0; i < values.Length; i++)
                    cmd.Parameters.AddWithValue("@v" + i, values[i]);
            }
            return cmd;
        }

        /// <summary>
        /// Lays the reports out and prints them on the printer chosen in the print dialog. With "Print to file", or with no
        /// printer installed (Mono then refuses the page settings and the printing), the pages are drawn as PNG pictures
        /// (200 dpi, A4 without a printer) into the file named in the save dialog: page 1 in that file, page n in name_n.png.
        /// </summary>
        private void SendReportsToPrinter(IDataReader reader)
        {
            using (var doc = new PrintDocument())
            using (var printDialog = new PrintDialog { UseEXDialog = false, Document = doc })
            {
                if (printDialog.ShowDialog() != DialogResult.OK) return;
                doc.PrinterSettings = printDialog.PrinterSettings;
                bool havePrinter = doc.PrinterSettings.IsValid;
                string file = null;
                if (doc.PrinterSettings.PrintToFile || !havePrinter)
                {
                    using (var saveDialog = new SaveFileDialog { Filter = "PNG (*.png)|*.png", FileName = "ClinicalReports.png", InitialDirectory = Globals.s_applicationDataPathCurrent })
                    {
                        if (saveDialog.ShowDialog() != DialogResult.OK) return;
                        file = saveDialog.FileName;
                    }
                }
                var bounds = havePrinter ? doc.DefaultPageSettings.Bounds : new Rectangle(0, 0, 827, 1169);
                var margins = havePrinter ? doc.DefaultPageSettings.Margins : new Margins();
                using (var font = new Font("Arial", 9))
                // Mono implements no PrinterSettings.CreateMeasurementGraphics: the text is measured on a bitmap, in pixels
                // (Mono measures text in pixels whatever the page unit)
                using (var bitmap = new Bitmap(1, 1))
                using (Graphics measurementGraphics = Graphics.FromImage(bitmap))
                {
                    measurementGraphics.PageUnit = GraphicsUnit.Pixel;
                    StringFormat stringFormat = StringFormat.GenericTypographic;
                    stringFormat.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces;
                    var printData = new PrintDataContainer(measurementGraphics, bounds, font, stringFormat,
                        margins.Top, margins.Bottom, margins.Left, margins.Left, Globals.s_clinicalReportFormat.LogoFile);
                    if (!PrintReportsFromReader(reader, printData)) return;
                    var helper = new PrintHelperXY(printData);
                    if (file == null)
                    {
                        doc.PrintPage += helper.Print_This_Page;
                        doc.Print();
                        return;
                    }
                    var marginBounds = Rectangle.FromLTRB(bounds.Left + margins.Left, bounds.Top + margins.Top, bounds.Right - margins.Right, bounds.Bottom - margins.Bottom);
                    PrintPageEventArgs page;
                    int pageNumber = 0;
                    do
                    {
                        pageNumber++;
                        using (var picture = new Bitmap(bounds.Width * 2, bounds.Height * 2))
                        {
                            picture.SetResolution(200, 200);
                            using (var graphics = Graphics.FromImage(picture))
                            {
                                graphics.Clear(Color.White);
                                graphics.ScaleTransform(2, 2); // hundredths of an inch, as on a printer
                                page = new PrintPageEventArgs(graphics, marginBounds, bounds, null);
                                helper.Print_This_Page(this, page);
                            }
                            picture.Save(pageNumber == 1 ? file : System.IO.Path.ChangeExtension(file, null) + "_" + pageNumber + ".png", System.Drawing.Imaging.ImageFormat.Png);
                        }
                    } while (page.HasMorePages);
                }
            }
        }
    }
}
