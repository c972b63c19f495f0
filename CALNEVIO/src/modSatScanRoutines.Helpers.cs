/*
 * Prepares SaTScan inputs, runs the analysis and turns its results into cluster-alert tables.
 * FinishClusterAlerts drives the flow. It re-reads the analysis temp file for SaTScan methods,
 * builds the cluster details table, and runs either SaTScan or the CUSUM/moving-average path. It
 * then condenses signals into listing and summary tables, checking Globals.CancelAnalysis between
 * steps. Location keys are colon-joined field values: DetermineSaTScanLocationWithUnitMapping
 * applies ward renamings, FormatSaTScanLocation makes them SaTScan-safe, and
 * ReverseSaTScanLocationFormatting undoes the blank and space substitutions. Much of the state
 * moves through Globals and the m1_ fields rather than through parameters.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

using static CALNEVIO.modAnalysisRoutines;

namespace CALNEVIO
{
    internal static partial class modSatScanRoutines
    {
        // SaTScanBlank, SaTScanSpaceReplacement and SaTScanSusceptibleValue are declared in modSatScanRoutines.Constants.cs

        public static void GenerateAlternateParameterFileForTemporalPoisson()
        {
            // Open the old temp file (note, it was just called, it exists).
            using (var saTScanParameterStreamReader = new StreamReader(Globals.TemporaryFilesPath + Globals.TempFileSaTScanParameterFile))
            {
                // Open a new temp file for the alternates
                using (var saTScanParameterStreamWriter = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileSaTScanParameterFile_AlternateTemporaryVersion))
                {
                    // ReadAll lines.
                    while (!saTScanParameterStreamReader.EndOfStream)
                    {
                        // Lines are copied in order, one for one, so every setting except the four
                        // keys below reaches the alternate file unchanged; a matching line is
                        // replaced whole, whatever value it held.
                        string thisLine = saTScanParameterStreamReader.ReadLine();
                        // The match is on the key prefix including "=", so a key that merely
                        // begins with the same letters but has a different name is not affected.
                        if (thisLine.StartsWith("AnalysisType="))
                        {
                            thisLine = "AnalysisType=6";
                        }
                        else if (thisLine.StartsWith("SpatialAdjustmentType="))
                        {
                            thisLine = "SpatialAdjustmentType=0";
                        }
                        else if (thisLine.StartsWith("GeographicalCoordinatesCheckType="))
                        {
                            thisLine = "GeographicalCoordinatesCheckType=0";
                        }
                        else if (thisLine.StartsWith("UseDistanceFromCenterOption="))
                        {
                            thisLine = "UseDistanceFromCenterOption=n";
                        }

                        // Every line is written, replaced or not, so the alternate file has the
                        // same line count and order as the source parameter file.
                        saTScanParameterStreamWriter.WriteLine(thisLine);
                    }
                }
            }
        }

        /// <summary>
        /// Copies the SaTScan parameter temp file into the alternate temp file line by line,
        /// overriding AnalysisType, SpatialAdjustmentType, GeographicalCoordinatesCheckType and
        /// UseDistanceFromCenterOption with fixed values. The source file must already exist, or
        /// the StreamReader constructor throws. The alternate file is overwritten, not appended to.
        /// </summary>
        public static void GenerateAlternateParameterFileForTemporalUniform()
        {
            // Open the old temp file (note, it was just called, it exists).
            using (var saTScanParameterStreamReader = new StreamReader(Globals.TemporaryFilesPath + Globals.TempFileSaTScanParameterFile))
            {
                // Open a new temp file for the alternates
                using (var saTScanParameterStreamWriter = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileSaTScanParameterFile_AlternateTemporaryVersion))
                {
                    // ReadAll lines.
                    while (!saTScanParameterStreamReader.EndOfStream)
                    {
                        string thisLine = saTScanParameterStreamReader.ReadLine();
                        if (thisLine.StartsWith("AnalysisType="))
                        {
                            thisLine = "AnalysisType=6";
                        }
                        else if (thisLine.StartsWith("SpatialAdjustmentType="))
                        {
                            thisLine = "SpatialAdjustmentType=0";
                        }
                        else if (thisLine.StartsWith("GeographicalCoordinatesCheckType="))
                        {
                            thisLine = "GeographicalCoordinatesCheckType=0";
                        }
                        else if (thisLine.StartsWith("UseDistanceFromCenterOption="))
                        {
                            thisLine = "UseDistanceFromCenterOption=n";
                        }

                        saTScanParameterStreamWriter.WriteLine(thisLine);
                    }
                }
            }
        }

        /// <summary>
        /// Runs the second half of a cluster-alert analysis and returns true only when the details
        /// table ends up with at least one row. A cancellation check after a step, an empty details
        /// table or a caught exception all return false. In the exception case,
        /// SystemErrorHandler's cancel choice is copied into Globals.s_userRequestedCancellation.
        /// The details table name and field list are written to shared fields, so later routines
        /// read the tables built here.
        /// </summary>
        public static bool FinishClusterAlerts(SQLiteConnection connection)
        {
            try
            {
                string ClusterAlertsListingTableName = string.Empty;
                string ClusterAlertsListingTableNameTemp = string.Empty;
                string ProfileListingTableName = string.Empty;
                SaTScanCluster[] theClusters = Array.Empty<SaTScanCluster>();
                SaTScanSignal[] theClusters_Signals = Array.Empty<SaTScanSignal>();

                // SpatialMultinomial is left out of this list, so it skips the temp-file re-read
                // but, unlike the non-SaTScan methods, still goes through SaTScanCreateFilesAndRun
                // below.
                if (m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.SpaceTimePermutation ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.SpaceTimePoisson ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.TemporalPoisson ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.SpaceTimeUniform ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.TemporalUniform ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.TemporalMultinomial ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.SpaceTimeMultinomial)
                {
                    // The flag is raised only for the duration of AnalyzeTempFile, so that routine
                    // can tell it is being called from this second pass; it is cleared right
                    // after.
                    m1_AnalyzingPartTwo = true;
                    AnalyzeTempFile();
                    m1_AnalyzingPartTwo = false;
                }

                if (m1_ClusterAlertsNeedsProfiles)
                {
                    // Profiles are summarised before the details table is defined, so
                    // profile-related counts such as m1_ProfileDrugsTotalCurrent can be filled in
                    // for DefineOutputDataFields.
                    ResistanceProfileRoutines.ResistanceProfileSummary(connection);
                }

                // Check if the user has cancel the analysis
                if (Globals.CancelAnalysis)
                {
                    return false;
                }

                string ClusterAlertsDetailsTableNameRoot = "ClusterAlertDetails";
                // The table name is the root adjusted with the file and organism iteration
                // numbers, so repeated iterations in one session write to separate tables.
                ClusterAlertsDetailsTableName = AdjustOutputRecordsetName(ref ClusterAlertsDetailsTableNameRoot, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                int unusedCount1 = 0;
                int unusedCount2 = 0;
                string unusedText = "";
                DateTime unusedStartDate = DateTime.Parse("0001-01-01");
                DateTime unusedEndDate = DateTime.Parse("0001-01-01");
                // Only the details-table fields, the lab data fields, the column headings and
                // m1_ProfileDrugsTotalCurrent matter to this caller. The throwaway count, text and
                // date locals exist only because every parameter is passed by ref.
                modReports.DefineOutputDataFields(ref ClusterAlertsDetailsTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref unusedCount1, ref m1_ProfileDrugsTotalCurrent, ref unusedCount2, ref unusedText, ref unusedStartDate, ref unusedEndDate, true);
                // Create the "Details" Table.
                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, ClusterAlertsDetailsTableName, m1_OutputFileFields);

                // Update Field List to remove the "RowIndex" field.
                ClusterAlertsDetailsFields = RemoveRowIndexField(m1_OutputFileFields);

                // Check if the user has cancel the analysis
                if (Globals.CancelAnalysis)
                {
                    return false;
                }

                // A GeoFileType of 2 marks summary output; the flag and the renaming map are
                // passed by ref so SaTScanCreateFilesAndRun can change them before they reach
                // ConsolidateClusterSignals.
                int locationSelectionType = Globals.s_analysisClusterDetectionOptions.GeoFileType;
                bool isSummaryOutput = locationSelectionType == 2;
                var unitRenaming = new Dictionary<string, Dictionary<string, HashSet<string>>>();

                if (m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.SpaceTimePermutation ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.SpaceTimePoisson ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.TemporalPoisson ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.SpaceTimeUniform ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.TemporalUniform ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.TemporalMultinomial ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.SpaceTimeMultinomial ||
                    m1_AnalysisClusterAlgorithm == ClusterAnalysisMethod.SpatialMultinomial)
                {
                    // The SaTScan path fills theClusters and theClusters_Signals and writes into
                    // the details table created above, which is why the table must exist before
                    // this call.
                    SaTScanCreateFilesAndRun(ref theClusters, ref theClusters_Signals, connection, ClusterAlertsDetailsTableName, ClusterAlertsDetailsFields, ref locationSelectionType, ref isSummaryOutput, ref unitRenaming);
                }
                else
                {
                    // CSSM/Moving Avg setup is done in one step, not 2.
                    CalculateCusumAndMovingAveragesNew(ref m1_AnalysisClusterAlgorithm);
                }

                // Check if the user has cancel the analysis
                if (Globals.CancelAnalysis)
                {
                    return false;
                }

                // Profile studies and isolate studies use different table roots; the same flag
                // picks both the listing and the listing-clusters names, so the two always come
                // from the same family.
                if (m1_ClusterAlertsNeedsProfiles)
                {
                    string profileListingRoot = "ProfileListing";
                    ProfileListingTableName = AdjustOutputRecordsetName(ref profileListingRoot, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                }
                else
                {
                    string isolateListingRoot = "IsolateListing";
                    ProfileListingTableName = AdjustOutputRecordsetName(ref isolateListingRoot, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                }

                if (m1_ClusterAlertsNeedsProfiles)
                {
                    string profileListingClustersRoot = "ProfileListingClusters";
                    ClusterAlertsListingTableName = AdjustOutputRecordsetName(ref profileListingClustersRoot, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                }
                else
                {
                    string isolateListingClustersRoot = "IsolateListingClusters";
                    ClusterAlertsListingTableName = AdjustOutputRecordsetName(ref isolateListingClustersRoot, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                }

                // The temp table name is derived from the final listing name, so both are dropped
                // together and cannot collide with another iteration's tables.
                ClusterAlertsListingTableNameTemp = ClusterAlertsListingTableName + "_Temp";

                // Delete old copies of Profile Listing and old fields Defs/AddsOns
                SQLite_Database.DropTableIfExists(connection, ClusterAlertsListingTableName);
                // Both tables are dropped before consolidation so that a rerun of the same
                // iteration starts from empty tables rather than adding to old rows.
                SQLite_Database.DropTableIfExists(connection, ClusterAlertsListingTableNameTemp);

                // The summary is added twice: once to the raw details rows, then again to the
                // condensed summary table named in ClusterAlertsSummaryTableName after signals are
                // merged.
                if (SQLite_Database.GetRowCount(connection, ClusterAlertsDetailsTableName) > 0)
                {
                    // Add Profile Summary to Clusters records.
                    AddSummaryToClusters(connection, ClusterAlertsDetailsTableName);

                    // Condense SaTScan signals back into clusters matching the older CSSM method.
                    ConsolidateClusterSignals(connection, ClusterAlertsListingTableName, ClusterAlertsListingTableNameTemp, isSummaryOutput, ProfileListingTableName);

                    // Add Profile Summary to Clusters records, again now that signals have been condensed.
                    AddSummaryToClusters(connection, ClusterAlertsSummaryTableName);

                    // This is the only path that reports success; the empty-details path below
                    // still builds empty outputs but falls through to return false.
                    return true;
                }
                // No signal: the cluster list and summary are made empty, for the output to read
                ConsolidateClusterSignals(connection, ClusterAlertsListingTableName, ClusterAlertsListingTableNameTemp, isSummaryOutput, ProfileListingTableName);
            }
            catch (Exception ex)
            {
                bool userCanceled = false;
                // The error is reported under this method's name, and the user's cancel choice
                // from the handler is kept so that later steps can stop.
                modMiscellaneous.SystemErrorHandler(ex, "FinishClusterAlerts", "modSatScanRoutines", true, ref userCanceled);
                Globals.s_userRequestedCancellation = userCanceled;
            }

            return false;
        }

        /// <summary>
        /// Builds one SaTScan location key by joining the reader's values for the given fields with
        /// ':' in list order. Only Ward and WARD2DP values are remapped, and only when the renamed
        /// unit's EffectiveDate is on or before Globals.s_clusterRunAsOfDate. For example, fields
        /// Organism and Ward with values "ECO" and "W1" join as "ECO:W1". If W1 maps to NewCode
        /// "W9" with an effective date not after the run-as-of date, the key becomes "ECO:W9". An
        /// empty renaming map skips all lookups.
        /// </summary>
        public static string DetermineSaTScanLocationWithUnitMapping(SQLiteDataReader inputReader, List<string> SaTScanLocationFields, Dictionary<string, ClusterRenamedUnit> renamedUnits)
        {
            return string.Join(Conversions.ToString(':'), SaTScanLocationFields.Select((fieldName) =>
            {
                // NullSafeString turns a database null into a string before the lookup and join,
                // so a missing value adds an empty segment rather than dropping a separator.
                var fieldValue = DatabaseHelper.NullSafeString(inputReader[fieldName]);
                if (renamedUnits.Count > 0)
                {
                    if ((fieldName ?? "") == (TorroTec.CommonFields.Location.Ward ?? "") || fieldName == "WARD2DP")
                    {
                        if (renamedUnits.ContainsKey(fieldValue) && renamedUnits[fieldValue].EffectiveDate <= Globals.s_clusterRunAsOfDate)
                        {
                            fieldValue = renamedUnits[fieldValue].NewCode;
                        }
                    }
                }

                return fieldValue;
            }));
        }

        /// <summary>
        /// Format the location for SaTScan with spaces replaced by SaTScanSpaceReplacement and blank values replaced by SaTScanBlank.  
        /// Only those values used for the SaTScan location grouping are modified. 
        /// </summary>
        /// <param name="SatScanLocation"></param>
        /// <param name="SaTScanLocationVariables"></param>
        /// <returns></returns>
        public static string FormatSaTScanLocation(string SatScanLocation, List<string> SaTScanLocationVariables)
        {
            // Works segment by segment on the colon-split key, and index i of
            // SaTScanLocationVariables is read only for blank segments. The variable list
            // therefore needs an entry at least up to the last blank position. A blank Profile
            // segment becomes SaTScanSusceptibleValue and any other blank becomes SaTScanBlank.
            // For example, " :Ward A" with variables Profile and Ward gives
            // SaTScanSusceptibleValue, then "Ward" + SaTScanSpaceReplacement + "A". Segment count
            // and order are kept.
            string[] SatScanLocationArray = SatScanLocation.Split(':');
            for (int i = 0, loopTo = SatScanLocationArray.Count() - 1; i <= loopTo; i++)
            {
                // A segment of only spaces counts as blank here, so it is replaced by a
                // placeholder instead of becoming a run of space replacements.
                if (string.IsNullOrEmpty(SatScanLocationArray[i].Trim()))
                {
                    // The variable name is upper-cased before the comparison, so "profile" in any
                    // case is recognised as the Profile field.
                    if ((TorroTec.String_Ext.NullSafeUpperInvariant(SaTScanLocationVariables[i]) ?? "") == (TorroTec.CommonFields.ResistanceProfiles.Profile ?? ""))
                    {
                        SatScanLocationArray[i] = SaTScanSusceptibleValue;
                    }
                    else
                    {
                        SatScanLocationArray[i] = SaTScanBlank;
                    }
                }
                else
                {
                    SatScanLocationArray[i] = SatScanLocationArray[i].Replace(" ", SaTScanSpaceReplacement);
                }
            }
            return string.Join(Conversions.ToString(':'), SatScanLocationArray);
        }

        /// <summary>
        /// Reverse the formatting done with the FormatSaTScanLocation function including converting SaTScanBlank back to nothing,
        /// and converting the SaTScanSpaceReplacement character sequence to a space.
        /// </summary>
        /// <param name="SaTScanLocation"></param>
        /// <returns></returns>
        public static string ReverseSaTScanLocationFormatting(string SaTScanLocation)
        {
            // Undoes FormatSaTScanLocation per colon segment: whitespace-only segments and exact
            // SaTScanBlank segments become empty, and every SaTScanSpaceReplacement sequence turns
            // back into a space. A segment holding SaTScanSusceptibleValue is not matched by
            // either rule, so it is returned unchanged. Separators are kept, so "A:" +
            // SaTScanBlank becomes "A:".
            return string.Join(Conversions.ToString(':'), SaTScanLocation.Split(':').Select((subVariable) =>
            {
                if (string.IsNullOrWhiteSpace(subVariable) || (subVariable ?? "") == SaTScanBlank)
                {
                    return string.Empty;
                }
                else
                {
                    return subVariable.Replace(SaTScanSpaceReplacement, " ");
                }
            }));
        }

        private static void LogSaTScanMessage(string message)
        {
            // The writer opens the SaTScan log file in append mode and is disposed at the end of
            // each call, so each message is flushed and added after earlier ones.
            using var SW = new StreamWriter(Globals.LogPath + Globals.TempSaTScanLogFile, true);
            SW.WriteLine(message);
        }

        /// <summary>
        /// Read and store all the meta location definitions, if any.
        /// MetaLocations.txt file can contain the following lines:
        ///     Other MetaLocation lines in order to match the form: leftSideString=rightSideString where rightSideString is a comma separated list of variables in the left-side.
        /// </summary>
        private static void ReadMetaLocations(ref string theFilePath, ref string theFileName, ref MetaLocationType[] theMetaLocations)
        {
            // Fills theMetaLocations from the meta file, with element 0 kept as an unused dummy so
            // that real entries start at index 1. Each entry's MetaLocationComponents is filled
            // only when a meta location is listed by name inside another, with that meta
            // location's components swapped in. If the file does not exist, the method returns
            // with only the dummy element. Errors go to SystemErrorHandler, and its cancel choice
            // is stored in Globals.s_userRequestedCancellation.
            string inputLine = string.Empty;
            string[] inputLine_array = Array.Empty<string>();
            string tempString_i = string.Empty;
            string[] tempString_j = Array.Empty<string>();
            bool exists = false;
            string[] metaLocationComponents_ = Array.Empty<string>();
            try
            {
                // This one-element list is passed to FormatSaTScanLocation only so that a blank
                // first segment finds a variable name to test; it is not the Profile name, so
                // blanks become SaTScanBlank.
                var SaTScanCaseVariables = new List<string>() { "placeholder" }; // We don't need the case var for this, so include a dummy var so that it finds a field match.  However, it will be missing for FormatSaTScanLocation because here it's doing comparison of the dictionary keys and values rather than the actual lab data.   
                theMetaLocations = new MetaLocationType[1];
                bool userCanceled = false;
                if (!modDatabaseTools.FileExists(theFilePath, theFileName, false, ref userCanceled))
                {
                    return;
                }

                int loopCount, iterationIndex;
                string[] splitText2_1;
                int loopStart, loopEnd;

                using (var StreamReader = new StreamReader(theFilePath + theFileName))
                {
                    while (!StreamReader.EndOfStream)
                    {
                        inputLine = StreamReader.ReadLine();
                        // Parse the record as usual.
                        if (inputLine.Contains("="))
                        {
                            iterationIndex = 0;
                            // The parse must yield exactly three elements with a non-empty name at
                            // index 1 and the comma list at index 2; lines without "=" or that
                            // fail this check are skipped without error.
                            Misc.ParseDelimitedLine(inputLine, "=", false, ref iterationIndex, ref inputLine_array, 0, true);
                            if (inputLine_array.Count() != 3 || string.IsNullOrEmpty(inputLine_array[1]))
                            {
                                // Not a valid meta location grouping...
                            }
                            else
                            {
                                // theMetaLocations grows by one, and metaLocationComponents_ is
                                // then sized from the new upper bound plus one, so both arrays
                                // share the same indices for each entry.
                                Array.Resize(ref theMetaLocations, Information.UBound(theMetaLocations, 1) + 1 + 1);
                                Array.Resize(ref metaLocationComponents_, Information.UBound(theMetaLocations, 1) + 1);
                                // Both the name and every component go through
                                // FormatSaTScanLocation, so later substring matches compare keys
                                // in the same formatted form as the SaTScan location strings.
                                theMetaLocations[Information.UBound(theMetaLocations, 1)].MetaLocation = FormatSaTScanLocation(inputLine_array[1].Trim(), SaTScanCaseVariables);
                                splitText2_1 = inputLine_array[2].Split(Conversions.ToChar(","));
                                for (int i = 0, loopTo9 = splitText2_1.Count() - 1; i <= loopTo9; i++)
                                    splitText2_1[i] = FormatSaTScanLocation(splitText2_1[i].Trim(), SaTScanCaseVariables);
                                // Components are stored as one tab-delimited string with a leading
                                // and trailing tab, so each name can be found as "\t" + name +
                                // "\t" without matching part of a longer name. For example, "A, B"
                                // is stored as "\tA\tB\t".
                                metaLocationComponents_[Information.UBound(theMetaLocations, 1)] = "\t" + string.Join("\t", splitText2_1) + "\t";
                            }
                        }
                    }
                }

                // Only need two iterations through the loop if we design the meta file statement records correctly.
                // However: adding in the additional iteration in order to check for error conditions, and some minor optimizations.
                // Note element 0 is a dummy that I'm not adding component variable strings to.
                loopEnd = Information.UBound(theMetaLocations, 1);
                // Each pass expands one meta location; the other entries' component strings may
                // already be expanded or still raw, which is why the inner do-loop repeats until
                // nothing changes.
                for (loopCount = 1; loopCount <= loopEnd; loopCount++)
                {
                    // Loop calcs the basic comparison until there's no change because a meta location component can be comprised of metalocations that haven't been count yet both in earlier and future iterations, so they must all be called out explicitly.
                    do
                    {
                        // The snapshot taken before each pass is tab-wrapped like the stored
                        // string, so an unchanged pass compares equal and ends the loop.
                        tempString_i = "\t" + metaLocationComponents_[loopCount].Trim() + "\t";
                        loopStart = Information.UBound(theMetaLocations, 1);
                        for (iterationIndex = 1; iterationIndex <= loopStart; iterationIndex++)
                        {
                            // For example, with X = A,B and Y = X,C, Y's string "\tX\tC\t"
                            // contains "\tX\t". That part is replaced by "\tA\tB\t", giving
                            // "\tA\tB\tC\t", and a further pass finds nothing to change.
                            string loopCheckMetalocationString = "\t" + theMetaLocations[iterationIndex].MetaLocation + "\t";
                            // Contains is an ordinal, case-sensitive match, so a meta location
                            // name is only expanded when its formatted text appears with exactly
                            // the same case.
                            if (metaLocationComponents_[loopCount].Contains(loopCheckMetalocationString))
                            {
                                string replacementString = "\t" + metaLocationComponents_[iterationIndex].Trim() + "\t";
                                metaLocationComponents_[loopCount] = metaLocationComponents_[loopCount].Replace(loopCheckMetalocationString, replacementString);
                            }
                        }
                    }
                    while (!((metaLocationComponents_[loopCount] ?? "") == (tempString_i ?? "")));

                    iterationIndex = 0;
                    // The expanded tab string is split back into names; the leading tab makes the
                    // first parsed element empty, which is why collection starts at index 1.
                    Misc.ParseDelimitedLine(metaLocationComponents_[loopCount], "\t", false, ref iterationIndex, ref inputLine_array, 0, true);
                    tempString_j = new string[1];
                    loopStart = Information.UBound(inputLine_array, 1); // The first element will be empty space, and it doesn't matter too much exactly what order any duplicated elements were in.
                    for (iterationIndex = 1; iterationIndex <= loopStart; iterationIndex++)
                    {
                        int componentCount = Information.UBound(tempString_j, 1);
                        for (int j = 1; j <= componentCount; j++)
                        {
                            exists = false;
                            // StrComp with CompareMethod.Text compares without regard to case, so
                            // names differing only in letter case are treated as the same
                            // component.
                            if (Strings.StrComp(tempString_j[j], inputLine_array[iterationIndex], CompareMethod.Text) == 0)
                            {
                                exists = true;
                                break;
                            }
                        }

                        // Empty parsed elements, such as those produced by the surrounding or
                        // doubled tabs, are never added to the component list.
                        if (!exists && !string.IsNullOrEmpty(inputLine_array[iterationIndex]))
                        {
                            Array.Resize(ref tempString_j, Information.UBound(tempString_j, 1) + 1 + 1);
                            tempString_j[Information.UBound(tempString_j, 1)] = inputLine_array[iterationIndex];
                        }
                    }

                    // The component array keeps index 0 unused, matching the one-based layout of
                    // tempString_j and of theMetaLocations itself.
                    theMetaLocations[loopCount].MetaLocationComponents = new string[Information.UBound(tempString_j, 1) + 1];
                    int componentsEnd = Information.UBound(tempString_j, 1);
                    for (iterationIndex = 1; iterationIndex <= componentsEnd; iterationIndex++)
                        theMetaLocations[loopCount].MetaLocationComponents[iterationIndex] = tempString_j[iterationIndex];
                }
            }
            catch (Exception ex)
            {
                bool userCanceled = false;
                modMiscellaneous.SystemErrorHandler(ex, "ReadMetaLocations", "modSatScanRoutines", true, ref userCanceled);
                Globals.s_userRequestedCancellation = userCanceled;
            }
        }

        /// <summary>
        /// Deletes the SaTScan temp files via FileHelper.RemoveTempFile. The cases, neighbours and
        /// geo input files are removed only when deleteInputFiles is true. The parameter, output,
        /// col, gis, cci and sci files are always removed.
        /// </summary>
        internal static void SaTScanCleanupFiles(bool deleteInputFiles)
        {

            if (deleteInputFiles)
            {
                FileHelper.RemoveTempFile(Globals.TempFileSaTScanCasesFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
                FileHelper.RemoveTempFile(Globals.TempFileSaTScanNeighborsFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
                FileHelper.RemoveTempFile(Globals.TempFileSaTScanGeoFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
            }
            FileHelper.RemoveTempFile(Globals.TempFileSaTScanParameterFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
            FileHelper.RemoveTempFile(Globals.TempFileSaTScanOutputFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
            FileHelper.RemoveTempFile(Globals.TempFileSaTScanColFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
            FileHelper.RemoveTempFile(Globals.TempFileSaTScanGisFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
            FileHelper.RemoveTempFile(Globals.TempFileSaTScanCciFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
            FileHelper.RemoveTempFile(Globals.TempFileSaTScanSciFile, Globals.s_tempFiles, Globals.TemporaryFilesPath, false);
        }

        /// <summary>
        /// This function executes a command asynchronously.
        /// When capturing output it is important to continuously read from the StandardOutput and StandardError while it is still running, so create two functions to accumulate and log the output.
        /// </summary>
        /// <param name="SaTScanBinaryFullPath"></param>
        /// <param name="SaTScanCommandLineArgs"></param>
        /// <param name="saTScanErrorMessage"></param>
        /// <returns>True, if command executes as expected.</returns>
        private static bool RunSaTScanProcess(string SaTScanBinaryFullPath, string SaTScanCommandLineArgs, ref string saTScanErrorMessage)
        {
            // Starts SaTScan with no window and redirected output and lowers its priority, then
            // polls it until it exits. Two accumulators collect stdout and stderr through the
            // async read events while it runs. It returns false on timeout, on cancellation or on
            // a non-zero exit code, and true otherwise. Only the timeout and exit-code failures
            // set saTScanErrorMessage and write to the SaTScan log.
            using (var theProcess = new Process())
            {
                theProcess.StartInfo = new ProcessStartInfo(SaTScanBinaryFullPath, SaTScanCommandLineArgs)
                {
                    UseShellExecute = false,
                    CreateNoWindow = true,
                    RedirectStandardError = true,
                    RedirectStandardOutput = true
                };
                var standardOutAccumulator = new ProcessOutputAccumulator();
                theProcess.OutputDataReceived += standardOutAccumulator.DataReceived;
                var standardErrorAccumulator = new ProcessOutputAccumulator();
                theProcess.ErrorDataReceived += standardErrorAccumulator.DataReceived;
                theProcess.Start();
                // The priority change and the start of async reads are wrapped so that an
                // exception from either, such as when the process has already exited, is ignored
                // and the wait loop still runs.
                try
                {
                    theProcess.PriorityClass = ProcessPriorityClass.BelowNormal;
                    theProcess.BeginOutputReadLine();
                    theProcess.BeginErrorReadLine();
                }
                catch (Exception)
                {
                    // Skip it.
                }

                // The counter advances once per loop and each loop sleeps at least one
                // millisecond. Reaching 900000 therefore takes at least 900 seconds, about fifteen
                // minutes, before the process is killed as timed out.
                ulong executionCounter = 0UL;
                while (!theProcess.HasExited)
                {
                    executionCounter += 1UL;
                    if (executionCounter == 900000UL)
                    {
                        theProcess.Kill();
                        saTScanErrorMessage = TorroTec.TorroTec_Resources.Resources.TheSaTScanProcessHasTimedOut;
                        LogSaTScanMessage(saTScanErrorMessage);
                        return false;
                    }

                    // Cancellation is polled on every loop, so a user cancel kills SaTScan within
                    // about one sleep interval; no error message is set in this case.
                    if (Globals.CancelAnalysis)
                    {
                        theProcess.Kill();
                        return false;
                    }

                    System.Threading.Thread.Sleep(1);
                }

                if (theProcess.ExitCode != 0)
                {
                    // The logged message is a timestamp, a tab and the error stream text, then a
                    // blank line and the standard output text, so both streams are kept for
                    // diagnosis.
                    string fullErrorMessage = DateTime.Now + "\t" + standardErrorAccumulator.ReadAllData();
                    fullErrorMessage += "\r\n\r\n" + standardOutAccumulator.ReadAllData();
                    LogSaTScanMessage(fullErrorMessage);
                    saTScanErrorMessage = fullErrorMessage;
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Sets maxClusterLength from the detection options, then fits it to the inclusive day span
        /// of the scan window. A span of one day or less, which includes an end date before the
        /// start, is not analysed. When displaying messages outside SimulatedProspective mode, it
        /// shows an error and sets CancelAnalysis. Otherwise it sets skipIteration. A span shorter
        /// than twice the option is halved: ten days with a maximum of seven gives 10 &lt; 14, so
        /// the maximum becomes 10 / 2 = 5.
        /// </summary>
        private static void CheckScanDates(ref int maxClusterLength, DateTime saTScanStartDate, DateTime saTScanEndDate, string saTScanTimeFieldName, ref bool skipIteration)
        {
            maxClusterLength = Globals.s_analysisClusterDetectionOptions.MaxClusterLength;

            // DateDiff counts whole day boundaries, and the added 1 makes the span inclusive, so
            // equal start and end dates give 1.
            int daysLength = Conversions.ToInteger(DateAndTime.DateDiff(DateInterval.Day, saTScanStartDate, saTScanEndDate) + 1L);
            skipIteration = false;
            switch (daysLength)
            {
                // Cases are tested in order, so a one-day window returns here before the halving
                // rule is checked.
                case int n when n <= 1:
                    {
                        if (Globals.s_analysisClusterDetectionOptions.AnalysisType != ClusterAnalysisType.SimulatedProspective)
                        {
                            // Throw error message, exit sub.
                            if (m1_DisplayMessages)
                            {
                                System.Windows.Forms.MessageBox.Show(TorroTec.TorroTec_Resources.Resources.Date_ + " = " + saTScanTimeFieldName + "\r\r" + TorroTec.TorroTec_Resources.Resources.TheTimeVariableOnlyHasOneValue + "\r" + TorroTec.TorroTec_Resources.Resources.SaTScanNeedsAtLeastTwoDaysToCalculateSpaceTimeStatistics, TorroTec.Properties.Resources.NonTranslatedResources.SaTScan, System.Windows.Forms.MessageBoxButtons.OK);
                                Globals.CancelAnalysis = true;
                            }
                            else
                            {
                                skipIteration = true;
                            }
                        }
                        else // If SimulatedProspective, skip that run, then exit the function
                        {
                            skipIteration = true;
                        }

                        return;
                    }
                case int n when n < 2 * maxClusterLength:
                    {
                        // Integer division rounds down, so an odd span such as eleven days gives a
                        // maximum cluster length of 5.
                        maxClusterLength = daysLength / 2;
                        break;
                    }
            }
        }

        /// <summary>
        /// Doubles each closing bracket so the name can sit inside [ ] in SQLite text; null becomes
        /// an empty string. For example, "a]b" becomes "a]]b".
        /// </summary>
        private static string EscapeSqlIdentifier(string identifier)
        {
            return (identifier ?? string.Empty).Replace("]", "]]");
        }

        /// <summary>
        /// Writes the SaTScan geo file from the distinct location keys in the isolates table, one
        /// line per key. Each line holds the key, a 1 and a coordinate that grows by
        /// SpaceNeighborDistance per row. The location columns depend on the study type:
        /// ResistanceProfiles puts ORGANISM first, multinomial cluster alerts use only var1, and
        /// other cases use var1 to var3. For SpaceTimePoisson it also writes a population file with
        /// every unique key on populationFileDate and a value of 100. SpaceNeighborDistance is set
        /// to 2 as a side effect on the shared options.
        /// </summary>
        private static void SaTScanMakeGeoFile(SQLiteConnection connection, string isolatesTableName, string theGeoFilePath, string theGeoFileName, string var1, string var2, string var3, DateTime populationFileDate)
        {

            string locationsqlStatement;
            var saTScanLocationVariables_ = new List<string>();
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        // saTScanLocationVariables_ is built in the same order as the selected
                        // columns, because DetermineSaTScanLocationWithUnitMapping reads fields by
                        // these names and FormatSaTScanLocation matches blanks by position.
                        locationsqlStatement = string.Format("[ORGANISM], [{0}]", EscapeSqlIdentifier(var1));
                        saTScanLocationVariables_.Add(TorroTec.CommonFields.Microbiology.Organism);
                        saTScanLocationVariables_.Add(var1);
                        if (!string.IsNullOrWhiteSpace(var2))
                        {
                            locationsqlStatement += string.Format(", [{0}]", EscapeSqlIdentifier(var2));
                            saTScanLocationVariables_.Add(var2);
                        }

                        if (!string.IsNullOrWhiteSpace(var3))
                        {
                            locationsqlStatement += string.Format(", [{0}]", EscapeSqlIdentifier(var3));
                            saTScanLocationVariables_.Add(var3);
                        }

                        break;
                    }
                case AnalysisStudyTypes.ClusterAlerts when
                                                        Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial ||
                                                        Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial ||
                                                        Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial:
                    {
                        // These methods require both var1 and var2 to be given, yet only var1
                        // becomes a location column.
                        if (string.IsNullOrEmpty(var1) || string.IsNullOrWhiteSpace(var2))
                        {
                            throw new Exception(string.Format("The Multinomial analysis requires at least two row variables."));
                        }
                        locationsqlStatement = string.Format("[{0}]", EscapeSqlIdentifier(var1));
                        saTScanLocationVariables_.Add(var1);
                        break;
                    }
                default:
                    {
                        locationsqlStatement = string.Format("[{0}]", EscapeSqlIdentifier(var1));
                        saTScanLocationVariables_.Add(var1);
                        if (!string.IsNullOrEmpty(var2))
                        {
                            locationsqlStatement += string.Format(", [{0}]", EscapeSqlIdentifier(var2));
                            saTScanLocationVariables_.Add(var2);
                        }

                        if (!string.IsNullOrEmpty(var3))
                        {
                            locationsqlStatement += string.Format(", [{0}]", EscapeSqlIdentifier(var3));
                            saTScanLocationVariables_.Add(var3);
                        }

                        break;
                    }
            }

            string executionStatement = locationsqlStatement;
            if (executionStatement.Contains("[PROFILE]"))
            {
                // The select list gets an alias so the reader still finds a column named PROFILE,
                // while the ORDER BY copy is left without the alias; blank or space-only profiles
                // come back as empty text.
                executionStatement = executionStatement.Replace("[PROFILE]", "CASE TRIM([PROFILE]) WHEN '' THEN '' ELSE [PROFILE] END AS [PROFILE]");
                locationsqlStatement = locationsqlStatement.Replace("[PROFILE]", "CASE TRIM([PROFILE]) WHEN '' THEN '' ELSE [PROFILE] END");
            }

            // Fixing the step at 2 makes the coordinates 2, 4, 6 and so on, so consecutive
            // locations stay a constant distance apart in the geo file.
            Globals.s_analysisClusterDetectionOptions.SpaceNeighborDistance = 2;
            var uniqueLocations = new HashSet<string>();
            var fileContentLines_ = new List<string>();
            Dictionary<string, ClusterRenamedUnit> renamedUnits;
            if (!string.IsNullOrEmpty(Globals.s_analysisClusterDetectionOptions.RenamedUnitsFile))
            {
                // Renamings come from the configured file only when one is named; otherwise an
                // empty map makes the ward lookup a no-op.
                renamedUnits = ClusterRenamedUnit.ReadRenamedUnitsFile(Globals.s_analysisClusterDetectionOptions.RenamedUnitsFile);
            }
            else
            {
                renamedUnits = new Dictionary<string, ClusterRenamedUnit>();
            }
            int theLsChars = Globals.s_analysisClusterDetectionOptions.SpaceNeighborDistance;

            // DISTINCT is applied to the raw column values, so two wards renamed to the same new
            // code can still yield duplicate keys; the HashSet below removes those for the
            // population file.
            using (var dataGeoTableCommand = new SQLiteCommand(string.Format("SELECT DISTINCT {0} FROM [{1}] ORDER BY {2}", executionStatement, EscapeSqlIdentifier(isolatesTableName), locationsqlStatement), connection))
            using (SQLiteDataReader dataGeoTableReader = dataGeoTableCommand.ExecuteReader())
            {
                while (dataGeoTableReader.Read())
                {
                    // Add unit renaming logic
                    var locationRawString = DetermineSaTScanLocationWithUnitMapping(dataGeoTableReader, saTScanLocationVariables_, renamedUnits);

                    locationRawString = FormatSaTScanLocation(locationRawString, saTScanLocationVariables_);
                    // The join writes the key, then 1, then the running coordinate, tab-separated;
                    // for example, the second row with key "ECO:W9" becomes "ECO:W9\t1\t4".
                    fileContentLines_.Add(string.Join("\t", locationRawString, 1, theLsChars));
                    uniqueLocations.Add(locationRawString);
                    theLsChars = theLsChars + Globals.s_analysisClusterDetectionOptions.SpaceNeighborDistance; // Set Spacing for Lat/Long stuff to approximate neighbor distances in user-selected units, if those are specified by the user.
                }
            }

            using (var StreamWriter = new StreamWriter(theGeoFilePath + theGeoFileName, false))
            {
                // Lines are joined with CRLF and written without a trailing line break; the file
                // is overwritten on each call.
                string fileContent = string.Join("\r\n", fileContentLines_);
                StreamWriter.Write(fileContent);
            }

            if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson)
            {
                // Make a bogus population file to work around a bug in SaTScan's CMDline interface. See https://github.com/SaTScanSoftware/SaTScan/issues/18
                string populationFileDateText = populationFileDate.ToSaTScanString();
                // Each unique formatted key gets one line of key, the SaTScan-formatted date and
                // 100, so the population file covers exactly the locations written to the geo
                // file.
                string fileContent = string.Join("\r\n", uniqueLocations.Select((thisLocation) =>
                {
                    return string.Join("\t", thisLocation, populationFileDateText, 100);
                }));
                using var populationFileWriter = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileSaTScanPopulationFile);
                populationFileWriter.WriteLine(fileContent);
            }
        }
    }
}
