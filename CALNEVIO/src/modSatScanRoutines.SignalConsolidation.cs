/*
 * Turns a run of overlapping daily SaTScan cluster signals into one consolidated event and decides
 * whether a new daily signal belongs to an existing event. IfCompatibleClusterSignal checks that
 * the time frames overlap. For space-time methods it also needs a shared location, after expanding
 * metalocations through s_metaLocations, and the same code suffix; when these match, it merges the
 * new signal's cluster codes into the aggregate passed by ref. AddConsolidatedSignal then writes
 * the event's listing rows and one summary row, both keyed by the shared counter
 * Globals.s_saTScanClusterCount, and returns the day span and the distinct observed case count
 * through its ref parameters.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    static partial class modSatScanRoutines
    {
        /// <summary>
        /// Metalocation definitions used to expand a bracketed location code into its member
        /// locations; every lookup skips the first element, and expansion is tried only when at
        /// least one more entry exists.
        /// </summary>
        static MetaLocationType[] s_metaLocations;

        //
        // A new cluster signal has been detected, we need to either add it to the collection of 
        // consolidated signals or create a new consolidated signal if the signal is a new event.
        //
        // The method updates the signal's time frame (date start - date end) as well as the number 
        // of cases and aggregates all the available cluster codes for that particular event.
        //
        private static void AddConsolidatedSignal(SQLiteConnection connection, SaTScanCluster theAggregateClustSignal, int theClusterCount, string theClusterListingRecordsetName, string theClusterListingRecordsetNameTemp, ref int theClusterNumOfDays, ref int theClusterTotalObserved, SaTScanCluster theFirstClustSignal, DateTime theFirstClustSignalDate, SaTScanCluster theLastClustSignal, int theNumDailySignals)
        {
            //
            // Insert this signal into the #ClusterListing# table, we are doing it manually because the values in
            // #ClusterListing# table are different from the daily ouput of #clustlistingrecordset#
            //
            string insertSQL = string.Format("INSERT INTO [{0}] SELECT DISTINCT @null AS [{1}], {2} FROM [{3}] WHERE [CLUSTNUM1] = @clustNum1",
                theClusterListingRecordsetName,
                DatabaseHelper.RowIndexColumnName,
                string.Join(", ", modAnalysisRoutines.ClusterListingFields.Skip(2).Select(f => string.Format("[{0}]", f.dbName))),
                theClusterListingRecordsetNameTemp);
            // The SELECT supplies a NULL for the row index column followed by every listing field
            // after the first two, and DISTINCT collapses identical rows so a case repeated across
            // daily signals is copied only once.
            using (var cmd = new SQLiteCommand(insertSQL, connection))
            {
                cmd.Parameters.AddWithValue("@null", DBNull.Value);
                // Only temp rows already tagged with the current consolidated event number are
                // copied, so the caller must set s_saTScanClusterCount and tag the rows before
                // calling.
                cmd.Parameters.AddWithValue("@clustNum1", Globals.s_saTScanClusterCount);
                cmd.ExecuteNonQuery();
            }

            // Get the agreggate cluster's total observed cases
            var distinctFields = modAnalysisRoutines.ClusterListingFields
                .Skip(2)
                .Where(f => f.dbName != "CLUSTNUM" && f.dbName != "CLUSTNUM1")
                .Select(f => string.Format("coalesce([{0}], '') AS [{0}]", f.dbName))
                .ToArray();
            // The count ignores both cluster number columns, so the same case reported under
            // several daily cluster numbers counts once; coalesce makes NULL and empty text
            // compare equal. For example, three daily signals listing the same four cases plus one
            // new case give 5.
            string selectObsSQL = string.Format("SELECT COUNT(1) FROM (SELECT DISTINCT {0} FROM [{1}] WHERE [CLUSTNUM1] = @clustNum1)",
                string.Join(", ", distinctFields), theClusterListingRecordsetNameTemp);
            using (var obsCmd = new SQLiteCommand(selectObsSQL, connection))
            {
                obsCmd.Parameters.AddWithValue("@clustNum1", Globals.s_saTScanClusterCount);
                // The count goes back to the caller through the ref parameter and is also stored
                // below as OBSTOTAL; NullSafeLong is given 0 as its fallback for an empty scalar.
                theClusterTotalObserved = Convert.ToInt32(DatabaseHelper.NullSafeLong(obsCmd.ExecuteScalar(), 0L));
            }

            // Make sure the temporary cluster listing table is defined in the session database
            SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, theClusterListingRecordsetNameTemp, modAnalysisRoutines.ClusterListingFields);

            //
            // Insert a record in the cluster alerts summary table with the details of the consolidated signal.
            //
            var fieldMap = new Dictionary<string, int>();
            // CreateInsertCommand fills fieldMap, and each AddParameterByName call below uses that
            // map to bind its value to the matching summary field.
            using (var cmdInsertClusterAlert = SQLite_Database.CreateInsertCommand(
                connection, modAnalysisRoutines.ClusterAlertsSummaryTableName, modAnalysisRoutines.ClusterAlertsSummaryFields, ref fieldMap))
            {
                // s_saTScanClusterCount->global, count variable of number of cluster signals to read during each iteration of the loop (consolidated signals)
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@REPORTNAME", fieldMap, theAggregateClustSignal.ReportName);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@MACRONAME", fieldMap, theAggregateClustSignal.MacroName);
                // CLUSTNUM1 is the consolidated event number shared with the listing rows copied
                // above, while CLUSTNUM holds the caller's cluster count.
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@CLUSTNUM1", fieldMap, Globals.s_saTScanClusterCount);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@CLUSTNUM", fieldMap, theClusterCount);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@ORGANISMS", fieldMap, theAggregateClustSignal.Organisms);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@ISOLATES", fieldMap, theAggregateClustSignal.Isolates);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@CLUSTCODE", fieldMap, theAggregateClustSignal.FirstClusterCode);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@CLUSTDESC", fieldMap, theAggregateClustSignal.AllClusterCodes);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@STARTDATE", fieldMap, theAggregateClustSignal.TimeFrameStart);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@ENDDATE", fieldMap, theAggregateClustSignal.TimeFrameEnd);
                // Stores the time frame as one text value: day, abbreviated month and four-digit
                // year for the start, then a colon, then the end in the same form.
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@CLUSTDATES", fieldMap,
                    String.Format("{0}:{1}",
                        theAggregateClustSignal.TimeFrameStart.ToInvarientString("d-MMM-yyyy"),
                        theAggregateClustSignal.TimeFrameEnd.ToInvarientString("d-MMM-yyyy")));
                // computing FIRST signal properties
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@DATEFIRST", fieldMap, theFirstClustSignalDate);
                // The FIRST fields describe the earliest daily signal of the event, and their date
                // is passed in separately from that signal.
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@OBSFIRST", fieldMap, theFirstClustSignal.ObservedCasesCluster);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@EXPFIRST", fieldMap, theFirstClustSignal.ExpectedCasesCluster);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@P_FIRST", fieldMap, theFirstClustSignal.pvalue);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@RI_FIRST", fieldMap, theFirstClustSignal.RecurrenceInterval);
                // DAYSFIRST is the whole-day gap from the event start to the first signal date. An
                // event starting on day 10 with its first signal on day 12 gives 2.
                // DateTime.MinValue marks a missing date and stores 0.
                if (theFirstClustSignalDate != DateTime.MinValue)
                    modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@DAYSFIRST", fieldMap, (int)DateAndTime.DateDiff(DateInterval.Day, theAggregateClustSignal.TimeFrameStart, theFirstClustSignalDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1));
                else
                    modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@DAYSFIRST", fieldMap, 0);

                // Cluster totals
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@OBSTOTAL", fieldMap, theClusterTotalObserved);

                // property of the worst case signal found for this event
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@OBSMAX", fieldMap, theAggregateClustSignal.ObservedCasesCluster);
                // The MAX, LOWEST and HIGHEST fields come from the aggregate signal, so the caller
                // must already have folded the extreme values of all daily signals into it.
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@EXPMAX", fieldMap, theAggregateClustSignal.ExpectedCasesCluster);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@P_LOWEST", fieldMap, theAggregateClustSignal.pvalue);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@RI_HIGHEST", fieldMap, theAggregateClustSignal.RecurrenceInterval);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@NUMLOCS", fieldMap, theAggregateClustSignal.NumberOfLocations);
                // The FINAL fields, along with the radius and coordinates below, come from the
                // last daily signal and not from the aggregate.
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@DATELAST", fieldMap, theLastClustSignal.TimeFrameEnd);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@OBSFINAL", fieldMap, theLastClustSignal.ObservedCasesCluster);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@EXPFINAL", fieldMap, theLastClustSignal.ExpectedCasesCluster);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@P_FINAL", fieldMap, theLastClustSignal.pvalue);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@RI_FINAL", fieldMap, theLastClustSignal.RecurrenceInterval);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@RADIUS", fieldMap, theLastClustSignal.Radius);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@COORDX", fieldMap, theLastClustSignal.CoordinatesX);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@COORDY", fieldMap, theLastClustSignal.CoordinatesY);

                // Get the number of days that a cluster signal may have run, counting both the
                // starting day and the ending day of the event.
                //
                // e.g. if we start on the 10th day of event-start and we ended the event on the 15th the 
                // total number of days will be 6
                //
                theClusterNumOfDays = theAggregateClustSignal.TimeFrameEnd.Subtract(theAggregateClustSignal.TimeFrameStart).Days + 1;
                // TimeSpan.Days keeps only whole days, so any time-of-day part of the two dates is
                // dropped before the inclusive +1 is added.
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@DAYSTOTAL", fieldMap, theClusterNumOfDays);
                modAnalysisRoutines.AddParameterByName(cmdInsertClusterAlert, "@NUMSIGNALS", fieldMap, theNumDailySignals);

                // Each call adds exactly one summary row, so calling twice for the same event
                // number would store it twice.
                cmdInsertClusterAlert.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Returns a Boolean value if the new signal is part of the same event that started with theAggregateSignal.
        /// This boolean value is used to determine is we're going to combine both events or we're going to treat
        /// them as separate events
        /// </summary>
        private static bool IfCompatibleClusterSignal(ref SaTScanCluster theAggregateSignal, SaTScanCluster theNewSignal)
        {
            // Set once the time frames overlap; the space-time branch returns its own location
            // result instead of this flag.
            bool theAggregateSignalResult = false;

            // Verify that the new signal's start or end date falls within the current aggregate signal's time frame
            if (theAggregateSignal.TimeFrameStart <= theNewSignal.TimeFrameEnd && theNewSignal.TimeFrameStart <= theAggregateSignal.TimeFrameEnd)
            {
                // The test is an inclusive interval overlap, so frames that touch on a single day
                // count. An aggregate spanning days 10 to 15 accepts a new signal spanning 15 to
                // 18 but rejects one spanning 16 to 18.
                theAggregateSignalResult = true;

                // For the Space-Time analysis method, we need to make sure that the two signals share the 
                // same location
                if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation ||
                    Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson ||
                    Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform ||
                    Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
                {
                    // Matching location(s) found, set to true
                    bool matchingLocationFound = false;
                    String[] expandedAggregateSignalLocations = { };
                    // A code that starts with "[" names a metalocation in the part before the
                    // first colon; when a matching definition exists, it is replaced by that
                    // definition's components after the first one.
                    if (theAggregateSignal.FirstClusterCode.StartsWith("[") && s_metaLocations.Skip(1).Count() > 0)
                    {
                        // Expand the metalocation
                        string[] tempValueArray = theAggregateSignal.FirstClusterCode.Split(':');
                        var metalocation = s_metaLocations.Skip(1).FirstOrDefault(thisMetaLoc => (thisMetaLoc.MetaLocation ?? "") == (tempValueArray[0] ?? ""));
                        // If the entry found has an empty MetaLocation, the bracketed prefix is
                        // kept as one literal location.
                        if (!String.IsNullOrEmpty(metalocation.MetaLocation))
                            expandedAggregateSignalLocations = metalocation.MetaLocationComponents.Skip(1).ToArray();
                        else
                            expandedAggregateSignalLocations = new[] { tempValueArray[0] };
                    }
                    else
                    {
                        // Not a metalocation
                        var locationCode = theAggregateSignal.FirstClusterCode.Split(':');
                        // A plain code contributes only its text before the first colon, or the
                        // whole code when it has no colon.
                        expandedAggregateSignalLocations = new[] { locationCode[0] };
                    }

                    // The new signal's code is expanded by exactly the same rules, so a
                    // metalocation can match a plain location that belongs to it.
                    String[] expandedNewSignalLocations = { };
                    if (theNewSignal.FirstClusterCode.StartsWith("[") && s_metaLocations.Skip(1).Count() > 0)
                    {
                        // Expand the metalocation
                        string[] tempValueArray = theNewSignal.FirstClusterCode.Split(':');
                        var metalocation = s_metaLocations.Skip(1).FirstOrDefault(thisMetaLoc => (thisMetaLoc.MetaLocation ?? "") == (tempValueArray[0] ?? ""));
                        if (!String.IsNullOrEmpty(metalocation.MetaLocation))
                            expandedNewSignalLocations = metalocation.MetaLocationComponents.Skip(1).ToArray();
                        else
                            expandedNewSignalLocations = new[] { tempValueArray[0] };
                    }
                    else
                    {
                        // Not a metalocation
                        var locationCode = theNewSignal.FirstClusterCode.Split(':');
                        expandedNewSignalLocations = new[] { locationCode[0] };
                    }

                    // Check for any overlap between aggregate and new signal locations
                    if (expandedAggregateSignalLocations.Any(aggLoc => expandedNewSignalLocations.Contains(aggLoc)))
                    {
                        // One shared location is enough; the two signals do not need identical
                        // location sets.
                        matchingLocationFound = true;
                    }

                    if (matchingLocationFound)
                    {
                        // The location prefix is blanked and the parts are rejoined, so
                        // "LOC1:AMP:R" becomes ":AMP:R", and a code without a colon gives an empty
                        // string.
                        string[] tempLocationCode = theAggregateSignal.FirstClusterCode.Split(':');
                        tempLocationCode[0] = string.Empty;
                        string theAggregateLocationCode = string.Empty;
                        if (tempLocationCode.Count() > 1)
                            theAggregateLocationCode = string.Join(Conversions.ToString(':'), tempLocationCode);

                        string[] tempNewLocationCode = theNewSignal.FirstClusterCode.Split(':');
                        tempNewLocationCode[0] = string.Empty;
                        string theNewLocationCode = string.Empty;
                        if (tempNewLocationCode.Count() > 1)
                            theNewLocationCode = string.Join(Conversions.ToString(':'), tempNewLocationCode);

                        // The suffixes are compared without regard to case, so "A:CIP" and
                        // "[M1]:cip" match once their locations overlap, and two codes without a
                        // suffix also match.
                        if ((theAggregateLocationCode.NullSafeUpperInvariant() ?? "") == (theNewLocationCode.NullSafeUpperInvariant() ?? ""))
                        {
                            // Aggregate clusters with the same antibiotic code into a single final cluster
                            List<string> aggregateClusterCodes = theAggregateSignal.AllClusterCodes.Split(',').ToList().Select(code => code.Trim()).ToList();
                            // Both code lists are split on commas and trimmed, and the new
                            // signal's codes not already present are appended in their original
                            // order; this duplicate check is case-sensitive.
                            List<string> currentClusterCodes = theNewSignal.AllClusterCodes.Split(',').ToList().Select(code => code.Trim()).ToList();
                            foreach (var currentClusterCode in currentClusterCodes)
                            {
                                if (!aggregateClusterCodes.Contains(currentClusterCode))
                                    aggregateClusterCodes.Add(currentClusterCode);
                            }
                            // The merged list is written back through the ref parameter and later
                            // stored as CLUSTDESC; codes are merged only on this space-time path.
                            theAggregateSignal.AllClusterCodes = String.Join(", ", aggregateClusterCodes);
                        }
                        else
                        {
                            // A shared location with a different suffix marks a separate event, so
                            // the aggregate's codes stay unchanged.
                            matchingLocationFound = false;
                        }
                    }

                    // For space-time methods, and for None, this decision replaces the plain
                    // overlap flag.
                    return matchingLocationFound;
                }
                else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalPoisson ||
                         Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalUniform ||
                         Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial)
                {
                    // Temporal methods have no spatial part, so the overlapping time frame alone
                    // decides, and the cluster code lists are not merged.
                    return theAggregateSignalResult;  // no need to make any more checks
                }
            }

            // Reached when the frames do not overlap, or when they overlap but the analysis method
            // is in neither list above.
            return false;
        }
    }
}
