/*
 * The cluster steps of FinishClusterAlerts that no file held: the control-chart methods (CUSUM
 * C1/C2/C3, moving average, EWMA) that write their signals into the cluster details table in one
 * step, the summary counts of a cluster's isolates, and the consolidation of the daily signals into
 * events (cluster listing and cluster summary tables) through IfCompatibleClusterSignal and
 * AddConsolidatedSignal. The isolates are the analysis listing (modDatabaseTools.GetIsolateRecordsetName);
 * an isolate belongs to a signal when its date (the column variable) lies in the signal's time frame
 * and its location (the row variables joined by ':', as SaTScan was given them) is one of the
 * signal's locations.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

using static CALNEVIO.modAnalysisRoutines;

namespace CALNEVIO
{
    internal static partial class modSatScanRoutines
    {
        /// <summary>Weight of the current day in the exponentially weighted moving average.</summary>
        private const double EwmaLambda = 0.4;

        /// <summary>
        /// The row variables that make a SaTScan location, in the order SaTScanCreateFilesAndRun
        /// uses them: -1 is the resistance profile, 0 no variable.
        /// </summary>
        private static List<string> ClusterLocationFields()
        {
            var fields = new List<string>();
            foreach (int rowVariable in new[] { m1_AnalysisSummaryRowVariable1, m1_AnalysisSummaryRowVariable2, m1_AnalysisSummaryRowVariable3 })
            {
                if (rowVariable == -1)
                    fields.Add(CommonFields.ResistanceProfiles.Profile);
                else if (rowVariable > 0)
                    fields.Add(Globals.s_labDataFields[rowVariable].dbName);
            }
            return fields;
        }

        /// <summary>The date field of the analysis (its column variable).</summary>
        private static string ClusterDateField() => Globals.s_labDataFields[m1_AnalysisSummaryColumnVariable].dbName;

        /// <summary>The location of an isolate: its row-variable values joined by ':', a blank profile read as susceptible.</summary>
        private static string IsolateLocation(DataRow isolate, List<string> locationFields)
        {
            return string.Join(SaTScanFieldSeparator.ToString(), locationFields.Select(field =>
            {
                string value = isolate.Table.Columns.Contains(field) ? DatabaseHelper.NullSafeString(isolate[field]).Trim() : string.Empty;
                if (value.Length == 0 && field == CommonFields.ResistanceProfiles.Profile) return SaTScanSusceptibleValue;
                return value;
            }));
        }

        /// <summary>
        /// The locations of a signal: its cluster code and the listed locations ("a, b" or "a, ..."),
        /// a metalocation expanded into its member locations.
        /// </summary>
        private static HashSet<string> SignalLocations(string clusterCode, string allLocations)
        {
            var codes = new HashSet<string>();
            foreach (string code in new[] { clusterCode }.Concat((allLocations ?? string.Empty).Split(',')).Select(c => (c ?? string.Empty).Trim()))
            {
                if (code.Length == 0 || code == "...") continue;
                string[] parts = code.Split(SaTScanFieldSeparator);
                var metalocation = s_metaLocations == null ? default : s_metaLocations.Skip(1).FirstOrDefault(m => (m.MetaLocation ?? "") == parts[0]);
                if (code.StartsWith("[") && !string.IsNullOrEmpty(metalocation.MetaLocation))
                {
                    foreach (string member in metalocation.MetaLocationComponents.Skip(1))
                    {
                        parts[0] = member;
                        codes.Add(string.Join(SaTScanFieldSeparator.ToString(), parts));
                    }
                }
                else
                {
                    codes.Add(code);
                }
            }
            return codes;
        }

        /// <summary>The isolates of a signal: dated within its time frame, at one of its locations (any location when it names none).</summary>
        private static List<DataRow> SignalIsolates(DataTable isolates, List<string> locationFields, string dateField, HashSet<string> locations, DateTime startDate, DateTime endDate)
        {
            return isolates.Rows.Cast<DataRow>().Where(isolate =>
            {
                if (!isolates.Columns.Contains(dateField)) return false;
                DateTime date = DatabaseHelper.NullSafeSQLiteDate(isolate[dateField]).Date;
                if (date < startDate.Date || date > endDate.Date) return false;
                return locations.Count == 0 || locationFields.Count == 0 || locations.Contains(IsolateLocation(isolate, locationFields));
            }).ToList();
        }

        private static DataTable ReadTable(SQLiteConnection connection, string tableName)
        {
            var table = new DataTable();
            using (var adapter = new SQLiteDataAdapter(string.Format("SELECT * FROM [{0}]", tableName), connection))
            {
                adapter.Fill(table);
            }
            return table;
        }

        private static object Column(DataRow row, string column) => row.Table.Columns.Contains(column) ? row[column] : DBNull.Value;

        /// <summary>
        /// The time frame of a signal or cluster row: StartDate/EndDate, or for the control-chart
        /// layout the ClustDates text ("d-MMM-yyyy" or "d-MMM-yyyy:d-MMM-yyyy").
        /// </summary>
        private static void RowTimeFrame(DataRow row, out DateTime startDate, out DateTime endDate)
        {
            startDate = DatabaseHelper.NullSafeSQLiteDate(Column(row, "STARTDATE"));
            endDate = DatabaseHelper.NullSafeSQLiteDate(Column(row, "ENDDATE"));
            if (startDate == DateTime.MinValue)
            {
                string[] dates = DatabaseHelper.NullSafeString(Column(row, "CLUSTDATES")).Split(':');
                DateTime.TryParseExact(dates[0], "d-MMM-yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, out startDate);
                if (!DateTime.TryParseExact(dates.Last(), "d-MMM-yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, out endDate)) endDate = startDate;
            }
            if (endDate == DateTime.MinValue) endDate = startDate;
        }

        /// <summary>
        /// Control-chart cluster detection on the daily counts of each location (row-variable code):
        /// CUSUM mild (C1, baseline the days just before), medium (C2, baseline lagged by two days),
        /// ultra (C3, the C2 excesses of three days), moving average and EWMA. Each day over the
        /// threshold (standard deviations above the baseline mean; 3 unless set, C3 over 2) is one
        /// signal row of the cluster details table.
        /// </summary>
        private static void CalculateCusumAndMovingAveragesNew(ref ClusterAnalysisMethod theMethod)
        {
            using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite)))
            {
                connection.Open();
                DataTable isolates = ReadTable(connection, modDatabaseTools.GetIsolateRecordsetName());
                List<string> locationFields = ClusterLocationFields();
                string dateField = ClusterDateField();
                if (!isolates.Columns.Contains(dateField)) return;

                // Daily counts per location
                var datedIsolates = isolates.Rows.Cast<DataRow>()
                    .Select(isolate => (location: IsolateLocation(isolate, locationFields), date: DatabaseHelper.NullSafeSQLiteDate(isolate[dateField]).Date))
                    .Where(isolate => isolate.date != DateTime.MinValue)
                    .ToList();
                if (datedIsolates.Count == 0) return;

                DateTime firstDate = datedIsolates.Min(i => i.date);
                int numDays = (int)(datedIsolates.Max(i => i.date) - firstDate).TotalDays + 1;
                int baselineDays = Globals.s_analysisClusterDetectionOptions.NumberOfBaselineDays > 0 ? Globals.s_analysisClusterDetectionOptions.NumberOfBaselineDays : 7;
                int lag = theMethod == ClusterAnalysisMethod.CusumMedium || theMethod == ClusterAnalysisMethod.CusumUltra ? 2 : 0;
                double threshold = Globals.s_analysisClusterDetectionOptions.ThresholdStandardDeviations > 0 ? Globals.s_analysisClusterDetectionOptions.ThresholdStandardDeviations : 3d;
                if (theMethod == ClusterAnalysisMethod.CusumUltra) threshold = 2d;

                var fieldMap = new Dictionary<string, int>();
                using (SQLiteCommand insertCommand = SQLite_Database.CreateInsertCommand(connection, ClusterAlertsDetailsTableName, ClusterAlertsDetailsFields, ref fieldMap))
                using (SQLiteTransaction transaction = connection.BeginTransaction())
                {
                    foreach (var location in datedIsolates.GroupBy(i => i.location).OrderBy(g => g.Key, StringComparer.Ordinal))
                    {
                        var counts = new double[numDays];
                        foreach (var isolate in location) counts[(int)(isolate.date - firstDate).TotalDays]++;

                        var cusum = new double[numDays];
                        double ewma = double.NaN;
                        for (int day = baselineDays + lag; day < numDays; day++)
                        {
                            if (Globals.CancelAnalysis) return;

                            double[] baseline = counts.Skip(day - lag - baselineDays).Take(baselineDays).ToArray();
                            double mean = baseline.Average();
                            double standardDeviation = baseline.Length > 1 ? Math.Sqrt(baseline.Sum(c => (c - mean) * (c - mean)) / (baseline.Length - 1)) : 0d;
                            double numStdDev = standardDeviation > 0 ? (counts[day] - mean) / standardDeviation : (counts[day] > mean ? double.PositiveInfinity : 0d);
                            cusum[day] = Math.Max(0d, numStdDev - 1d);
                            ewma = EwmaLambda * counts[day] + (1 - EwmaLambda) * (double.IsNaN(ewma) ? mean : ewma);

                            double statistic;
                            switch (theMethod)
                            {
                                case ClusterAnalysisMethod.CusumUltra:
                                    statistic = cusum[day] + cusum[day - 1] + cusum[day - 2];
                                    break;
                                case ClusterAnalysisMethod.ExponentialWeightedMovingAverage:
                                    double ewmaDeviation = standardDeviation * Math.Sqrt(EwmaLambda / (2 - EwmaLambda));
                                    statistic = ewmaDeviation > 0 ? (ewma - mean) / ewmaDeviation : (ewma > mean ? double.PositiveInfinity : 0d);
                                    break;
                                default:
                                    // C1, C2 and the moving average: standard deviations above the baseline mean
                                    statistic = numStdDev;
                                    break;
                            }

                            if (counts[day] == 0 || statistic <= threshold) continue;

                            DateTime signalDate = firstDate.AddDays(day);
                            SQLite_Database.ResetAllParameters(insertCommand);
                            AddParameterByName(insertCommand, "@REPORTNAME", fieldMap, Globals.Analysis.ReportName);
                            AddParameterByName(insertCommand, "@MACRONAME", fieldMap, Globals.Analysis.MacroName);
                            AddParameterByName(insertCommand, "@CLUSTCODE", fieldMap, location.Key);
                            AddParameterByName(insertCommand, "@CLUSTDESC", fieldMap, location.Key);
                            AddParameterByName(insertCommand, "@PER_TOTAL", fieldMap, counts[day].ToString(CultureInfo.InvariantCulture));
                            AddParameterByName(insertCommand, "@MEAN", fieldMap, mean.ToString("0.00", CultureInfo.InvariantCulture));
                            AddParameterByName(insertCommand, "@STDDEV", fieldMap, standardDeviation.ToString("0.00", CultureInfo.InvariantCulture));
                            AddParameterByName(insertCommand, "@NUMSTDDEV", fieldMap, numStdDev.ToString("0.00", CultureInfo.InvariantCulture));
                            if (theMethod == ClusterAnalysisMethod.ExponentialWeightedMovingAverage)
                                AddParameterByName(insertCommand, "@EWMA", fieldMap, ewma.ToString("0.00", CultureInfo.InvariantCulture));
                            else if (theMethod != ClusterAnalysisMethod.MovingAverage)
                                AddParameterByName(insertCommand, "@CUSUM", fieldMap, statistic.ToString("0.00", CultureInfo.InvariantCulture));
                            AddParameterByName(insertCommand, "@CLUSTDATES", fieldMap, signalDate.ToInvarientString("d-MMM-yyyy"));
                            insertCommand.ExecuteNonQuery();
                        }
                    }
                    transaction.Commit();
                }
            }
        }

        /// <summary>
        /// Adds to each row of a cluster table (the signals of the details table, or the events of
        /// the summary table) the number of its isolates per summary column: as the headings of
        /// these columns and AnalyzeTempFile's summary counts, COLUMN1 the interval (the analysis
        /// column time interval) of s_lowestDate (the data's first date rounded down: to 1 January
        /// for months and quarters), the next columns the intervals after it, COLUMN200 those
        /// beyond, COLUMN0 isolates without a date.
        /// </summary>
        private static void AddSummaryToClusters(SQLiteConnection connection, string theTableName)
        {
            DataTable clusters = ReadTable(connection, theTableName);
            if (!clusters.Columns.Contains("COLUMN1") || !clusters.Columns.Contains(DatabaseHelper.RowIndexColumnName)) return;

            DataTable isolates = ReadTable(connection, modDatabaseTools.GetIsolateRecordsetName());
            List<string> locationFields = ClusterLocationFields();
            string dateField = ClusterDateField();
            string interval = string.IsNullOrEmpty(Globals.Analysis.ClusterAlertsColumnTimeInterval) ? "d" : Globals.Analysis.ClusterAlertsColumnTimeInterval;
            int lastColumn = Enumerable.Range(0, 201).Last(i => clusters.Columns.Contains("COLUMN" + i));

            using (SQLiteTransaction transaction = connection.BeginTransaction())
            {
                foreach (DataRow cluster in clusters.Rows)
                {
                    RowTimeFrame(cluster, out DateTime startDate, out DateTime endDate);
                    HashSet<string> locations = SignalLocations(DatabaseHelper.NullSafeString(Column(cluster, "CLUSTCODE")), DatabaseHelper.NullSafeString(Column(cluster, "ALLLOCS")));

                    var columnCounts = new SortedDictionary<int, int>();
                    foreach (DataRow isolate in SignalIsolates(isolates, locationFields, dateField, locations, startDate, endDate))
                    {
                        DateTime date = DatabaseHelper.NullSafeSQLiteDate(isolate[dateField]);
                        int column = date == DateTime.MinValue ? 0 : (int)DateAndTime.DateDiff(interval, s_lowestDate, date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1;
                        if (column > lastColumn || column < 0) column = lastColumn;
                        columnCounts[column] = columnCounts.TryGetValue(column, out int count) ? count + 1 : 1;
                    }
                    if (columnCounts.Count == 0) continue;

                    string sql = string.Format("UPDATE [{0}] SET {1} WHERE [{2}] = @rowIndex", theTableName,
                        string.Join(", ", columnCounts.Keys.Select(c => string.Format("[COLUMN{0}] = @column{0}", c))), DatabaseHelper.RowIndexColumnName);
                    using (var command = new SQLiteCommand(sql, connection))
                    {
                        foreach (var columnCount in columnCounts) command.Parameters.AddWithValue("@column" + columnCount.Key, columnCount.Value);
                        command.Parameters.AddWithValue("@rowIndex", cluster[DatabaseHelper.RowIndexColumnName]);
                        command.ExecuteNonQuery();
                    }
                }
                transaction.Commit();
            }
        }

        /// <summary>
        /// Condenses the daily signals of the details table into events: in date order each signal
        /// joins the first event it is compatible with (IfCompatibleClusterSignal), which takes the
        /// widest time frame, the most observed and expected cases, the lowest p-value and the highest
        /// recurrence interval; otherwise it starts a new event. Each event is numbered from
        /// Globals.s_saTScanClusterCount, its isolates are written to the cluster listing and its
        /// summary row to the cluster summary table (AddConsolidatedSignal).
        /// </summary>
        /// <param name="isSummaryOutput">Geography by administrative area (GeoFileType 2); the consolidation is the same for it.</param>
        private static void ConsolidateClusterSignals(SQLiteConnection connection, string theClusterListingRecordsetName, string theClusterListingRecordsetNameTemp, bool isSummaryOutput, string theProfileListingRecordsetName)
        {
            // The cluster listing: the analysis listing with the report, macro and cluster numbers first.
            string listingName = theClusterListingRecordsetName;
            int unusedCount1 = 0;
            int unusedCount2 = 0;
            string unusedText = "";
            DateTime unusedStartDate = DateTime.MinValue;
            DateTime unusedEndDate = DateTime.MinValue;
            modReports.DefineOutputDataFields(ref listingName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref unusedCount1, ref m1_ProfileDrugsTotalCurrent, ref unusedCount2, ref unusedText, ref unusedStartDate, ref unusedEndDate, true);
            ClusterListingFields = m1_OutputFileFields;
            SQLite_Database.CreateSQLiteTableDef(connection, theClusterListingRecordsetName, ClusterListingFields);
            SQLite_Database.CreateSQLiteTableDef(connection, theClusterListingRecordsetNameTemp, ClusterListingFields);

            // The cluster summary table, one row per event.
            string summaryRoot = "ClusterAlertSummary";
            ClusterAlertsSummaryTableName = AdjustOutputRecordsetName(ref summaryRoot, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
            modReports.DefineOutputDataFields(ref ClusterAlertsSummaryTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref unusedCount1, ref m1_ProfileDrugsTotalCurrent, ref unusedCount2, ref unusedText, ref unusedStartDate, ref unusedEndDate, true);
            SQLite_Database.CreateSQLiteTableDef(connection, ClusterAlertsSummaryTableName, m1_OutputFileFields);
            ClusterAlertsSummaryFields = RemoveRowIndexField(m1_OutputFileFields);

            DataTable isolates = ReadTable(connection, theProfileListingRecordsetName);
            List<string> locationFields = ClusterLocationFields();
            string dateField = ClusterDateField();

            // The signals in date order
            var signals = new List<SaTScanCluster>();
            foreach (DataRow row in ReadTable(connection, ClusterAlertsDetailsTableName).Rows)
            {
                RowTimeFrame(row, out DateTime startDate, out DateTime endDate);
                signals.Add(new SaTScanCluster
                {
                    ReportName = DatabaseHelper.NullSafeString(Column(row, "REPORTNAME")),
                    MacroName = DatabaseHelper.NullSafeString(Column(row, "MACRONAME")),
                    Organisms = DatabaseHelper.NullSafeString(Column(row, "ORGANISMS")),
                    Isolates = DatabaseHelper.NullSafeString(Column(row, "ISOLATES")),
                    ClusterNum = Convert.ToInt32(DatabaseHelper.NullSafeLong(Column(row, "CLUSTNUM"), 0L)),
                    FirstClusterCode = DatabaseHelper.NullSafeString(Column(row, "CLUSTCODE")),
                    AllClusterCodes = row.Table.Columns.Contains("ALLLOCS") ? DatabaseHelper.NullSafeString(row["ALLLOCS"]) : DatabaseHelper.NullSafeString(Column(row, "CLUSTCODE")),
                    TimeFrameStart = startDate,
                    TimeFrameEnd = endDate,
                    NumberOfLocations = Convert.ToInt32(DatabaseHelper.NullSafeLong(Column(row, "NUMLOCS"), 1L)),
                    // The control-chart layout has no observed count but the period total of the signal day.
                    ObservedCasesCluster = row.Table.Columns.Contains("OBSCLUSTS") ? Convert.ToInt32(DatabaseHelper.NullSafeLong(row["OBSCLUSTS"], 0L)) : (int)Conversion.Val(DatabaseHelper.NullSafeString(Column(row, "PER_TOTAL"))),
                    ExpectedCasesCluster = (float)DatabaseHelper.NullSafeDouble(Column(row, "EXPCLUSTS")),
                    pvalue = DatabaseHelper.NullSafeDouble(Column(row, "PVALUE")),
                    RecurrenceInterval = DatabaseHelper.NullSafeDouble(Column(row, "REC_INTERV")),
                    Radius = DatabaseHelper.NullSafeDouble(Column(row, "RADIUS")),
                    CoordinatesX = DatabaseHelper.NullSafeDouble(Column(row, "COORDX")),
                    CoordinatesY = DatabaseHelper.NullSafeDouble(Column(row, "COORDY"))
                });
            }

            var events = new List<(SaTScanCluster aggregate, List<SaTScanCluster> signals)>();
            foreach (SaTScanCluster signal in signals.OrderBy(s => s.TimeFrameEnd).ThenBy(s => s.TimeFrameStart))
            {
                int eventIndex = -1;
                for (int e = 0; e < events.Count && eventIndex == -1; e++)
                {
                    SaTScanCluster aggregate = events[e].aggregate;
                    if (IfCompatibleClusterSignal(ref aggregate, signal))
                    {
                        eventIndex = e;
                        if (signal.TimeFrameStart < aggregate.TimeFrameStart) aggregate.TimeFrameStart = signal.TimeFrameStart;
                        if (signal.TimeFrameEnd > aggregate.TimeFrameEnd) aggregate.TimeFrameEnd = signal.TimeFrameEnd;
                        aggregate.ObservedCasesCluster = Math.Max(aggregate.ObservedCasesCluster, signal.ObservedCasesCluster);
                        aggregate.ExpectedCasesCluster = Math.Max(aggregate.ExpectedCasesCluster, signal.ExpectedCasesCluster);
                        aggregate.pvalue = Math.Min(aggregate.pvalue, signal.pvalue);
                        aggregate.RecurrenceInterval = Math.Max(aggregate.RecurrenceInterval, signal.RecurrenceInterval);
                        aggregate.NumberOfLocations = Math.Max(aggregate.NumberOfLocations, signal.NumberOfLocations);
                        events[e].signals.Add(signal);
                        events[e] = (aggregate, events[e].signals);
                    }
                }
                if (eventIndex == -1) events.Add((signal, new List<SaTScanCluster> { signal }));
            }

            var listingFields = RemoveRowIndexField(ClusterListingFields);
            int clusterCount = 0;
            foreach (var clusterEvent in events)
            {
                if (Globals.CancelAnalysis) return;

                clusterCount++;
                Globals.s_saTScanClusterCount++;

                // The isolates of each daily signal, tagged with the event and signal numbers
                var fieldMap = new Dictionary<string, int>();
                using (SQLiteCommand insertCommand = SQLite_Database.CreateInsertCommand(connection, theClusterListingRecordsetNameTemp, listingFields, ref fieldMap))
                {
                    foreach (SaTScanCluster signal in clusterEvent.signals)
                    {
                        HashSet<string> locations = SignalLocations(signal.FirstClusterCode, signal.AllClusterCodes);
                        foreach (DataRow isolate in SignalIsolates(isolates, locationFields, dateField, locations, signal.TimeFrameStart, signal.TimeFrameEnd))
                        {
                            SQLite_Database.ResetAllParameters(insertCommand);
                            foreach (DataField field in listingFields.Skip(1))
                            {
                                if (isolates.Columns.Contains(field.dbName))
                                    insertCommand.Parameters[fieldMap[field.dbName.ToParameterName()]].Value = isolate[field.dbName];
                            }
                            AddParameterByName(insertCommand, "@REPORTNAME", fieldMap, signal.ReportName);
                            AddParameterByName(insertCommand, "@MACRONAME", fieldMap, signal.MacroName);
                            AddParameterByName(insertCommand, "@CLUSTNUM1", fieldMap, Globals.s_saTScanClusterCount);
                            AddParameterByName(insertCommand, "@CLUSTNUM", fieldMap, signal.ClusterNum);
                            insertCommand.ExecuteNonQuery();
                        }
                    }
                }

                int numDays = 0;
                int totalObserved = 0;
                SaTScanCluster firstSignal = clusterEvent.signals.First();
                AddConsolidatedSignal(connection, clusterEvent.aggregate, clusterCount, theClusterListingRecordsetName, theClusterListingRecordsetNameTemp, ref numDays, ref totalObserved, firstSignal, firstSignal.TimeFrameEnd, clusterEvent.signals.Last(), clusterEvent.signals.Count);
            }
        }
    }
}
