/*
 * Writes an analysis table to a text file for the text-like export formats (TEXT, TEXT-CALNEVIO,
 * TEXT-PIPE, VECNA) and the SaTScan cases file.
 */
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    static partial class modDatabaseTools
    {
        /// <summary>
        /// SaTScan: the reader holds the grouped count query of SaveRecordsetToFile (any ORGANISM and
        /// location columns, then the isolate count, then the time variable); each row becomes the tab-
        /// separated line "location, count, date" that the SaTScan routines read back, with the location
        /// parts joined by ':' and formatted by FormatSaTScanLocation and the date written as yyyy/M/d.
        /// Other formats: a header line of field names (of field descriptions for TEXT), then one line
        /// per row with the fields of TheDatabaseFields (1-based), separated by '|' for TEXT-PIPE, by a
        /// comma for TEXT (the Word reports read it so) and by a tab otherwise. The fields are chosen
        /// by their export status (TheDatabaseFieldsOtherInfo, TheColumnHasData) as for the dBASE
        /// files; the values are written as the analysis stored them (dates as yyyy-MM-dd, numbers rounded to
        /// the decimal places of their field).
        /// </summary>
        public static void SaveRecordsetToTextFile(string TheOutputFilePath, string TheOutputFileName, DataField[] TheDatabaseFields,
            DataFieldOtherInfo[] TheDatabaseFieldsOtherInfo, bool[] TheColumnHasData, string TheSaTScanLocationVariable1,
            string TheSaTScanLocationVariable2, string TheSaTScanLocationVariable3, string TheSaTScanTimeVariable, string DatabaseFormat,
            SQLiteDataReader outputReader, bool EnforceCodeLists)
        {
            // A file output's later organisms (BeginAnalysis' iterations) add their rows to the file an earlier organism of
            // the run wrote: under its heading line and in its columns where the later table fits them, else under a heading of their
            // own. A later section of the same organism (a profile listing's summary) takes the place of its earlier one
            string file = TheOutputFilePath + TheOutputFileName;
            var earlier = modAnalysisRoutines.s_textFileOfRun;
            bool append = earlier.File == file, sameOrganism = append && earlier.Iteration == modAnalysisRoutines.m1_OrganismIterationNumber;
            long start = sameOrganism ? earlier.Start : append ? new FileInfo(file).Length : 0;
            var earlierColumns = sameOrganism ? earlier.Before : append ? earlier.Columns : null;
            if (sameOrganism) using (var stream = new FileStream(file, FileMode.Open)) stream.SetLength(start);
            using (var writer = new StreamWriter(file, append))
            {
                if (DatabaseFormat == DataFileFormats.SaTScan)
                {
                    int countColumn = outputReader.GetOrdinal(IsoCountField);
                    var locationVariables = Enumerable.Range(0, countColumn).Select(outputReader.GetName).ToList();
                    while (outputReader.Read())
                    {
                        string location = string.Join(":", Enumerable.Range(0, countColumn).Select(i => DatabaseHelper.NullSafeString(outputReader[i])));
                        string date = DatabaseHelper.NullSafeSQLiteDate(outputReader[TheSaTScanTimeVariable]).ToInvarientString("yyyy/M/d");
                        writer.WriteLine(string.Join("\t", modSatScanRoutines.FormatSaTScanLocation(location, locationVariables), System.Convert.ToString(outputReader[countColumn], System.Globalization.CultureInfo.InvariantCulture), date));
                    }
                    return;
                }

                string delimiter = DatabaseFormat == DataFileFormats.Text_Pipe ? "|" : DatabaseFormat == DataFileFormats.Text ? "," : "\t";
                if (Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotSameTestMethod || Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotDifferentTestMethod)
                {
                    WriteScatterplotPoints(writer, delimiter);
                    return;
                }
                // the export status decides the columns, as for the dBASE files: NO_EXPORT is left
                // out, EXPORTABLE only when its column holds data. Cluster alert and resistance profile
                // tables keep every column, in the places the Word reports read them (EPI_DQ_ReportLibrary:
                // a profile's MDR/XDR/PDR 11-13 and isolates 18, a cluster's p-value 18, counting from 1); an
                // isolate alert summary starts with its rule number, without the macro name
                var fields = new List<DataField>();
                var decimalPlaces = new Dictionary<string, int>();
                bool everyColumn = Globals.Analysis.Study == AnalysisStudyTypes.NosocomialListing || Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles || Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts;
                for (int i = 1; i <= Information.UBound(TheDatabaseFields, 1); i++)
                {
                    string exportStatus = TheDatabaseFieldsOtherInfo != null && i < TheDatabaseFieldsOtherInfo.Length ? TheDatabaseFieldsOtherInfo[i].ColumnExportStatus : null;
                    if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts && TheDatabaseFields[i].dbName == CommonFields.AnalysisOutput.MacroName) continue;
                    if (everyColumn || exportStatus != "NO_EXPORT" && (exportStatus != "EXPORTABLE" || TheColumnHasData[i]))
                    {
                        fields.Add(TheDatabaseFields[i]);
                        decimalPlaces[TheDatabaseFields[i].dbName] = TheDatabaseFieldsOtherInfo != null && i < TheDatabaseFieldsOtherInfo.Length ? TheDatabaseFieldsOtherInfo[i].DecimalPoint : 0;
                    }
                }
                // Vertical antimicrobial results (the export option): an isolate listing has one line per isolate and
                // antibiotic tested, the antibiotic and its result in two columns after the other fields
                var antibiotics = new List<DataField>();
                if (!Globals.s_analysisOptions.HorizontalAntimicrobialResults && Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing)
                {
                    antibiotics = fields.Where(field => field.dbType == FieldTypes.Antibiotic).ToList();
                    fields = fields.Except(antibiotics).ToList();
                }
                var headings = antibiotics.Count == 0 ? fields : fields.Concat(new[] { new DataField { dbName = "ANTIBIOTIC", Description = TorroTec.TorroTec_Resources.Resources.Antibiotic }, new DataField { dbName = "RESULT", Description = TorroTec.TorroTec_Resources.Resources.Results } });
                // the TEXT header holds the field descriptions (the report tables show them as
                // headings), a two-line heading such as "AMP\r%S" on one line. A later organism keeps the earlier heading and columns
                // when each of its fields stands there under its own description and its table holds them all (%RIS); a profile or
                // summary table, whose columns take their headings from each organism's data, may get a heading line of its own
                var readerNames = Enumerable.Range(0, outputReader.FieldCount).Select(outputReader.GetName).ToList();
                if (earlierColumns != null && fields.All(field => earlierColumns.Any(column => column.dbName == field.dbName && column.Description == field.Description)) && earlierColumns.All(column => readerNames.Contains(column.dbName))) fields = earlierColumns;
                else writer.WriteLine(DatabaseFormat == DataFileFormats.Text ? headings.Select(field => (field.Description ?? string.Empty).Replace("\r\n", " ").Replace('\r', ' ').Replace('\n', ' ')).ToLine(delimiter) : headings.Select(field => field.dbName).ToLine(delimiter));
                if (Globals.Analysis.OutputMode == OutputModes.File) modAnalysisRoutines.s_textFileOfRun = (file, modAnalysisRoutines.m1_OrganismIterationNumber, start, earlierColumns, fields);
                var fieldNames = fields.Select(field => field.dbName).ToList();
                // a number with decimal places in its field definition is written rounded to them, as the output screen shows it
                string Value(string name) => outputReader[name] is System.DateTime date ? date.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
                    : System.Convert.ToString(outputReader[name] is double number && decimalPlaces.TryGetValue(name, out int places) && places > 0 ? System.Math.Round(number, places, System.MidpointRounding.AwayFromZero) : outputReader[name], System.Globalization.CultureInfo.InvariantCulture);
                while (outputReader.Read())
                {
                    var values = fieldNames.Select(Value).ToList();
                    if (antibiotics.Count == 0)
                        writer.WriteLine(values.ToLine(delimiter));
                    foreach (DataField antibiotic in antibiotics)
                    {
                        string result = Value(antibiotic.dbName);
                        if (result != string.Empty)
                            writer.WriteLine(values.Concat(new[] { antibiotic.Description, result }).ToLine(delimiter));
                    }
                }
            }
        }

        /// <summary>
        /// A scatterplot's table holds only its totals; its points are the counts of the isolates at each
        /// pair of results (modAnalysisRoutines.ScatterplotPointCounts): one line per pair that has
        /// isolates, the x and y results (disk zones, MICs as the analysis groups them, or the
        /// interpretations) and the number of isolates, under the two antibiotics' codes.
        /// </summary>
        static void WriteScatterplotPoints(StreamWriter writer, string delimiter)
        {
            Drug xDrug = Globals.s_labDrugs[Globals.Analysis.XAxisAntibioticNum], yDrug = Globals.s_labDrugs[Globals.Analysis.YAxisAntibioticNum];
            // the result of a point: disk zones from 6 mm on, MICs on the analysis' list (L/G: at most/over),
            // interpretations R, I, S for disks and S, I, R for MICs (as ScattIn counts them)
            string Result(int point, Drug drug) => Globals.s_mic[(int)drug.TestMethod] == 0
                ? (Globals.Analysis.ScatterPlotQualitative ? "RIS".Substring(point - 1, 1) : (point + 5).ToString())
                : (Globals.Analysis.ScatterPlotQualitative ? "SIR".Substring(point - 1, 1) : Globals.s_micUsualValues[point].Trim().Replace("L", "<=").Replace("G", ">"));
            int[,] counts = modAnalysisRoutines.ScatterplotPointCounts;
            writer.WriteLine(new[] { xDrug.DrugCodeDisplay, yDrug.DrugCodeDisplay, TorroTec.TorroTec_Resources.Resources.NumberOfIsolates }.ToLine(delimiter));
            for (int x = 1; x <= Information.UBound(counts, 1); x++)
                for (int y = 1; y <= Information.UBound(counts, 2); y++)
                    if (counts[x, y] > 0)
                        writer.WriteLine(new[] { Result(x, xDrug), Result(y, yDrug), counts[x, y].ToString() }.ToLine(delimiter));
        }
    }
}
