/*
 * Scans an EARS-Net (v4) or CAESAR (v3) data file, as the EARS-Net export writes it (comma-separated,
 * one header line, one line per isolate and antibiotic), into the EARS-Net report: per pathogen
 * and antimicrobial agent the number of results and the share that is resistant, intermediate and
 * susceptible. The report is shown in the StandardReportOutput window, or written as a
 * tab-delimited text file when the output is a file.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic.FileIO;

namespace CALNEVIO
{
    internal static class modScanData
    {
        /// <summary>
        /// Scans the EARS-Net data file and fills the report.
        /// </summary>
        /// <param name="parentForm">The form the scan was started from.</param>
        /// <param name="reportOutput">The report window that shows the summary on screen.</param>
        /// <param name="dataFilePath">Folder of the EARS-Net data file.</param>
        /// <param name="dataFileName">Name of the EARS-Net data file.</param>
        /// <param name="outputMode">Screen, or File for a text report.</param>
        /// <param name="reportPath">Folder of the text report (File output).</param>
        /// <param name="reportFileName">Name of the text report (File output).</param>
        /// <remarks>The eight flags are passed by the callers as they are; this scan has no use for them.</remarks>
        internal static void ScanEARS_NetDataFile(ref Form parentForm, StandardReportOutput reportOutput, ref string dataFilePath, ref string dataFileName, ref OutputModes outputMode, ref string reportPath, ref string reportFileName,
            ref bool option1, ref bool option2, ref bool option3, ref bool option4, ref bool option5, ref bool option6, ref bool option7, ref bool option8)
        {
            DataTable summary = SummarizeEARS_NetDataFile(Path.Combine(dataFilePath ?? string.Empty, dataFileName ?? string.Empty));

            if (outputMode == OutputModes.File)
            {
                WriteTextReport(summary, Path.Combine(reportPath ?? string.Empty, reportFileName ?? string.Empty));
                return;
            }

            DataGridView grid = new DataGridView
            {
                Dock = DockStyle.Fill,
                ReadOnly = true,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells,
                DataSource = summary
            };
            reportOutput.Controls.Add(grid);
        }

        /// <summary>
        /// Counts the results of an EARS-Net data file per pathogen and antimicrobial agent.
        /// The agent column is AntimicrobialAgent (EARS-Net v4) or Antibiotic (CAESAR v3); the
        /// interpretation is the SIR column. Rows are sorted by pathogen, then agent.
        /// </summary>
        internal static DataTable SummarizeEARS_NetDataFile(string dataFile)
        {
            var counts = new SortedDictionary<(string pathogen, string agent), int[]>();

            using (TextFieldParser parser = new TextFieldParser(dataFile, Encoding.UTF8))
            {
                parser.TextFieldType = FieldType.Delimited;
                parser.SetDelimiters(",");
                parser.HasFieldsEnclosedInQuotes = true;

                string[] headers = parser.ReadFields() ?? Array.Empty<string>();
                int pathogenColumn = Array.FindIndex(headers, h => string.Equals(h, "Pathogen", StringComparison.OrdinalIgnoreCase));
                int agentColumn = Array.FindIndex(headers, h => string.Equals(h, "AntimicrobialAgent", StringComparison.OrdinalIgnoreCase) || string.Equals(h, "Antibiotic", StringComparison.OrdinalIgnoreCase));
                int sirColumn = Array.FindIndex(headers, h => string.Equals(h, "SIR", StringComparison.OrdinalIgnoreCase));

                while (!parser.EndOfData)
                {
                    string[] fields = parser.ReadFields();
                    if (fields == null) continue;

                    string Field(int column) => column >= 0 && column < fields.Length ? fields[column].Trim() : string.Empty;

                    var key = (Field(pathogenColumn), Field(agentColumn));
                    if (!counts.TryGetValue(key, out int[] tally))
                    {
                        // Number of results, then R, I and S.
                        tally = new int[4];
                        counts.Add(key, tally);
                    }

                    tally[0]++;
                    switch (Field(sirColumn).ToUpperInvariant())
                    {
                        case "R": tally[1]++; break;
                        case "I": tally[2]++; break;
                        case "S": tally[3]++; break;
                    }
                }
            }

            DataTable summary = new DataTable("EARS-Net");
            summary.Columns.Add("Pathogen", typeof(string));
            summary.Columns.Add("AntimicrobialAgent", typeof(string));
            summary.Columns.Add("Number", typeof(int));
            summary.Columns.Add("%R", typeof(decimal));
            summary.Columns.Add("%I", typeof(decimal));
            summary.Columns.Add("%S", typeof(decimal));

            foreach (var entry in counts)
            {
                int[] tally = entry.Value;
                summary.Rows.Add(entry.Key.pathogen, entry.Key.agent, tally[0], Percent(tally[1], tally[0]), Percent(tally[2], tally[0]), Percent(tally[3], tally[0]));
            }

            return summary;
        }

        private static decimal Percent(int part, int total) => total == 0 ? 0m : Math.Round(100m * part / total, 1);

        private static void WriteTextReport(DataTable summary, string reportFile)
        {
            using (StreamWriter writer = new StreamWriter(reportFile, false, Encoding.UTF8))
            {
                writer.WriteLine(string.Join("\t", summary.Columns.Cast<DataColumn>().Select(c => c.ColumnName)));
                foreach (DataRow row in summary.Rows)
                {
                    writer.WriteLine(string.Join("\t", row.ItemArray.Select(v => Convert.ToString(v, CultureInfo.InvariantCulture))));
                }
            }
        }
    }
}
