/*
 * Reads the cluster results file written by the external batch scan and keeps each row whose
 * p-value or recurrence interval passes the configured threshold and whose locations had isolates
 * on the current day. Each kept row is written at once through the prepared SQLite insert command
 * and collected into base-1 arrays returned to the caller. Location records come from
 * RetrieveSaTScanGISLocations, and meta-location totals come from the shared s_metaLocations
 * table. SaTScanRun starts the 32- or 64-bit batch executable with a parameter file and a date
 * window, and reports whether it produced an output file. Insert parameters are found by name
 * through outputParamDictionary, and any parameter a row does not set keeps the value it already
 * held.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CALNEVIO.Properties;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modSatScanRoutines
    {

        /// <summary>
        /// Base-1 table of meta-locations, each with its own base-1 MetaLocationComponents array.
        /// It is read only when a cluster's LOC_ID is not a plain code and ifMetaLocations is true,
        /// so on that path it must already hold an array for its upper bound to be read.
        /// </summary>
        private static MetaLocationType[] s_metaLocations;

        /// <summary>
        /// Appended to Globals.ApplicationPath by SaTScanRun, which uses this name when 64-bit runs
        /// are not allowed by settings or the OS is 32-bit.
        /// </summary>
        private const string SaTScanBatch32Exe = "SaTScanBatch.exe";
        private const string SaTScanBatch64Exe = "SaTScanBatch64.exe";

        /// <summary>
        /// theSaTScanClusters and theSaTScanLocations are base-1 arrays: Prospective and
        /// Retrospective replace them, and SimulatedProspective appends to them.
        /// theNumIsolatesByCodeByDay is indexed [day, code index], with the code index taken from
        /// theSaTScanCodesCollection. profileVariableIndex is the 1-based position of a
        /// colon-separated part of the cluster description to swap for its text in
        /// profileDescriptionDictionary, and 0 turns this off.
        /// </summary>
        private static void SaTScanRetrieveResults(ref SaTScanCluster[] theSaTScanClusters, ref SaTScanSignal[] theSaTScanLocations, SQLiteCommand outputInsertCmd, Dictionary<string, int> outputParamDictionary, bool ifMetaLocations, Dictionary<string, int> theSaTScanCodesCollection, int[,] theNumIsolatesByCodeByDay, int theCurrentDay, ClusterAnalysisMethod effectiveAnalysisMethod, Dictionary<DateTime, HashSet<string>> distinctCodesPerDate = null, int profileVariableIndex = 0, Dictionary<string, string> profileDescriptionDictionary = null)
        {
            // Filled by RetrieveSaTScanGISLocations as a base-1 array. The code-gathering loop
            // further down stops at the first larger cluster number, so it expects these entries
            // in ascending cluster order.
            SaTScanSignal[] theNewSaTScanLocations = Array.Empty<SaTScanSignal>();
            SaTScanCluster[] theLocalSaTScanClusters = Array.Empty<SaTScanCluster>();

            // All numbers and dates in the results file are parsed with en-US rules, so decimal
            // points read the same whatever the user's regional settings are.
            var us = CultureInfo.CreateSpecificCulture("en-US");


            RetrieveSaTScanGISLocations(ref theNewSaTScanLocations);

            // Slot 0 is a placeholder, so UBound equals the number of clusters kept; each accepted
            // row grows the array by one.
            theLocalSaTScanClusters = new SaTScanCluster[1]; // Base-1 array
            bool fileError = false;
            // If the results file is absent, no rows are read or inserted, and the cluster array
            // keeps only its placeholder.
            if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.TempFileSaTScanColFile, false, ref fileError))
            {
                using var sr = new StreamReader(Globals.TemporaryFilesPath + Globals.TempFileSaTScanColFile);
                bool theseHeaders = true;
                var theSatScanHeaders = new Dictionary<string, int>();
                double theRecurrInt = 0d;
                while (!sr.EndOfStream)
                {
                    // Cancelling stops the reading, but rows already inserted stay in the
                    // database, and the switch at the end still runs on the clusters gathered so
                    // far.
                    if (Globals.CancelAnalysis)
                        break;

                    if (theseHeaders)
                    {
                        string thisHeaderLine = sr.ReadLine();
                        int j = 1;
                        // Splitting on single spaces and dropping empty pieces lets runs of
                        // padding count as one separator. For example, "LOC_ID   CLUSTER" maps
                        // LOC_ID to 1 and CLUSTER to 2. A repeated header name throws from
                        // Dictionary.Add.
                        foreach (string thisHeader in thisHeaderLine.Split(' ').Where(thisHeader => !string.IsNullOrWhiteSpace(thisHeader)))
                        {
                            theSatScanHeaders.Add(thisHeader, j);
                            j += 1;
                        }
                        theseHeaders = false;
                    }
                    else
                    {
                        string aLine = sr.ReadLine();
                        var _withBlock = new List<string>();
                        // The empty entry at index 0 shifts the data fields so they match the
                        // 1-based header positions; with CLUSTER mapped to 2, values[2] is the
                        // second field on the line.
                        _withBlock.Add(string.Empty);
                        _withBlock.AddRange(aLine.Split(' ').Where(v => !string.IsNullOrWhiteSpace(v)));
                        string[] values = _withBlock.ToArray();
                        // The cluster number is parsed strictly; a non-integer throws here,
                        // because nothing in this method catches it.
                        int theClusterNum = int.Parse(values[theSatScanHeaders["CLUSTER"]], NumberFormatInfo.InvariantInfo);
                        // Rows whose p-value is unparseable, zero or negative are skipped by the
                        // else branch; a positive p also keeps the 1/p division below finite.
                        if (double.TryParse(values[theSatScanHeaders["P_VALUE"]], NumberStyles.Any, us, out double p) && p > 0d)
                        {
                            switch (Globals.s_analysisClusterDetectionOptions.AnalysisType)
                            {
                                case ClusterAnalysisType.Retrospective:
                                    {
                                        if (!IsRetrospectiveSignalCompliantWithThreshold(p))
                                            continue;
                                        // The retrospective recurrence interval is derived from p.
                                        // For example, p = 0.02 gives 50, and p = 0.003 gives
                                        // 333.33, rounded to 333.
                                        theRecurrInt = Math.Round(1d / p, 0);
                                        break;
                                    }

                                case ClusterAnalysisType.SimulatedProspective:
                                case ClusterAnalysisType.Prospective:
                                    {
                                        // Prospective types read RECURR_INT straight from the
                                        // file, and the row is skipped when that column fails to
                                        // parse or fails the prospective threshold check.
                                        if (!double.TryParse(values[theSatScanHeaders["RECURR_INT"]], NumberStyles.Any, us, out theRecurrInt) || !IsProspectiveSignalCompliantWithThreshold(theRecurrInt))
                                            continue;
                                        break;
                                    }
                            }
                        }
                        else
                        {
                            continue;
                        }

                        if (effectiveAnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || effectiveAnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson ||
                            effectiveAnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || effectiveAnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
                        {
                            // Only prospective space-time rows need isolates on the current day;
                            // retrospective space-time rows pass straight through to be recorded.
                            if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.SimulatedProspective || Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.Prospective)
                            {
                                int theTotalIso = 0;
                                // LOC_ID is looked up as a plain code first; its column index
                                // selects the current day's isolate count.
                                string theLocationCode = values[theSatScanHeaders["LOC_ID"]];
                                var theNewSaTScanLocation = new SaTScanSignal() { Location = theLocationCode };
                                var searchFailed = false;
                                int theLocationIndex = 0;
                                if (theSaTScanCodesCollection.ContainsKey(theNewSaTScanLocation.Location))
                                {
                                    theLocationIndex = theSaTScanCodesCollection[theNewSaTScanLocation.Location];
                                }
                                else
                                {
                                    searchFailed = true;
                                }

                                if (!searchFailed)
                                {
                                    theTotalIso = theNumIsolatesByCodeByDay[theCurrentDay, theLocationIndex];
                                }
                                else if (ifMetaLocations)
                                {
                                    // A location with a colon is split at the first colon: the
                                    // left part is matched against the meta-locations, and the
                                    // right part, held in theAge, is reattached to each component.
                                    // For example, "North:X" searches for meta "North" and then
                                    // looks up components such as "C1:X".
                                    string theMetaLocation = string.Empty;
                                    string theAge = string.Empty;
                                    if (Strings.InStr(theNewSaTScanLocation.Location, ":", CompareMethod.Binary) > 0)
                                    {
                                        if (Strings.Left(theNewSaTScanLocation.Location, 1) == "[")
                                        {
                                            theMetaLocation = Strings.Left(theNewSaTScanLocation.Location, Strings.InStr(theNewSaTScanLocation.Location, ":", CompareMethod.Binary) - 1);
                                            theAge = Strings.Mid(theNewSaTScanLocation.Location, Strings.InStr(theNewSaTScanLocation.Location, ":", CompareMethod.Binary) + 1);
                                        }
                                        else
                                        {
                                            theMetaLocation = Strings.Left(theNewSaTScanLocation.Location, Strings.InStr(theNewSaTScanLocation.Location, ":", CompareMethod.Binary) - 1);
                                            theAge = Strings.Mid(theNewSaTScanLocation.Location, Strings.InStr(theNewSaTScanLocation.Location, ":", CompareMethod.Binary) + 1);
                                        }
                                    }
                                    else
                                    {
                                        theMetaLocation = theNewSaTScanLocation.Location;
                                    }

                                    for (int j = 1, loopTo = Information.UBound(s_metaLocations, 1); j <= loopTo; j++)
                                    {
                                        // Names are compared case-insensitively, and the ?? ""
                                        // makes a null result compare as an empty string. Every
                                        // matching meta-location adds its components' isolates to
                                        // the total.
                                        if ((s_metaLocations[j].MetaLocation.NullSafeUpperInvariant() ?? "") == (theMetaLocation.NullSafeUpperInvariant() ?? ""))
                                        {
                                            for (int i = 1, loopTo1 = Information.UBound(s_metaLocations[j].MetaLocationComponents, 1); i <= loopTo1; i++)
                                            {
                                                string component = s_metaLocations[j].MetaLocationComponents[i];
                                                if (!string.IsNullOrEmpty(theAge))
                                                    component += string.Format(":{0}", theAge);
                                                // Components missing from the codes collection, or
                                                // mapped to index 0, add nothing to the total.
                                                if (theSaTScanCodesCollection.ContainsKey(component))
                                                {
                                                    theLocationIndex = theSaTScanCodesCollection[component];
                                                    if (theLocationIndex > 0)
                                                        theTotalIso += theNumIsolatesByCodeByDay[theCurrentDay, theLocationIndex];
                                                }
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // When LOC_ID is neither a known code nor a meta-location, the
                                    // isolates of every location record carrying this cluster
                                    // number are summed instead.
                                    RetrieveSaTScanGISLocations(ref theNewSaTScanLocations);
                                    int iTotalCases = 0;
                                    for (int j = 1, loopTo2 = Information.UBound(theNewSaTScanLocations, 1); j <= loopTo2; j++)
                                    {
                                        if (theClusterNum == theNewSaTScanLocations[j].ClusterNum)
                                        {
                                            if (theSaTScanCodesCollection.ContainsKey(theNewSaTScanLocations[j].Location))
                                            {
                                                theLocationIndex = theSaTScanCodesCollection[theNewSaTScanLocations[j].Location];
                                                iTotalCases += theNumIsolatesByCodeByDay[theCurrentDay, theLocationIndex];
                                            }
                                        }
                                    }

                                    theTotalIso = iTotalCases;
                                }

                                // Locations without any isolates are not considered a cluster, except the purely temporal "All" location.
                                if (theTotalIso == 0)
                                {
                                    // A zero total drops the row. The only exception is the "All"
                                    // location when purely temporal clusters are included, and
                                    // even then some code must have isolates on the current day.
                                    if (theNewSaTScanLocation.Location == "All" && Globals.s_analysisClusterDetectionOptions.IncludePurelyTemporal)
                                    {
                                        bool theInclude = false;
                                        // Columns start at 1 because column 0 is not a real code;
                                        // the scan stops at the first positive count.
                                        for (int j = 1, loopTo3 = theNumIsolatesByCodeByDay.GetLength(1) - 1; j <= loopTo3; j++)
                                        {
                                            if (theNumIsolatesByCodeByDay[theCurrentDay, j] > 0)
                                            {
                                                theInclude = true;
                                                break;
                                            }
                                        }

                                        if (!theInclude)
                                            continue;
                                    }
                                    else
                                    {
                                        continue;
                                    }
                                }
                            }
                        }
                        else if (effectiveAnalysisMethod == ClusterAnalysisMethod.TemporalPoisson ||
                            effectiveAnalysisMethod == ClusterAnalysisMethod.TemporalUniform ||
                            effectiveAnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial)
                        {
                            // Temporal methods apply the same any-isolates-today test for every
                            // analysis type, since their rows carry no per-location breakdown to
                            // sum.
                            bool theInclude = false;
                            for (int j = 1, loopTo5 = theNumIsolatesByCodeByDay.GetLength(1) - 1; j <= loopTo5; j++)
                            {
                                if (theNumIsolatesByCodeByDay[theCurrentDay, j] > 0)
                                {
                                    theInclude = true;
                                    break;
                                }
                            }

                            if (!theInclude)
                                continue;
                        }

                        // Grows the array by one, so the new last slot is the cluster being built;
                        // for example, UBound 0 becomes length 2 and UBound 1.
                        Array.Resize(ref theLocalSaTScanClusters, Information.UBound(theLocalSaTScanClusters, 1) + 1 + 1);
                        string theClusterCodes = string.Empty;
                        if (effectiveAnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || effectiveAnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson ||
                            effectiveAnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || effectiveAnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
                        {
                            // Builds the comma-separated list of every location in this cluster,
                            // in record order. Records of lower clusters are skipped, and the loop
                            // ends at the first higher cluster number.
                            for (int k = 1, loopTo4 = Information.UBound(theNewSaTScanLocations, 1); k <= loopTo4; k++)
                            {
                                ref var currentLocation = ref theNewSaTScanLocations[k];
                                int currClusterNum = currentLocation.ClusterNum;
                                if (currClusterNum < theClusterNum)
                                    continue;

                                if (currClusterNum == theClusterNum)
                                {
                                    if (!string.IsNullOrEmpty(theClusterCodes))
                                        theClusterCodes += ", ";
                                    theClusterCodes += ReverseSaTScanLocationFormatting(currentLocation.Location);
                                }
                                else if (currClusterNum > theClusterNum)
                                {
                                    break;
                                }
                            }
                        }


                        // Taken by ref so that every field assignment through _with12 lands in the
                        // array slot itself.
                        ref var theLocalCluster = ref theLocalSaTScanClusters[Information.UBound(theLocalSaTScanClusters, 1)];
                        // Starts as the row's LOC_ID and may be replaced below for temporal
                        // methods.
                        string theLocationCodeUsed = values[theSatScanHeaders["LOC_ID"]];
                        {
                            ref var _with12 = ref theLocalCluster;
                            _with12.ReportName = Globals.Analysis.ReportName;
                            _with12.MacroName = Globals.Analysis.MacroName;
                            outputInsertCmd.Parameters[outputParamDictionary["@REPORTNAME"]].Value = _with12.ReportName;
                            // Dates are in year/month/day form without padding. When parsing
                            // fails, TimeFrameEnd takes the default DateTime value and the
                            // @ENDDATE parameter is left as it was.
                            if (DateTime.TryParseExact(values[theSatScanHeaders["END_DATE"]], "yyyy/M/d", us, DateTimeStyles.None, out _with12.TimeFrameEnd))
                                outputInsertCmd.Parameters[outputParamDictionary["@ENDDATE"]].Value = _with12.TimeFrameEnd;

                            if (effectiveAnalysisMethod == ClusterAnalysisMethod.TemporalPoisson ||
                                effectiveAnalysisMethod == ClusterAnalysisMethod.TemporalUniform)
                            {
                                // When the effective temporal method differs from the configured
                                // one and per-date codes are supplied, the first code recorded for
                                // the end date replaces LOC_ID and "-Temporal" is added to the
                                // macro name. An empty set yields null, and a missing date throws.
                                if (effectiveAnalysisMethod != Globals.s_analysisClusterDetectionOptions.AnalysisMethod)
                                {
                                    if (distinctCodesPerDate != null)
                                    {
                                        theLocationCodeUsed = distinctCodesPerDate[_with12.TimeFrameEnd].ElementAtOrDefault(0);
                                        outputInsertCmd.Parameters[outputParamDictionary["@MACRONAME"]].Value = _with12.MacroName + "-Temporal";
                                    }
                                    else
                                        outputInsertCmd.Parameters[outputParamDictionary["@MACRONAME"]].Value = _with12.MacroName;
                                }
                                else
                                {
                                    outputInsertCmd.Parameters[outputParamDictionary["@MACRONAME"]].Value = _with12.MacroName;
                                }
                            }
                            else
                            {
                                outputInsertCmd.Parameters[outputParamDictionary["@MACRONAME"]].Value = _with12.MacroName;
                            }

                            // Organism codes are expanded from the analysis selection and joined
                            // with commas and no spaces.
                            List<string> theOrganisms = modAnalysisRoutines.ExpandOrganisms(Globals.s_analysisOrganisms);
                            string theOrgCodes = string.Join(",", theOrganisms.ToArray());
                            outputInsertCmd.Parameters[outputParamDictionary["@ORGCODES"]].Value = theOrgCodes;
                            outputInsertCmd.Parameters[outputParamDictionary["@ORGANISMS"]].Value = modAnalysisRoutines.SummarizedAnalysisOrganismsName(modAnalysisRoutines.m1_CurrentAnalysisOrg.Name);
                            outputInsertCmd.Parameters[outputParamDictionary["@ISOLATES"]].Value = modAnalysisRoutines.SummarizedAnalysisCriteria();
                            _with12.ClusterNum = theClusterNum;
                            outputInsertCmd.Parameters[outputParamDictionary["@CLUSTNUM"]].Value = _with12.ClusterNum;

                            // Coordinates and radius are stored only for non-meta,
                            // coordinate-based geo files and non-temporal methods. Each of the
                            // three columns is optional in the file.
                            if (!ifMetaLocations && Globals.s_analysisClusterDetectionOptions.GeoFileType == SaTScanGeoFileType.Coordinates && effectiveAnalysisMethod != ClusterAnalysisMethod.TemporalPoisson && effectiveAnalysisMethod != ClusterAnalysisMethod.TemporalUniform)
                            {
                                if (theSatScanHeaders.ContainsKey("LONGITUDE"))
                                {
                                    if (double.TryParse(values[theSatScanHeaders["LONGITUDE"]], NumberStyles.Any, us, out _with12.CoordinatesX))
                                        outputInsertCmd.Parameters[outputParamDictionary["@COORDX"]].Value = _with12.CoordinatesX;
                                }
                                if (theSatScanHeaders.ContainsKey("LATITUDE"))
                                {
                                    if (double.TryParse(values[theSatScanHeaders["LATITUDE"]], NumberStyles.Any, us, out _with12.CoordinatesY))
                                        outputInsertCmd.Parameters[outputParamDictionary["@COORDY"]].Value = _with12.CoordinatesY;
                                }

                                if (theSatScanHeaders.ContainsKey("RADIUS"))
                                {
                                    if (double.TryParse(values[theSatScanHeaders["RADIUS"]], NumberStyles.Any, us, out _with12.Radius))
                                        outputInsertCmd.Parameters[outputParamDictionary["@RADIUS"]].Value = _with12.Radius;
                                }
                            }

                            string theClusterCodesUsed = theClusterCodes;
                            // Replaces one colon-separated part of the description with its
                            // profile text. For example, with index 2, "A:B:C" and "B" mapped to
                            // "Beta" gives "A:Beta:C". profileDescriptionDictionary must be
                            // non-null whenever the index is positive, and parts not in the
                            // dictionary are left unchanged.
                            if (profileVariableIndex > 0)
                            {
                                var codeParts = theClusterCodesUsed.Split(':');
                                if (codeParts.Length >= profileVariableIndex)
                                {
                                    var oldCodePart = codeParts[profileVariableIndex - 1];
                                    if (profileDescriptionDictionary.ContainsKey(oldCodePart))
                                    {
                                        codeParts[profileVariableIndex - 1] = profileDescriptionDictionary[oldCodePart];
                                        theClusterCodesUsed = String.Join(":", codeParts);
                                    }
                                }

                            }
                            outputInsertCmd.Parameters[outputParamDictionary["@CLUSTDESC"]].Value = theClusterCodesUsed;

                            if (DateTime.TryParseExact(values[theSatScanHeaders["START_DATE"]], "yyyy/M/d", us, DateTimeStyles.None, out _with12.TimeFrameStart))
                                outputInsertCmd.Parameters[outputParamDictionary["@STARTDATE"]].Value = _with12.TimeFrameStart;

                            // Converted with ReverseSaTScanLocationFormatting, the same conversion
                            // applied to each code in the cluster list, so the first code and the
                            // full list match.
                            theLocationCodeUsed = ReverseSaTScanLocationFormatting(theLocationCodeUsed);
                            _with12.FirstClusterCode = theLocationCodeUsed;
                            outputInsertCmd.Parameters[outputParamDictionary["@CLUSTCODE"]].Value = _with12.FirstClusterCode;


                            // NUMBER_LOC also decides below whether the fallback location list
                            // ends with ", ...".
                            if (int.TryParse(values[theSatScanHeaders["NUMBER_LOC"]], NumberStyles.Any, us, out _with12.NumberOfLocations))
                                outputInsertCmd.Parameters[outputParamDictionary["@NUMLOCS"]].Value = _with12.NumberOfLocations;

                            if (theSatScanHeaders.ContainsKey("TEST_STAT"))
                            {
                                if (float.TryParse(values[theSatScanHeaders["TEST_STAT"]], NumberStyles.Any, us, out _with12.TestStatistics))
                                    outputInsertCmd.Parameters[outputParamDictionary["@TESTSTATS"]].Value = Convert.ToDecimal(_with12.TestStatistics);
                            }

                            // Joins start and end as d-MMM-yyyy strings with a colon; a date that
                            // failed to parse shows as the default date.
                            _with12.TimeFrameTotal = string.Format("{0}:{1}", _with12.TimeFrameStart.ToInvarientString("d-MMM-yyyy"), _with12.TimeFrameEnd.ToInvarientString("d-MMM-yyyy"));
                            outputInsertCmd.Parameters[outputParamDictionary["@CLUSTDATES"]].Value = _with12.TimeFrameTotal;

                            // This branch tests the configured method, not
                            // effectiveAnalysisMethod. Multinomial rows carry LLR and GINI_CLUST
                            // in place of observed and expected counts, and those values are kept
                            // only on the cluster, not in the insert parameters.
                            if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
                            {
                                float.TryParse(values[theSatScanHeaders["LLR"]], NumberStyles.Any, us, out _with12.LogLikelihoodRatio);
                                _with12.GiniCluster = values[theSatScanHeaders["GINI_CLUST"]];
                            }
                            else
                            {
                                int cases;
                                // An unparseable OBSERVED value is stored as 0, because TryParse
                                // sets its output to 0 on failure.
                                int.TryParse(values[theSatScanHeaders["OBSERVED"]], NumberStyles.Any, us, out cases);
                                _with12.ObservedCasesCluster = cases;
                                outputInsertCmd.Parameters[outputParamDictionary["@OBSCLUSTS"]].Value = _with12.ObservedCasesCluster;
                                if (float.TryParse(values[theSatScanHeaders["EXPECTED"]], NumberStyles.Any, us, out _with12.ExpectedCasesCluster))
                                    outputInsertCmd.Parameters[outputParamDictionary["@EXPCLUSTS"]].Value = Convert.ToDecimal(_with12.ExpectedCasesCluster);
                                if (float.TryParse(values[theSatScanHeaders["ODE"]], NumberStyles.Any, us, out _with12.ObservedOverExpectedCluster))
                                    outputInsertCmd.Parameters[outputParamDictionary["@OBSOVEREXP"]].Value = Convert.ToDecimal(_with12.ObservedOverExpectedCluster);
                            }

                            _with12.pvalue = p;
                            outputInsertCmd.Parameters[outputParamDictionary["@PVALUE"]].Value = Convert.ToDecimal(_with12.pvalue);
                            // The recurrence interval is capped at 99999999 before it is stored;
                            // for example, p = 1e-9 gives 1e9, which is stored as 99999999.
                            outputInsertCmd.Parameters[outputParamDictionary["@REC_INTERV"]].Value = Convert.ToDecimal(Math.Min(99999999d, theRecurrInt));
                            // When no location list was built (temporal methods, or no matching
                            // location records), the first code stands in for it. ", ..." is added
                            // when NUMBER_LOC is anything other than 1.
                            if (string.IsNullOrEmpty(theClusterCodes))
                            {
                                if (theLocalCluster.NumberOfLocations == 1)
                                {
                                    theClusterCodes = theLocalCluster.FirstClusterCode;
                                }
                                else
                                {
                                    theClusterCodes = theLocalCluster.FirstClusterCode + ", ...";
                                }
                            }

                            theLocalCluster.AllClusterCodes = theClusterCodes;
                            outputInsertCmd.Parameters[outputParamDictionary["@ALLLOCS"]].Value = theLocalCluster.AllClusterCodes;

                            // The row is inserted here, before the switch below chooses which
                            // clusters to return, so the database can hold more clusters than the
                            // arrays handed back.
                            outputInsertCmd.ExecuteNonQuery();
                        }
                    }
                }
            }

            switch (Globals.s_analysisClusterDetectionOptions.AnalysisType)
            {
                case ClusterAnalysisType.SimulatedProspective:
                    {
                        // Keep only the clusters with isolates on the current day, together with their locations
                        for (int k = 1, loopTo7 = Information.UBound(theLocalSaTScanClusters, 1); k <= loopTo7; k++)
                        {
                            // Recounts the current day's isolates over all of this cluster's
                            // location records; only clusters with a positive total are appended,
                            // together with every one of their location records.
                            int totalCases = 0;
                            ref SaTScanCluster theThisCluster = ref theLocalSaTScanClusters[k];
                            for (int j = 1, loopTo8 = Information.UBound(theNewSaTScanLocations, 1); j <= loopTo8; j++)
                            {
                                if (theThisCluster.ClusterNum == theNewSaTScanLocations[j].ClusterNum)
                                {
                                    if (theSaTScanCodesCollection.ContainsKey(theNewSaTScanLocations[j].Location))
                                    {
                                        int theLocationIndex = theSaTScanCodesCollection[theNewSaTScanLocations[j].Location];
                                        totalCases += theNumIsolatesByCodeByDay[theCurrentDay, theLocationIndex];
                                    }
                                }
                            }

                            if (totalCases > 0)
                            {
                                // Appends to the caller's arrays rather than replacing them, so
                                // results gathered by earlier calls are kept; the caller must pass
                                // non-null arrays.
                                Array.Resize(ref theSaTScanClusters, Information.UBound(theSaTScanClusters, 1) + 1 + 1);
                                theSaTScanClusters[Information.UBound(theSaTScanClusters, 1)] = theLocalSaTScanClusters[k];
                                for (int j = 1, loopTo9 = Information.UBound(theNewSaTScanLocations, 1); j <= loopTo9; j++)
                                {
                                    if (theThisCluster.ClusterNum == theNewSaTScanLocations[j].ClusterNum)
                                    {
                                        Array.Resize(ref theSaTScanLocations, Information.UBound(theSaTScanLocations, 1) + 1 + 1);
                                        theSaTScanLocations[Information.UBound(theSaTScanLocations, 1)] = theNewSaTScanLocations[j];
                                    }
                                }
                            }
                        }

                        break;
                    }

                case ClusterAnalysisType.Prospective:
                case ClusterAnalysisType.Retrospective:
                    {
                        // ToArray gives the caller new copies, including the slot-0 placeholder,
                        // and fully replaces whatever arrays were passed in.
                        theSaTScanLocations = theNewSaTScanLocations.ToArray();
                        theSaTScanClusters = theLocalSaTScanClusters.ToArray();
                        break;
                    }

                default:
                    {
                        // Any other analysis type ends here, after its rows have already been
                        // inserted above.
                        throw new ArgumentException("Unknown Cluster Analysis type.");
                    }
            }
        }

        /// <summary>
        /// Returns true when the batch process succeeds and the output file exists in the temporary
        /// folder, or whenever the analysis is SimulatedProspective. Any exception is passed to the
        /// error handler and returns false.
        /// </summary>
        private static bool SaTScanRun(string parameterFile, string outputFile, bool displayMessages, DateTime startDate, DateTime endDate, int maxTemporalSize)
        {
            try
            {
                // The shared display flag is set before the run so it reflects this call's choice.
                modAnalysisRoutines.m1_DisplayMessages = displayMessages;
                string theExePath = Globals.ApplicationPath;

                // The parameter file is resolved against the temporary folder and quoted, so paths
                // with spaces reach the process as one argument.
                parameterFile = (Globals.TemporaryFilesPath + parameterFile).Quote();

                // The 64-bit executable is used only when the setting allows it and the operating
                // system is 64-bit; otherwise the 32-bit one runs.
                if (Settings.Default.Allow64BitSaTScan && Environment.Is64BitOperatingSystem)
                {
                    theExePath += SaTScanBatch64Exe;
                }
                else
                {
                    theExePath += SaTScanBatch32Exe;
                }

                theExePath = theExePath.Quote();
                // The quoted parameter file comes first, followed by the switches; for example,
                // maxTemporalSize 30 makes the line end in "--MaxTemporalSize 30".
                string args = string.Format("{0} --StartDate {1} --EndDate {2} --MaxTemporalSize {3}", parameterFile, startDate.ToSaTScanString(), endDate.ToSaTScanString(), maxTemporalSize);

                string lastMessage = string.Empty; // holds the last message output by SaTScan (if present)
                // Because && binds tighter than ||, a SimulatedProspective analysis yields true
                // even when the process fails or writes no file.
                bool satscanResult = RunSaTScanProcess(theExePath, args, ref lastMessage) && (File.Exists(Globals.TemporaryFilesPath + outputFile)) || Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.SimulatedProspective; // prospective analysis may not return any report because it's by definition restricted to signals and clusters
                // Nothing is shown when messages are off, the run succeeded, or the user
                // cancelled. Otherwise the process's last message is preferred over the generic
                // text.
                if (displayMessages && !satscanResult && !Globals.CancelAnalysis)
                {
                    if (!string.IsNullOrEmpty(lastMessage))
                    {
                        MessageBox.Show(lastMessage, TorroTec.Properties.Resources.NonTranslatedResources.SaTScan);
                    }
                    else
                    {
                        MessageBox.Show(TorroTec_Resources.Resources.SaTScanEncounteredAProblemWhenPerformingTheAnalysis, TorroTec.Properties.Resources.NonTranslatedResources.SaTScan);
                    }
                }

                return satscanResult;
            }
            catch (Exception ex)
            {
                // The flag returned by the error handler through ldemp becomes the
                // user-cancellation state.
                var ldemp = false;
                modMiscellaneous.SystemErrorHandler(ex, "SaTScanRun", "modSatScanRoutines", false, ref ldemp, false);
                Globals.s_userRequestedCancellation = ldemp;
            }

            // Reached only after an exception has been caught and handled.
            return false;
        }
    }
}
