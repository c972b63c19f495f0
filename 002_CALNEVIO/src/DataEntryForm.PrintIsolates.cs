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
        /// options are asked first; isolates chosen by field values are read from the SQLite data file. For the record on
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
                if (!Globals.s_dataEntryFileInfo.FileName.IsSQLite())
                {
                    MessageBox.Show("There are no isolates to print.");
                    return;
                }
                using (var cn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.s_dataEntryFileInfo.FullPath)))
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

        private void SendReportsToPrinter(IDataReader reader)
        {
            using (var doc = new PrintDocument())
            using (var printDialog = new PrintDialog { UseEXDialog = false, Document = doc })
            {
                if (printDialog.ShowDialog() != DialogResult.OK) return;
                doc.PrinterSettings = printDialog.PrinterSettings;
                using (var font = new Font("Arial", 9))
                {
                    Graphics measurementGraphics = doc.PrinterSettings.CreateMeasurementGraphics();
                    measurementGraphics.PageUnit = GraphicsUnit.Inch;
                    StringFormat stringFormat = StringFormat.GenericTypographic;
                    stringFormat.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces;
                    var margins = doc.DefaultPageSettings.Margins;
                    var printData = new PrintDataContainer(measurementGraphics, (RectangleF)doc.DefaultPageSettings.Bounds, font, stringFormat,
                        margins.Top, margins.Bottom, margins.Left, margins.Left, Globals.s_clinicalReportFormat.LogoFile);
                    if (!PrintReportsFromReader(reader, printData)) return;
                    var helper = new PrintHelperXY(printData);
                    doc.PrintPage += helper.Print_This_Page;
                    doc.Print();
                }
            }
        }
    }
}
