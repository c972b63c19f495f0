/*
 * Runs one cluster-detection analysis from start to finish. It exports the current isolate
 * recordset as a tab-delimited cases file and derives the study period from the dataset's date
 * range and the cluster options. It then builds the location input for the scan tool: a geo file
 * generated from the data, a user coordinates file, or a neighbors file with generated
 * meta-locations. Finally it writes a parameter file, runs the tool and passes its output to
 * SaTScanRetrieveResults, which inserts into the output table inside a single transaction.
 * Retrospective runs once, Prospective runs once over a baseline window, and SimulatedProspective
 * runs once per day with the window's end date moving forward. The static fields
 * s_saTScanSimulationStartDate, s_metaLocations, s_saTScanCodesDictionary and
 * s_saTScanNumIsolatesByCodeByDay are set here and shared with the helpers, and
 * Globals.CancelAnalysis is checked between steps.
 */
#pragma warning disable IDE0079
#pragma warning disable IDE0028
#pragma warning disable QL0003
#pragma warning disable QL0004
#pragma warning disable QL0005
#pragma warning disable QL0014
#pragma warning disable QL0015
#pragma warning disable QL0017

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;
using DataTable = System.Data.DataTable;
using Directory = System.IO.Directory;
using File = System.IO.File;
using Path = System.IO.Path;

using static CALNEVIO.modAnalysisRoutines;

namespace CALNEVIO {
    internal static partial class modSatScanRoutines {
        /// <summary>
        /// The two ref arrays are replaced with fresh one-element arrays before any results are
        /// gathered. localGeoFileType and localUseMetaFile can be changed here: type 2 falls back
        /// to type 0 when no meta-location group has two or more members, and the caller sees that
        /// change. metaPatterns is only assigned on the meta-file path that does not replicate the
        /// older behavior.
        /// </summary>
        public static void SaTScanCreateFilesAndRun(ref SaTScanCluster[] TheSaTScanClusters, ref SaTScanSignal[] TheSaTScanLocations, SQLiteConnection connection, string outputTable, DataField[] outputFields,
            ref int localGeoFileType, ref bool localUseMetaFile, ref Dictionary<string, Dictionary<string, HashSet<string>>> metaPatterns)
        {
            DateTime dtmSaTScanStartDate = default, dtmSaTScanEndDate = default;
            DateTime dtmMinDateInDataset = default, dtmMaxDateInDataset = default;
            DateTime dtmMinStudyPeriodDateInDataset = default;
            // Set by CheckScanDates and passed into both the parameter file and SaTScanRun, so
            // every run is tagged with the latest value.
            int scanIterationNumber = 0;
            // A ref local, so every read below sees the global options directly rather than a copy
            // taken at this point.
            ref ClusterAlertOptions analysisClusterDetectionOptions = ref Globals.s_analysisClusterDetectionOptions;
            string strTempRecordsetName = modDatabaseTools.GetIsolateRecordsetName();
            DataField[] ofDesignatedFields = Array.Empty<DataField>(); DataFieldOtherInfo[] ofAdditionalFieldsInfo = Array.Empty<DataFieldOtherInfo>();
            int reportType = 0;
            int profileDrugsTotalPrevious = 0;
            string summaryPaneSetting = "";
            DateTime lowCoverageDateOne = DateTime.MinValue, lowCoverageDateTwo = DateTime.MinValue;
            // Fills the designated and additional field lists and the recordset name that the
            // export call below relies on. It must run before SaveRecordsetToFile.
            modReports.DefineOutputDataFields(ref strTempRecordsetName, ref modAnalysisRoutines.m1_AnalysisLabDataFields, ref ofDesignatedFields, ref ofAdditionalFieldsInfo,
                ref modAnalysisRoutines.m1_SummaryColumnHeadings, ref reportType, ref modAnalysisRoutines.m1_ProfileDrugsTotalCurrent, ref profileDrugsTotalPrevious,
                ref summaryPaneSetting, ref lowCoverageDateOne, ref lowCoverageDateTwo, true);

            string strDateField;
            string strVariableOne = string.Empty, strVariableTwo = string.Empty, strVariableThree = string.Empty;
            int profileColumnsIndex = 0;
            // A row variable index of -1 selects the resistance-profile column instead of a lab
            // data field. profileColumnsIndex records the position (1 to 3) that holds it, and the
            // last match wins. For example, if variables 1 and 3 are both -1, the index ends at 3.
            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 == -1) {
                strVariableOne = CommonFields.ResistanceProfiles.Profile;
                profileColumnsIndex = 1;
            }
            else { strVariableOne = Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable1].dbName; }
            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 == -1) {
                strVariableTwo = CommonFields.ResistanceProfiles.Profile;
                profileColumnsIndex = 2;
            }
            else { strVariableTwo = Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName; }
            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable3 == -1) {
                strVariableThree = CommonFields.ResistanceProfiles.Profile;
                profileColumnsIndex = 3;
            }
            else { strVariableThree = Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName; }
            // The summary column variable supplies the date field. It drives both the export and
            // the min/max date query.
            strDateField = Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryColumnVariable].dbName;

            // Runs before any input file is written, so the cleanup cannot remove files this run
            // depends on.
            SaTScanCleanupFiles(bFinalCleanup: true);

            Dictionary<string, string>? profileDescriptions = null;
            // Profile descriptions are only built when one of the three row variables is the
            // profile column. Otherwise null is passed through to SaTScanRetrieveResults.
            if (profileColumnsIndex > 0) { profileDescriptions = modAnalysisRoutines.ResistanceProfileRoutines.GenerateProfileDescriptionDictionary(connection, strTempRecordsetName); }
            string saTScanTempPath = Globals.TemporaryFilesPath;
            string saTScanCasesFilename = Globals.TempFileSaTScanCasesFile;
            string fileFormat = DataFileFormats.SaTScan;
            int exportType = 1;
            bool[] sortOrder = Array.Empty<bool>();
            string primaryIdField = string.Empty;
            float contactIdField = 0, admitDateField = 0, dischargeDateField = 0, birthDateField = 0;
            float unitField = 0, neighborUnitField = 0;
            string[] extraFieldNames = Array.Empty<string>();
            int ageField = 0, sexField = 0, patientLocationTypeField = 0;
            float organismNameField = 0, episodeField = 0, specimenTypeField = 0;
            bool foundResults = false;
            var connection2 = connection;
            var advancedExport = false;
            DateTime sessionStartTimestamp = default, sessionEndTimestamp = default, filterStartTimestamp = default, generatedTimestamp = default;
            string calnevioExportFilterGroup = string.Empty;
            var hasFilters = false;
            int reportFieldIndex = 0;

            // Writes the recordset in scan-tool format to the cases file in the temporary folder,
            // keyed by the three row variables and the date field. The code below reads each row
            // back as three tab-separated fields, with the location first and a yyyy/M/d date
            // last.
            modDatabaseTools.SaveRecordsetToFile(connection2, null, ref strTempRecordsetName, ref saTScanTempPath, ref saTScanCasesFilename, ref fileFormat, advancedExport,
                ref ofDesignatedFields, ref ofAdditionalFieldsInfo, ref sortOrder, ref exportType,
                ref primaryIdField, ref contactIdField, ref admitDateField, ref dischargeDateField, ref birthDateField,
                ref unitField, ref neighborUnitField, ref extraFieldNames,
                ref ageField, ref sexField, ref patientLocationTypeField,
                ref organismNameField, ref episodeField, ref specimenTypeField,
                ref strVariableOne, ref strVariableTwo, ref strVariableThree, ref strDateField, ref foundResults,
                sessionStartTimestamp, calnevioExportFilterGroup, hasFilters, sessionEndTimestamp, filterStartTimestamp, reportFieldIndex, generatedTimestamp, false);

            string geoFileName = string.Empty;
            string geoFileTempPath = string.Empty;

            // The dataset's earliest and latest dates bound whatever study period the options ask
            // for. Both are read from the exported recordset.
            using (var sqliteCommand = new SQLiteCommand($@"SELECT MIN([{strDateField}]) AS [MIN_DATE], MAX([{strDateField}]) AS [MAX_DATE] FROM [{strTempRecordsetName}]", connection2)) {
                using (var sqliteDataReader = sqliteCommand.ExecuteReader()) { if (sqliteDataReader.Read()) { dtmMinDateInDataset = DatabaseHelper.NullSafeSQLiteDate(sqliteDataReader["MIN_DATE"]); dtmMaxDateInDataset = DatabaseHelper.NullSafeSQLiteDate(sqliteDataReader["MAX_DATE"]); } }
            }

            // indDateExceedsMaximumForPeriod becomes true when clamping leaves the begin date
            // after the end date, and the method then returns before any location file is built.
            var dtmStudyPeriodBeginDate = DateTime.MinValue; var dtmStudyPeriodEndDate = DateTime.MinValue; var indDateExceedsMaximumForPeriod = false;
            // Type 0 takes the dataset's own bound and type 1 the user's date. Any other value
            // leaves DateTime.MinValue, which the clamp below lifts to the dataset minimum.
            switch (analysisClusterDetectionOptions.StartDateType) {
                case 0: { dtmStudyPeriodBeginDate = dtmMinDateInDataset; break; }
                case 1: { dtmStudyPeriodBeginDate = analysisClusterDetectionOptions.StartDate; break; }
            }
            switch (analysisClusterDetectionOptions.EndDateType) {
                case 0: { dtmStudyPeriodEndDate = dtmMaxDateInDataset; break; }
                case 1: { dtmStudyPeriodEndDate = analysisClusterDetectionOptions.EndDate; break; }
            }
            // The requested period is clamped into the data range. For example, a request for day
            // 0 to day 90 on data covering day 10 to day 60 becomes day 10 to day 60.
            if (dtmStudyPeriodBeginDate < dtmMinDateInDataset) { dtmStudyPeriodBeginDate = dtmMinDateInDataset; }
            if (dtmStudyPeriodEndDate > dtmMaxDateInDataset) { dtmStudyPeriodEndDate = dtmMaxDateInDataset; }
            if (dtmStudyPeriodBeginDate > dtmStudyPeriodEndDate) { indDateExceedsMaximumForPeriod = true; }

            // Chooses the window passed to the scan tool. Retrospective uses the whole study
            // period. Prospective looks back from the study end date. SimulatedProspective only
            // fixes the first simulated day, and each daily window is computed later.
            switch (analysisClusterDetectionOptions.AnalysisType) {
                case ClusterAnalysisType.Retrospective: {
                        dtmSaTScanStartDate = dtmStudyPeriodBeginDate;
                        dtmSaTScanEndDate = dtmStudyPeriodEndDate;
                        dtmMinStudyPeriodDateInDataset = dtmSaTScanStartDate;
                        break;
                    }
                case ClusterAnalysisType.Prospective: {
                        dtmSaTScanEndDate = dtmStudyPeriodEndDate;
                        // Negative offset, so AddDays below moves back from the end date by the
                        // baseline length.
                        var iDaysRequestedBaseline = 0 - analysisClusterDetectionOptions.NumberOfBaselineDays;
                        // With the replicate setting, the window is shortened by one day so that
                        // the inclusive window holds exactly the baseline length. For example, a
                        // baseline of 56 gives start = end − 55, which is 56 days counting both
                        // ends.
                        if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56Baseline) { iDaysRequestedBaseline += 1; }
                        dtmSaTScanStartDate = dtmSaTScanEndDate.AddDays(iDaysRequestedBaseline);
                        if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56Baseline) {
                            // Only this replicate path clamps the start to the first dataset date.
                            // The path that uses the first isolate substitutes a stored minimum
                            // date instead.
                            if (dtmSaTScanStartDate < dtmMinDateInDataset) { dtmSaTScanStartDate = dtmMinDateInDataset; }
                        }
                        else if (CALNEVIO.Properties.Settings.Default.UseFirstIsolateForProSimPro && Globals.SaTScanProspectiveMinDate != DateTime.MinValue) {
                            dtmSaTScanStartDate = Globals.SaTScanProspectiveMinDate;
                        }
                        // Also recorded as the simulation start for Prospective, so the shared
                        // field is valid for either prospective type.
                        s_saTScanSimulationStartDate = dtmSaTScanStartDate;
                        dtmMinStudyPeriodDateInDataset = dtmSaTScanStartDate;
                        break;
                    }
                case ClusterAnalysisType.SimulatedProspective: {
                        // The first simulated end date is the study period's begin date. Each
                        // iteration's start date is derived from its end date further down.
                        s_saTScanSimulationStartDate = dtmStudyPeriodBeginDate;
                        dtmMinStudyPeriodDateInDataset = s_saTScanSimulationStartDate;
                        break;
                    }
            }

            // Stops before any location file is written if the user cancelled, the period is
            // empty, or no start date could be set.
            if (Globals.CancelAnalysis || indDateExceedsMaximumForPeriod || dtmMinStudyPeriodDateInDataset == DateTime.MinValue) { return; }
            // Only geo type 2 uses meta-locations. This may still be turned off below if no meta
            // group qualifies.
            localUseMetaFile = localGeoFileType == 2;
            List<string> saTScanLocationFieldNames = new(); // ordered by order in parameters
            // Multinomial methods keep only the first variable as the location. All other methods
            // combine up to three non-blank variables, both in the SQL column list and in the
            // field-name list used for formatting.
            string sQLSortFields = $"[{strVariableOne}]";
            saTScanLocationFieldNames.Add(strVariableOne);
            if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.SpatialMultinomial && Globals.s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.TemporalMultinomial
                                                                                                                     && Globals.s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.SpaceTimeMultinomial) {
                if (!string.IsNullOrWhiteSpace(strVariableTwo)) { sQLSortFields += $", [{strVariableTwo}]"; saTScanLocationFieldNames.Add(strVariableTwo); }
                if (!string.IsNullOrWhiteSpace(strVariableThree)) { sQLSortFields += $", [{strVariableThree}]"; saTScanLocationFieldNames.Add(strVariableThree); }
            }

            // Type 0 builds a geo file from the data, type 1 uses the user's latitude/longitude
            // file as given, and type 2 builds neighbors and meta-location files.
            switch (localGeoFileType) {
                case 0: {
                        geoFileTempPath = Globals.TemporaryFilesPath;
                        geoFileName = Globals.TempFileSaTScanGeoFile;
                        SaTScanMakeGeoFile(connection, strTempRecordsetName, geoFileTempPath, geoFileName, strVariableOne, strVariableTwo, strVariableThree, dtmMinStudyPeriodDateInDataset);
                        break;
                    }
                case 1: {
                        geoFileTempPath = Globals.s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFilePath;
                        geoFileName = Globals.s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFileName;
                        break;
                    }
                case 2: {
                        // Builds the neighbors file as a cross product of the distinct
                        // first-variable and second-variable values, with meta-locations appended
                        // in the same form.
                        if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56BehaviorMetaFiles) {
                            // create neighbors file from data's three fields
                            string[] saTScanLocations = new string[1];
                            // The arrays are one-based: slot 0 is left empty, and each row grows
                            // the array by one before its value is stored at the next index.
                            using (var sqliteCommand = new SQLiteCommand($@"SELECT DISTINCT [{strVariableOne}] FROM [{strTempRecordsetName}] ORDER BY [{strVariableOne}]", connection)) {
                                using var sqliteDataReader = sqliteCommand.ExecuteReader();
                                var intLocationIndex = 0;
                                while (sqliteDataReader.Read()) {
                                    Array.Resize(ref saTScanLocations, Information.UBound(saTScanLocations, 1) + 1 + 1);
                                    intLocationIndex += 1;
                                    string location = DatabaseHelper.NullSafeString(sqliteDataReader[strVariableOne]).Trim();
                                    // Each value is formatted using only the first field's name,
                                    // matching how it will be joined with the second component.
                                    location = FormatSaTScanLocation(location, new List<string> { saTScanLocationFieldNames[0] });
                                    saTScanLocations[intLocationIndex] = location;
                                }
                            }

                            // Stays as just the empty slot 0 when there is no second variable, so
                            // the cross product below only runs when two fields are in use.
                            string[] neighborLocations = new string[1];
                            if (!string.IsNullOrEmpty(strVariableTwo)) {
                                using (var sqliteCommand = new SQLiteCommand($@"SELECT DISTINCT [{strVariableTwo}] FROM [{strTempRecordsetName}] ORDER BY [{strVariableTwo}]", connection)) {
                                    using var sqliteDataReader = sqliteCommand.ExecuteReader();
                                    var intLocationIndex = 0;
                                    while (sqliteDataReader.Read()) {
                                        Array.Resize(ref neighborLocations, Information.UBound(neighborLocations, 1) + 1 + 1);
                                        intLocationIndex += 1;
                                        string location = DatabaseHelper.NullSafeString(sqliteDataReader[strVariableTwo]).Trim();
                                        location = FormatSaTScanLocation(location, new List<string> { saTScanLocationFieldNames[1] });
                                        neighborLocations[intLocationIndex] = location;
                                    }
                                }
                            }

                            // With one field, each location is written on its own line. With two
                            // fields, every first value is paired with every second value. For
                            // example, A and B with X and Y give A:X, A:Y, B:X and B:Y. Three
                            // fields are rejected with NotSupportedException.
                            string toWrite = string.Join(Environment.NewLine, saTScanLocations.Skip(1).Select(componentOne => {
                                if (saTScanLocationFieldNames.Count == 1) { return componentOne; }
                                if (saTScanLocationFieldNames.Count == 2) {
                                    return string.Join(Environment.NewLine, neighborLocations.Skip(1).Select(componentTwo => string.Join(Conversions.ToString(':'), componentOne, componentTwo)));
                                }

                                throw new NotSupportedException($"Invalid number of fields requested: {saTScanLocationFieldNames.Count}");
                            }));

                            // Loads the meta-location definitions from the configured file into
                            // the shared s_metaLocations array, whose slot 0 is skipped like the
                            // other one-based arrays.
                            ReadMetaLocations(ref Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath, ref Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName, ref s_metaLocations);
                            // Meta-location codes are expanded exactly like ordinary locations, so
                            // with two fields each meta code is paired with every second-variable
                            // value.
                            string toAppendWMetaLocs = string.Join(Environment.NewLine, s_metaLocations.Skip(1).Select(metaLoc => {
                                if (saTScanLocationFieldNames.Count == 1) { return metaLoc.MetaLocation; }
                                if (saTScanLocationFieldNames.Count == 2) {
                                    return string.Join(Environment.NewLine, neighborLocations.Skip(1).Select(componentTwo => string.Join(Conversions.ToString(':'), metaLoc.MetaLocation, componentTwo)));
                                }

                                throw new NotSupportedException($"Invalid number of fields requested: {saTScanLocationFieldNames.Count}");
                            }));
                            // The newline between the two sections is only written when
                            // meta-locations exist, so the file never ends with an empty line.
                            using (var outStream = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileSaTScanNeighborsFile)) {
                                outStream.Write(toWrite);
                                if (!string.IsNullOrEmpty(toAppendWMetaLocs)) { outStream.WriteLine(); outStream.Write(toAppendWMetaLocs); }
                            }

                            // add a TempSaTScanGeneratedMetaFile for all of the possibilities, used when there are 2 fields.
                            if (saTScanLocationFieldNames.Count == 2) {
                                // Each line defines one meta-location per second-variable value as
                                // the list of its components suffixed with that value. For
                                // example, meta M with components A and B and neighbor X gives
                                // "M:X = A:X, B:X".
                                using (var outStream = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempSaTScanGeneratedMetaFile)) {
                                    // for each first metaloc ...
                                    for (int metaLocIdx = 1, loopTo = Information.UBound(s_metaLocations, 1); metaLocIdx <= loopTo; metaLocIdx++) {
                                        for (int neighborLocIdx = 1, loopTo1 = Information.UBound(neighborLocations, 1); neighborLocIdx <= loopTo1; neighborLocIdx++) {
                                            outStream.Write($"{s_metaLocations[metaLocIdx].MetaLocation}:{neighborLocations[neighborLocIdx]} = ");
                                            for (int metaComponentIdx = 1, loopTo2 = Information.UBound(s_metaLocations[metaLocIdx].MetaLocationComponents, 1); metaComponentIdx <= loopTo2; metaComponentIdx++) {
                                                if (!s_metaLocations[metaLocIdx].MetaLocationComponents[metaComponentIdx].StartsWith("[")) {
                                                    var formatted = string.Join(Conversions.ToString(':'), s_metaLocations[metaLocIdx].MetaLocationComponents[metaComponentIdx], neighborLocations[neighborLocIdx]); outStream.Write(formatted);
                                                }
                                                else {
                                                    var metaLocationRenamedOnly = string.Join(Conversions.ToString(':'), s_metaLocations[metaLocIdx].MetaLocationComponents[metaComponentIdx],
                                                        neighborLocations[neighborLocIdx]); outStream.Write(metaLocationRenamedOnly);
                                                }

                                                // A separator is written after every component
                                                // except the last one in each definition.
                                                if (metaComponentIdx < Information.UBound(s_metaLocations[metaLocIdx].MetaLocationComponents, 1)) { outStream.Write(", "); }
                                            }

                                            outStream.WriteLine();
                                        } // neighborLocIdx (variableTwoProfile)
                                    } // metaLocIdx (variableOneProfile)
                                }
                            }
                        }
                        else {
                            // create neighbors file from data's three fields
                            var localMetaPatterns = new Dictionary<string, Dictionary<string, HashSet<string>>>();
                            // One-based like the arrays above: slot 0 stays empty and filling
                            // starts at index 1.
                            string[] primaryLocations = new string[1];

                            ReadMetaLocations(ref Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath, ref Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName, ref s_metaLocations);
                            // When no renamed-units file is configured, an empty map is passed to
                            // the location mapping.
                            var renamedUnits = (!string.IsNullOrEmpty(Globals.s_analysisClusterDetectionOptions.RenamedUnitsFile))
                                ? ClusterRenamedUnit.ReadRenamedUnitsFile(Globals.s_analysisClusterDetectionOptions.RenamedUnitsFile)
                                : new Dictionary<string, ClusterRenamedUnit>();

                            // A one-element field list for multinomial methods, whose location is
                            // built from the first variable alone.
                            var saTScanPrimaryNeighborFieldNames = new List<string> { (string)saTScanLocationFieldNames.First() }; // select only the first in this iteration
                            // Selects every distinct combination of the location columns. For
                            // multinomial methods sQLSortFields holds only the first variable.
                            var commandToCreateLocationNeighborsList = $"SELECT DISTINCT {sQLSortFields} FROM [{strTempRecordsetName}]";
                            using (var sqliteCommand = new SQLiteCommand(commandToCreateLocationNeighborsList, connection)) {
                                using var sqliteDataReader = sqliteCommand.ExecuteReader();
                                var intLocationIndex = 1;
                                while (sqliteDataReader.Read()) {
                                    Array.Resize(ref primaryLocations, Information.UBound(primaryLocations, 1) + 1 + 1);
                                    string variableOneValue;
                                    if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial
                                        || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial
                                        || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial) {
                                        // multinomial: first location field only
                                        variableOneValue = DetermineSaTScanLocationWithUnitMapping(sqliteDataReader, saTScanPrimaryNeighborFieldNames, renamedUnits);
                                        variableOneValue = FormatSaTScanLocation(variableOneValue, saTScanPrimaryNeighborFieldNames);
                                    }
                                    else {
                                        // poisson or uniform: all location fields
                                        variableOneValue = DetermineSaTScanLocationWithUnitMapping(sqliteDataReader, saTScanLocationFieldNames, renamedUnits);
                                        variableOneValue = FormatSaTScanLocation(variableOneValue, saTScanLocationFieldNames);
                                    }

                                    // The full formatted location is stored before it is split.
                                    // The neighbors file therefore lists complete codes such as
                                    // "A:X", while the meta grouping below works on the first part
                                    // only.
                                    primaryLocations[intLocationIndex] = variableOneValue;
                                    var theRestOfTheCode = string.Empty;
                                    // Splits at the first colon. For example, "A:X" gives the
                                    // primary part "A" and the remainder ":X", with the colon
                                    // kept. A single-field location has an empty remainder.
                                    if (variableOneValue.Contains(Conversions.ToString(':'))) { theRestOfTheCode = variableOneValue.Substring(variableOneValue.IndexOf(':')); variableOneValue = variableOneValue.Substring(0, variableOneValue.IndexOf(':')); }
                                    // Each meta-location that lists this primary part as a
                                    // component (compared in upper case) collects it under the
                                    // matching remainder. For example, with meta M made of A and
                                    // B, rows A:X, B:X and A:Y give M → {":X": {A, B}, ":Y": {A}}.
                                    s_metaLocations
                                        .Skip(1) // skip dummy at [0]
                                        .Where(m => m.MetaLocationComponents.Skip(1).Any(mc => (mc.NullSafeUpperInvariant() ?? "") == (variableOneValue.NullSafeUpperInvariant() ?? ""))).Select(m => m.MetaLocation).ToList()
                                        .ForEach(metaCode => {
                                            if (localMetaPatterns.ContainsKey(metaCode)) {
                                                if (localMetaPatterns[metaCode].ContainsKey(theRestOfTheCode)) {
                                                    localMetaPatterns[metaCode][theRestOfTheCode].Add(variableOneValue);
                                                }
                                                else {
                                                    var valSet = new HashSet<string> { variableOneValue };
                                                    localMetaPatterns[metaCode].Add(theRestOfTheCode, valSet);
                                                }
                                            }
                                            else {
                                                var valSet = new HashSet<string> { variableOneValue };
                                                var restOfCodeToSet = new Dictionary<string, HashSet<string>> { { theRestOfTheCode, valSet } };
                                                localMetaPatterns.Add(metaCode, restOfCodeToSet);
                                            }
                                        });

                                    intLocationIndex++;
                                }
                            }

                            // Collects the distinct written locations for the population file,
                            // because different rows can map to the same location code.
                            var uniqueNeighborLocations = new HashSet<string>();
                            using (var outStream = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileSaTScanNeighborsFile)) {
                                foreach (var neighbor in primaryLocations.Skip(1)) { outStream.WriteLine(neighbor); uniqueNeighborLocations.Add(neighbor); }
                                foreach (var geoMetaLocationPair in localMetaPatterns) {
                                    // Only groups with at least two members become meta-locations.
                                    // In the example above, "[M]:X" is written and ":Y" is skipped
                                    // because it holds only A. Brackets already in the key are
                                    // stripped first so they are not doubled.
                                    foreach (var locationWStringIterated in geoMetaLocationPair.Value.Where(s => s.Value.Count > 1)) {
                                        var printedMetaLocationSection = string.Format("[{0}]{1}", geoMetaLocationPair.Key.Replace("[", string.Empty).Replace("]", string.Empty), locationWStringIterated.Key);
                                        outStream.WriteLine(printedMetaLocationSection);
                                    }
                                }
                            }

                            // Only SpaceTimePoisson gets a population file. Every location
                            // receives the same population of 100, dated at the start of the study
                            // period.
                            if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson) {
                                var populationFileDateText = dtmMinStudyPeriodDateInDataset.ToSaTScanString();
                                var populationFileText = string.Join(Environment.NewLine, uniqueNeighborLocations.Select(l => string.Join("\t", l, populationFileDateText, 100)));
                                using (var outStream = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileSaTScanPopulationFile)) {
                                    outStream.WriteLine(populationFileText);
                                }
                            }

                            // meta file: temp
                            bool someMetaPatternPresent = false;
                            // Writes one definition per qualifying group, for example "[M]:X =
                            // A:X,B:X". The flag records whether any line was written at all.
                            using (var outStream = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempSaTScanGeneratedMetaFile)) {
                                foreach (var filteredMetaGroup in localMetaPatterns) {
                                    foreach (var locationWStringIterated in filteredMetaGroup.Value.Where(s => s.Value.Count > 1)) {
                                        if (!someMetaPatternPresent) { someMetaPatternPresent = true; }
                                        var joinedNeighborsForMetaName = string.Join(",", locationWStringIterated.Value.Select(loc => $"{loc}{locationWStringIterated.Key}"));
                                        outStream.WriteLine($"[{filteredMetaGroup.Key.Replace("[", string.Empty).Replace("]", string.Empty)}]{locationWStringIterated.Key} = {joinedNeighborsForMetaName}");
                                    }
                                }
                            }

                            // if nothing written, revert to geo coordinates behavior:
                            if (!someMetaPatternPresent) {
                                localUseMetaFile = false;
                                localGeoFileType = 0;
                                geoFileTempPath = Globals.TemporaryFilesPath;
                                geoFileName = Globals.TempFileSaTScanGeoFile;
                                SaTScanMakeGeoFile(connection, strTempRecordsetName, geoFileTempPath, geoFileName, strVariableOne, strVariableTwo, strVariableThree, dtmMinStudyPeriodDateInDataset);
                            }
                            // make it available for review
                            metaPatterns = localMetaPatterns;
                        }

                        break;
                    }
            }

            // The shared results start as one-element arrays, and results are added by
            // SaTScanRetrieveResults.
            TheSaTScanClusters = new SaTScanCluster[1];
            TheSaTScanLocations = new SaTScanSignal[1];

            if (Globals.CancelAnalysis) { return; }
            var saTScanNumReplications = Globals.s_analysisClusterDetectionOptions.NumMonteCarloSimulations;
            var intIterationsSkipped = 0;

            var outputFieldsDictionary = new Dictionary<string, int>();

            // A single insert command and a single transaction serve every run below. Results are
            // committed only after the whole analysis branch finishes. An early return leaves the
            // transaction uncommitted, so rows inserted before it are not kept.
            using (var insertResultsCommand = SQLite_Database.CreateInsertCommand(connection, outputTable, outputFields, ref outputFieldsDictionary)) {
                using (var insertResultsTransaction = connection.BeginTransaction()) {
                    switch (Globals.s_analysisClusterDetectionOptions.AnalysisType) {
                        case ClusterAnalysisType.Retrospective: {
                                // Maps each parsable date in the cases file to the set of
                                // locations seen on it. Rows without exactly three fields or with
                                // a date not in yyyy/M/d form are ignored.
                                var saTScanIsolatesByTestDate = new Dictionary<DateTime, HashSet<string>>();
                                using (var inputRows = new StreamReader(Globals.TemporaryFilesPath + Globals.TempFileSaTScanCasesFile)) {
                                    while (!inputRows.EndOfStream) {
                                        var inputRow = inputRows.ReadLine();
                                        var testDate = DateTime.MinValue;
                                        var parsedRow = inputRow.Split("\t".First());
                                        if (parsedRow.Count() == 3 && DateTime.TryParseExact(parsedRow[2], "yyyy/M/d", null, System.Globalization.DateTimeStyles.None, out testDate)) {
                                            if (saTScanIsolatesByTestDate.ContainsKey(testDate)) { saTScanIsolatesByTestDate[testDate].Add(parsedRow[0]); } else { var newHashSet = new HashSet<string> { parsedRow[0] }; saTScanIsolatesByTestDate.Add(testDate, newHashSet); }
                                        }
                                    }
                                }

                                // True when the whole cases file has fewer than two distinct
                                // locations. In that case the date check and the run are skipped,
                                // because the break below exits the analysis switch.
                                var onlyAZeroOrSoFoundDistinctLocationOnDate = !(2 <= saTScanIsolatesByTestDate.SelectMany(dateAndLocations => dateAndLocations.Value).Distinct().Count()); // does not include metadata
                                // CheckScanDates can also set the flag and updates
                                // scanIterationNumber for the parameter file.
                                if (!onlyAZeroOrSoFoundDistinctLocationOnDate) { CheckScanDates(ref scanIterationNumber, dtmSaTScanStartDate, dtmSaTScanEndDate, strDateField, ref onlyAZeroOrSoFoundDistinctLocationOnDate); }
                                if (Globals.CancelAnalysis) { return; } // user canceled date and days agreement
                                if (onlyAZeroOrSoFoundDistinctLocationOnDate) { break; }

                                // Points the tool at every input built above and uses the window
                                // and iteration number chosen earlier.
                                SaTScanCreateParameterFileVersion_9_7_0(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanCasesFile, localUseMetaFile, localGeoFileType, geoFileTempPath, geoFileName, Globals.TemporaryFilesPath, Globals.TempFileSaTScanNeighborsFile, Globals.TemporaryFilesPath, Globals.TempSaTScanGeneratedMetaFile, Globals.TempFileSaTScanOutputFile, dtmSaTScanStartDate, dtmSaTScanEndDate, scanIterationNumber, saTScanNumReplications, Globals.TemporaryFilesPath, Globals.TempFileSaTScanPopulationFile);

                                if (!Globals.CancelAnalysis) {
                                    SaTScanReportProgress(true, TorroTec.Properties.Resources.NonTranslatedResources.SaTScan, -1);
                                    // A failed run is treated as a cancellation, and the method
                                    // returns before the results transaction is committed.
                                    Globals.CancelAnalysis = !SaTScanRun(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanOutputFile, m1_DisplayMessages, dtmSaTScanStartDate, dtmSaTScanEndDate, scanIterationNumber);
                                    if (Globals.CancelAnalysis) { return; }
                                }

                                // Retrospective results pass an empty code map, a 1×1 count array
                                // and day index 0.
                                s_saTScanCodesDictionary = new Dictionary<string, int>(); s_saTScanNumIsolatesByCodeByDay = new int[1, 1];
                                // SpatialMultinomial output is not parsed. The four output files
                                // are copied into the export folder with a shared timestamp
                                // prefix, and the break skips SaTScanRetrieveResults. Any output
                                // format other than Folder raises an exception.
                                if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial) {
                                    if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == (DataFileFormats.Folder ?? "")) {
                                        if (!Directory.Exists(Globals.s_analysisExportFiles.FirstExportFilePath)) { Directory.CreateDirectory(Globals.s_analysisExportFiles.FirstExportFilePath); }
                                        var timestampNow = DateTime.Now.ToString("yyyy-MM-dd-HH.mm.ss");
                                        File.Copy(Globals.TemporaryFilesPath + Globals.TempFileSaTScanOutputFile, Globals.s_analysisExportFiles.FirstExportFilePath + $"{timestampNow}_out.txt");
                                        File.Copy(Globals.TemporaryFilesPath + Globals.TempFileSaTScanColFile, Globals.s_analysisExportFiles.FirstExportFilePath + $"{timestampNow}_out.col.txt");
                                        File.Copy(Globals.TemporaryFilesPath + Globals.TempFileSaTScanSciFile, Globals.s_analysisExportFiles.FirstExportFilePath + $"{timestampNow}_out.sci.txt");
                                        File.Copy(Globals.TemporaryFilesPath + Globals.TempFileSaTScanGisFile, Globals.s_analysisExportFiles.FirstExportFilePath + $"{timestampNow}_out.gis.txt");
                                        break;
                                    }

                                    throw new Exception(Resources.SpatialMultinomialAnalysesMustUseOutputTypeFolder);
                                }

                                // Retrieve simulation results
                                SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertResultsCommand, outputFieldsDictionary, localUseMetaFile, s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, 0, Globals.s_analysisClusterDetectionOptions.AnalysisMethod, null, profileColumnsIndex, profileDescriptions);

                                break;
                            }

                        case ClusterAnalysisType.SimulatedProspective:
                        case ClusterAnalysisType.Prospective: {
                                s_saTScanCodesDictionary = new Dictionary<string, int>();
                                // The replicate setting shortens the baseline by one day, matching
                                // the prospective window set earlier.
                                var iDaysRequested = Globals.s_analysisClusterDetectionOptions.NumberOfBaselineDays;
                                if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56Baseline) { iDaysRequested -= 1; }
                                var intNumberOfDays = 0;
                                if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.Prospective) {
                                    // Inclusive length of the prospective window. For example,
                                    // start = end − 55 gives 56 days.
                                    intNumberOfDays = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, dtmSaTScanStartDate, dtmSaTScanEndDate) + 1);
                                }
                                else if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.SimulatedProspective) {
                                    // The simulation needs counts from one baseline before the
                                    // first simulated day up to the study end. For example, with
                                    // the simulation start at day 100, the study end at day 109
                                    // and a baseline of 56, counting begins at day 45, giving 65
                                    // days.
                                    intNumberOfDays = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, s_saTScanSimulationStartDate.AddDays(1 - iDaysRequested), dtmStudyPeriodEndDate) + 1);
                                }
                                // Rows are day indexes 0 to intNumberOfDays. Columns start with
                                // only the unused column 0 and grow as location codes appear.
                                s_saTScanNumIsolatesByCodeByDay = new int[intNumberOfDays + 1, 1];

                                var iAnalysisIterationNumber = 0;
                                var intSaTScanCodesDictionaryCount1 = 0;
                                var variableOneProfile = string.Empty;
                                var tempField = new string[4];
                                using (var inputRows = new StreamReader(Globals.TemporaryFilesPath + Globals.TempFileSaTScanCasesFile)) {
                                    while (!inputRows.EndOfStream) {
                                        var inputRow = inputRows.ReadLine();
                                        var intIndex = 0;
                                        // Fills tempField one-based from the tab-delimited row:
                                        // [1] is the location code and [3] is the date.
                                        Misc.ParseDelimitedLine(inputRow, "\t", false, ref intIndex, ref tempField, 3, true);
                                        variableOneProfile = tempField[1];
                                        var profileDateAsDate = Conversions.ToDate(tempField[3]);
                                        if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.Prospective) {
                                            // Day 1 is the window's start date. An isolate on the
                                            // end date gets index intNumberOfDays.
                                            iAnalysisIterationNumber = Convert.ToInt32((DateAndTime.DateDiff(DateInterval.Day, dtmSaTScanStartDate, profileDateAsDate) + 1));
                                        }
                                        else if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.SimulatedProspective) {
                                            // Measures days from the first counted day of the
                                            // simulation, simulation start minus (iDaysRequested −
                                            // 1). With a baseline of 56, an isolate on the
                                            // simulation start day lands at index 56.
                                            iAnalysisIterationNumber = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, DateTime.FromOADate(s_saTScanSimulationStartDate.ToOADate() - iDaysRequested + 1.0d), profileDateAsDate) + 1);
                                        }

                                        // Dates outside 0 to intNumberOfDays are not counted.
                                        // Index 0, the day before the first counted day, still
                                        // fits because the array reserves row 0.
                                        if (iAnalysisIterationNumber >= 0 && iAnalysisIterationNumber <= intNumberOfDays) {
                                            // A new code gets the next number starting at 1, and
                                            // the count array is rebuilt one column wider. Each
                                            // old row is copied to its new offset, because the row
                                            // stride of a rectangular array changes with its
                                            // width. For example, growing from width 3 to width 4
                                            // moves row r from offset r×3 to r×4.
                                            if (!s_saTScanCodesDictionary.ContainsKey(variableOneProfile)) {
                                                intSaTScanCodesDictionaryCount1 = s_saTScanCodesDictionary.Count + 1;
                                                s_saTScanCodesDictionary.Add(variableOneProfile, intSaTScanCodesDictionaryCount1);
                                                // do not parallelise these steps:
                                                var tempArrayValue = s_saTScanNumIsolatesByCodeByDay;
                                                s_saTScanNumIsolatesByCodeByDay = new int[intNumberOfDays + 1, intSaTScanCodesDictionaryCount1 + 1];

                                                if (tempArrayValue != null) { for (int loopIndex = 0, loopTo2 = (tempArrayValue.Length / tempArrayValue.GetLength(1)) - 1; loopIndex <= loopTo2; loopIndex++) { Array.Copy(tempArrayValue, loopIndex * tempArrayValue.GetLength(1), s_saTScanNumIsolatesByCodeByDay, loopIndex * s_saTScanNumIsolatesByCodeByDay.GetLength(1), Math.Min(tempArrayValue.GetLength(1), s_saTScanNumIsolatesByCodeByDay.GetLength(1))); } }
                                            }

                                            intSaTScanCodesDictionaryCount1 = s_saTScanCodesDictionary[variableOneProfile];
                                            s_saTScanNumIsolatesByCodeByDay[iAnalysisIterationNumber, intSaTScanCodesDictionaryCount1] += 1;
                                        }
                                    }
                                }

                                if (localGeoFileType == 1) {
                                    using (var locationStream = new StreamReader(geoFileTempPath + geoFileName)) {
                                        while (!locationStream.EndOfStream) {
                                            var locationRow = locationStream.ReadLine();
                                            var intIndex = 0;
                                            Misc.ParseDelimitedLine(locationRow, " ", false, ref intIndex, ref tempField, 0, true);
                                            // The coordinates line is split on single spaces, so
                                            // runs of spaces produce empty fields. Those are
                                            // dropped, and a blank slot 0 is put back so that [1]
                                            // is the first real token, which is taken as the
                                            // location code.
                                            tempField = (new List<string> { string.Empty }) // add blank index to resume original indexing
                                                .Concat(tempField.Skip(1).Where(v => !string.IsNullOrWhiteSpace(v))).ToArray(); // remove empties

                                            variableOneProfile = tempField[1];
                                            // Locations found only in the coordinates file also
                                            // get a code and a column, so every location in the
                                            // geo file has an entry in the code map.
                                            if (!s_saTScanCodesDictionary.ContainsKey(variableOneProfile)) {
                                                intSaTScanCodesDictionaryCount1 = s_saTScanCodesDictionary.Count + 1;
                                                s_saTScanCodesDictionary.Add(variableOneProfile, intSaTScanCodesDictionaryCount1);
                                                // do not parallelise these steps:
                                                var tempArrayValue = s_saTScanNumIsolatesByCodeByDay;
                                                s_saTScanNumIsolatesByCodeByDay = new int[intNumberOfDays + 1, intSaTScanCodesDictionaryCount1 + 1];

                                                if (tempArrayValue != null) { for (int loopIndex = 0, loopTo3 = (tempArrayValue.Length / tempArrayValue.GetLength(1)) - 1; loopIndex <= loopTo3; loopIndex++) { Array.Copy(tempArrayValue, loopIndex * tempArrayValue.GetLength(1), s_saTScanNumIsolatesByCodeByDay, loopIndex * s_saTScanNumIsolatesByCodeByDay.GetLength(1), Math.Min(tempArrayValue.GetLength(1), s_saTScanNumIsolatesByCodeByDay.GetLength(1))); } }
                                            }

                                            intSaTScanCodesDictionaryCount1 = s_saTScanCodesDictionary[variableOneProfile];
                                        }
                                    }
                                }

                                // Reset again so the prospective results start from a single
                                // element.
                                TheSaTScanClusters = new SaTScanCluster[1];
                                TheSaTScanLocations = new SaTScanSignal[1];

                                // The same date-to-locations map as in the retrospective branch.
                                // SimulatedProspective uses it to test each day's window, and it
                                // is handed to the temporal result readers.
                                var saTScanIsolatesByTestDate = new Dictionary<DateTime, HashSet<string>>();
                                using (var inputRows = new StreamReader(Globals.TemporaryFilesPath + Globals.TempFileSaTScanCasesFile)) {
                                    while (!inputRows.EndOfStream) {
                                        var inputRow = inputRows.ReadLine();
                                        var testDate = DateTime.MinValue;
                                        var parsedRow = inputRow.Split("\t".First());
                                        if (parsedRow.Count() == 3 && DateTime.TryParseExact(parsedRow[2], "yyyy/M/d", null, System.Globalization.DateTimeStyles.None, out testDate)) {
                                            if (saTScanIsolatesByTestDate.ContainsKey(testDate)) { saTScanIsolatesByTestDate[testDate].Add(parsedRow[0]); }
                                            else { var newHashSet = new HashSet<string> { parsedRow[0] }; saTScanIsolatesByTestDate.Add(testDate, newHashSet); }
                                        }
                                    }
                                }

                                // Prospective makes a single run over the baseline window and
                                // reads results with the full day count as the day index.
                                if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.Prospective) {
                                    var onlyAZeroOrSoFoundDistinctLocationOnDate = false;
                                    CheckScanDates(ref scanIterationNumber, dtmSaTScanStartDate, dtmSaTScanEndDate, strDateField, ref onlyAZeroOrSoFoundDistinctLocationOnDate);
                                    if (Globals.CancelAnalysis) { return; } // user canceled date and days agreement
                                    if (onlyAZeroOrSoFoundDistinctLocationOnDate) { break; }

                                    SaTScanCreateParameterFileVersion_9_7_0(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanCasesFile, localUseMetaFile, localGeoFileType, geoFileTempPath, geoFileName, Globals.TemporaryFilesPath, Globals.TempFileSaTScanNeighborsFile, Globals.TemporaryFilesPath, Globals.TempSaTScanGeneratedMetaFile, Globals.TempFileSaTScanOutputFile, dtmSaTScanStartDate, dtmSaTScanEndDate, scanIterationNumber, saTScanNumReplications, Globals.TemporaryFilesPath, Globals.TempFileSaTScanPopulationFile);

                                    if (!Globals.CancelAnalysis) {
                                        Globals.CancelAnalysis = !SaTScanRun(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanOutputFile, m1_DisplayMessages, dtmSaTScanStartDate, dtmSaTScanEndDate, scanIterationNumber);
                                        if (Globals.CancelAnalysis) { return; }
                                    }

                                    SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertResultsCommand, outputFieldsDictionary, localUseMetaFile,
                                        s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, intNumberOfDays, analysisClusterDetectionOptions.AnalysisMethod, null, profileColumnsIndex, profileDescriptions);
                                }
                                else if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.SimulatedProspective) {

                                    // One iteration per day from the simulation start to the study
                                    // end, inclusive. For example, start day 100 and end day 109
                                    // give 10 iterations, the first ending on day 100.
                                    var intIterationMax = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, s_saTScanSimulationStartDate, dtmStudyPeriodEndDate) + 1);
                                    for (int intAnalysisIterationNumber2 = 1, loopTo4 = intIterationMax; intAnalysisIterationNumber2 <= loopTo4; intAnalysisIterationNumber2++) {
                                        dtmSaTScanEndDate = s_saTScanSimulationStartDate.AddDays(intAnalysisIterationNumber2 - 1);

                                        // The start rules match the prospective window. Here
                                        // iDaysRequested has already been reduced by one for the
                                        // replicate setting, so that path still yields a window of
                                        // exactly the baseline length.
                                        if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56Baseline) { dtmSaTScanStartDate = dtmSaTScanEndDate.AddDays(iDaysRequested * -1); if (dtmSaTScanStartDate < dtmMinDateInDataset) { dtmSaTScanStartDate = dtmMinDateInDataset; } }
                                        else if (CALNEVIO.Properties.Settings.Default.UseFirstIsolateForProSimPro && Globals.SaTScanProspectiveMinDate != DateTime.MinValue) { dtmSaTScanStartDate = Globals.SaTScanProspectiveMinDate; }
                                        else { dtmSaTScanStartDate = dtmSaTScanEndDate.AddDays(iDaysRequested * -1); }

                                        var tooFewDays = false; var noIsolatesOnEndDate = false; var tooFewLocationsInExecution = false; var usingTemporalPoisson = false; var usingTemporalUniform = false;

                                        // Sets tooFewDays for this window and updates
                                        // scanIterationNumber, which is passed to this iteration's
                                        // run.
                                        CheckScanDates(ref scanIterationNumber, dtmSaTScanStartDate, dtmSaTScanEndDate, strDateField, ref tooFewDays);
                                        // The parameter file is written once, on the first day.
                                        // Later iterations pass their own window dates and
                                        // iteration number directly to SaTScanRun.
                                        if (intAnalysisIterationNumber2 == 1) {
                                            SaTScanCreateParameterFileVersion_9_7_0(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanCasesFile, localUseMetaFile, localGeoFileType, geoFileTempPath, geoFileName, Globals.TemporaryFilesPath, Globals.TempFileSaTScanNeighborsFile, Globals.TemporaryFilesPath, Globals.TempSaTScanGeneratedMetaFile, Globals.TempFileSaTScanOutputFile, dtmSaTScanStartDate, dtmSaTScanEndDate, scanIterationNumber, saTScanNumReplications, Globals.TemporaryFilesPath, Globals.TempFileSaTScanPopulationFile);
                                        }

                                        if (!tooFewDays) {
                                            // Location checks apply only to these space-based
                                            // methods. A day is skipped unless the end date has
                                            // isolates, and distinct locations in the window are
                                            // counted, stopping once a second one is found.
                                            if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialPoisson
                                                || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson
                                                || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform
                                                || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial) {
                                                if (saTScanIsolatesByTestDate.ContainsKey(dtmSaTScanEndDate)) {
                                                    var distinctLocationsSeenTemporalMethod = new HashSet<string>();
                                                    var foundDistinctLocations = false;
                                                    foreach (var dateAndLocations in saTScanIsolatesByTestDate.Where(kvp => dtmSaTScanStartDate <= kvp.Key && kvp.Key <= dtmSaTScanEndDate)) {
                                                        foreach (var loc in dateAndLocations.Value) {
                                                            distinctLocationsSeenTemporalMethod.Add(loc); if (distinctLocationsSeenTemporalMethod.Count > 1) { foundDistinctLocations = true; break; }
                                                        }

                                                        if (foundDistinctLocations) { break; }
                                                    }

                                                    // SpatialPoisson needs two locations.
                                                    // SpaceTimeMultinomial is never skipped here.
                                                    // SpaceTimePoisson or SpaceTimeUniform with a single
                                                    // location switch to an alternate parameter file for
                                                    // the matching temporal method.
                                                    if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialPoisson) { tooFewLocationsInExecution = !foundDistinctLocations; }
                                                    else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial) { tooFewLocationsInExecution = false; }
                                                    else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson) { if (distinctLocationsSeenTemporalMethod.Count == 1) { GenerateAlternateParameterFileForTemporalPoisson(); usingTemporalPoisson = true; } }
                                                    else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform) { if (distinctLocationsSeenTemporalMethod.Count == 1) { GenerateAlternateParameterFileForTemporalUniform(); usingTemporalUniform = true; } }
                                                }
                                                else {
                                                    // Skips the day, because no isolate falls on the
                                                    // window's end date.
                                                    noIsolatesOnEndDate = true;
                                                }
                                            }
                                        }

                                        // Logs the first, every hundredth and the last iteration,
                                        // or every iteration when verbose logging is on. Progress
                                        // is reported with the iteration number.
                                        if (CALNEVIO.Properties.Settings.Default.VerboseSaTScanLog || intAnalysisIterationNumber2 == 1 || intAnalysisIterationNumber2 % 100 == 0 || intAnalysisIterationNumber2 == intIterationMax) { var logString = string.Join("\t", DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, m1_CurrentAnalysisOrg.Code, $"Iteration: {intAnalysisIterationNumber2}", dtmSaTScanStartDate.ToSaTScanString(), dtmSaTScanEndDate.ToSaTScanString()); SaTScanReportProgress(true, $"Iteration: {intAnalysisIterationNumber2}", intAnalysisIterationNumber2); LogSaTScanMessage(logString); }
                                        PrintSaTScanUpdate(dtmSaTScanEndDate);
                                        if (!tooFewDays && !noIsolatesOnEndDate && !tooFewLocationsInExecution) {
                                            // Clears the previous day's output before the next
                                            // run.
                                            SaTScanCleanupFiles(bFinalCleanup: false); // clean up previous sim for space
                                            if (!Globals.CancelAnalysis) {
                                                if (usingTemporalPoisson) {
                                                    if (CALNEVIO.Properties.Settings.Default.VerboseSaTScanLog) { var logString = string.Join("\t", DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, m1_CurrentAnalysisOrg.Code, $"Using Temporal Poisson: {intAnalysisIterationNumber2}", dtmSaTScanStartDate.ToSaTScanString(), dtmSaTScanEndDate.ToSaTScanString()); LogSaTScanMessage(logString); }
                                                    // A failed run ends the day loop instead of
                                                    // returning. The loop then falls through to the
                                                    // commit, so results already inserted for earlier
                                                    // days are kept.
                                                    if (!SaTScanRun(Globals.TempFileSaTScanParameterFile_AlternateTemporaryVersion, Globals.TempFileSaTScanOutputFile, m1_DisplayMessages, dtmSaTScanStartDate, dtmSaTScanEndDate, scanIterationNumber)) { break; } if (Globals.CancelAnalysis) { break; }
                                                }
                                                else if (usingTemporalUniform) {
                                                    if (CALNEVIO.Properties.Settings.Default.VerboseSaTScanLog) { var logString = string.Join("\t", DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, m1_CurrentAnalysisOrg.Code, $"Using Temporal Uniform: {intAnalysisIterationNumber2}", dtmSaTScanStartDate.ToSaTScanString(), dtmSaTScanEndDate.ToSaTScanString()); LogSaTScanMessage(logString); }
                                                    if (!SaTScanRun(Globals.TempFileSaTScanParameterFile_AlternateTemporaryVersion, Globals.TempFileSaTScanOutputFile, m1_DisplayMessages, dtmSaTScanStartDate, dtmSaTScanEndDate, scanIterationNumber)) { break; } if (Globals.CancelAnalysis) { break; }
                                                }
                                                else {
                                                    if (!SaTScanRun(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanOutputFile, m1_DisplayMessages, dtmSaTScanStartDate, dtmSaTScanEndDate, scanIterationNumber) || Globals.CancelAnalysis) { break; }
                                                }
                                            }

                                            // Retrieve simulation results
                                            if (usingTemporalPoisson) { SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertResultsCommand, outputFieldsDictionary, localUseMetaFile, s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, iDaysRequested + intAnalysisIterationNumber2 - 1, ClusterAnalysisMethod.TemporalPoisson, saTScanIsolatesByTestDate, profileColumnsIndex, profileDescriptions); }
                                            else if (usingTemporalUniform) { SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertResultsCommand, outputFieldsDictionary, localUseMetaFile, s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, iDaysRequested + intAnalysisIterationNumber2 - 1, ClusterAnalysisMethod.TemporalUniform, saTScanIsolatesByTestDate, profileColumnsIndex, profileDescriptions); }
                                            else { SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertResultsCommand, outputFieldsDictionary, localUseMetaFile, s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, iDaysRequested + intAnalysisIterationNumber2 - 1, Globals.s_analysisClusterDetectionOptions.AnalysisMethod, null, profileColumnsIndex, profileDescriptions); }
                                            // Cancellation raised while results are read stops the
                                            // remaining days. The results already inserted are
                                            // still committed.
                                            if (Globals.CancelAnalysis) { break; }
                                        }
                                        else {
                                            // Counted for the completion log. The reason for the
                                            // skip is only logged when verbose logging is on.
                                            intIterationsSkipped += 1;
                                            if (CALNEVIO.Properties.Settings.Default.VerboseSaTScanLog) {
                                                if (tooFewDays) { var logString = string.Join("\t", DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, m1_CurrentAnalysisOrg.Code, $"Skipping due to too few days in study period: {intAnalysisIterationNumber2}", dtmSaTScanStartDate.ToSaTScanString(), dtmSaTScanEndDate.ToSaTScanString()); LogSaTScanMessage(logString); }
                                                if (noIsolatesOnEndDate) { var logString = string.Join("\t", DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, m1_CurrentAnalysisOrg.Code, $"Skipping due to no isolates on study period end date: {intAnalysisIterationNumber2}", dtmSaTScanStartDate.ToSaTScanString(), dtmSaTScanEndDate.ToSaTScanString()); LogSaTScanMessage(logString); }
                                                if (tooFewLocationsInExecution) { var logString = string.Join("\t", DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, m1_CurrentAnalysisOrg.Code, $"Skipping due to too few locations during study period: {intAnalysisIterationNumber2}", dtmSaTScanStartDate.ToSaTScanString(), dtmSaTScanEndDate.ToSaTScanString()); LogSaTScanMessage(logString); }
                                            }
                                        }
                                    }
                                }

                                break;
                            }
                    }
                    // Reached after any branch ends normally, including a retrospective run
                    // skipped for too few locations and a day loop ended early.
                    insertResultsTransaction.Commit();
                }

                // Written for every analysis type that reaches this point. The skip count stays 0
                // outside SimulatedProspective.
                var logStringEnd = string.Join("\t", DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, $"{m1_CurrentAnalysisOrg.Code}-Completed", $"Iterations skipped:{intIterationsSkipped}"); LogSaTScanMessage(logStringEnd);
            }
        }
    }
}
