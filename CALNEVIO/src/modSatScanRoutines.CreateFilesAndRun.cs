/*
 * Builds the input files for the SaTScan cluster-detection program from the current isolate
 * recordset, runs it, and passes its results into an output SQLite table. It first reads the
 * analysis options to choose the location columns and the scan date window. It writes a cases file
 * and then, by geo file type, a generated coordinates file, a user coordinates file path, or a
 * neighbors file with meta-locations. Retrospective and prospective analyses run the program once.
 * A simulated prospective analysis runs it once per day, sliding the baseline window and skipping
 * days that cannot support a scan. Every run's results go through SaTScanRetrieveResults into one
 * insert command inside one transaction, using the static code dictionary and the per-day count
 * matrix built here.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO
{
    static partial class modSatScanRoutines
    {
        /// <summary>
        /// Runs a whole cluster analysis for the current recordset using the global analysis
        /// options. localGeoFileType 0 builds a geo file from the data, 1 uses the user's
        /// latitude/longitude file, and 2 builds neighbors and meta files. The method may reset
        /// localGeoFileType to 0 and localUseMetaFile to false when no meta group qualifies.
        /// metaPatterns is replaced only on the type 2 path that does not use the replicate
        /// setting. The two ref arrays are replaced with new one-element arrays and then filled by
        /// SaTScanRetrieveResults. An early return before the run leaves them as the caller passed
        /// them.
        /// </summary>
        public static void SaTScanCreateFilesAndRun(ref SaTScanCluster[] TheSaTScanClusters, ref SaTScanSignal[] TheSaTScanLocations, SQLiteConnection connection, string outputTable, DataField[] outputFields, ref int localGeoFileType, ref bool localUseMetaFile, ref Dictionary<string, Dictionary<string, HashSet<string>>> metaPatterns)
        {
            string dataRecordset = string.Empty;
            string updateCode = string.Empty;
            string tempString = string.Empty;
            // Starts with one element because the location arrays here are used from index 1; slot
            // 0 stays empty and later readers skip it with Skip(1).
            string[] neighborLocations = new string[1];
            string geoFilePath = string.Empty;
            string geoFileName = string.Empty;
            bool[] geoDuplicateFlag = Array.Empty<bool>();
            string[] locationList = Array.Empty<string>();
            DataField[] anaFields = Array.Empty<DataField>();
            DataFieldOtherInfo[] anaOtherInfo = Array.Empty<DataFieldOtherInfo>();

            // MinValue marks "not set". If usableStartDate is still MinValue after the
            // analysis-type switch, for example because AnalysisType matched none of its cases,
            // the method returns before anything is run.
            DateTime saTScanStartDate = DateTime.MinValue;
            DateTime saTScanEndDate = DateTime.MinValue;
            DateTime userDefinedStartDate = DateTime.MinValue;
            DateTime userDefinedEndDate = DateTime.MinValue;
            DateTime dataStartDate = DateTime.MinValue;
            DateTime dataEndDate = DateTime.MinValue;
            DateTime saTScanSimEndDateCalc = DateTime.MinValue;
            DateTime usableStartDate = DateTime.MinValue;
            int result = 0;
            string userSummaryColName = string.Empty;
            int tempInt = 0;
            int tempInt2 = 0;
            int countOfRowsInProspectivePeriodOfAnalysis = 0;
            // Passed by ref to SaveRecordsetToFile so that the cases file is written in the
            // SaTScan layout that the readers further down split on tabs.
            string datafileFormat = TorroTec.DataFileFormats.SaTScan;
            string code;
            string[] rowSplitArray = Array.Empty<string>();
            Dictionary<DateTime, HashSet<string>> allCasesByDate;
            string thisOS;
            DateTime thisClusterDateFull;
            DateTime thisClusterDate;
            bool dateRangeInvalid = false;
            int daysUntilEndDate = 0;
            int dayIndex = 0;

            SQLiteCommand insertCommand = null;
            SQLiteTransaction runSaTScanTransaction = null;

            // The recordset name is passed by ref to the output-field, save and profile calls
            // below. Every later SQL statement in this method uses the value it holds after those
            // calls.
            dataRecordset = modDatabaseTools.GetIsolateRecordsetName();
            int exportSpecimenTypeHeading = 0;
            int plotNumericDrugOrganismIndices = 0;
            string cmdXLabInfo = "";
            DateTime plotNumericDataEarliestDate = DateTime.Parse("0001-01-01");
            DateTime plotNumericDataLatestDate = DateTime.Parse("0001-01-01");

            // Fills anaFields and anaOtherInfo, which SaveRecordsetToFile needs to write the cases
            // file. The final true argument and the other ref arguments are passed as this call
            // requires.
            modReports.DefineOutputDataFields(ref dataRecordset, ref modAnalysisRoutines.m1_AnalysisLabDataFields, ref anaFields, ref anaOtherInfo, ref modAnalysisRoutines.m1_SummaryColumnHeadings, ref exportSpecimenTypeHeading, ref modAnalysisRoutines.m1_ProfileDrugsTotalCurrent, ref plotNumericDrugOrganismIndices, ref cmdXLabInfo, ref plotNumericDataEarliestDate, ref plotNumericDataLatestDate, true);

            string summaryRowVariable1DbField = string.Empty;
            string summaryRowVariable2DbField = string.Empty;
            string summaryRowVariable3DbField = string.Empty;
            // Records the highest of the three row variables that is set to -1, meaning the
            // resistance profile column. For example, variable 2 at -1 and variable 3 set to a lab
            // field gives 2. A non-zero value causes the profile description dictionary to be
            // built and is passed to every SaTScanRetrieveResults call.
            int analysisSummaryRowVariableCounter = 0;
            // -1 selects the resistance profile column instead of an index into
            // Globals.s_labDataFields. Any other value is used directly as that index.
            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 == -1)
            {
                summaryRowVariable1DbField = CommonFields.ResistanceProfiles.Profile;
                analysisSummaryRowVariableCounter = 1;
            }
            else
            {
                summaryRowVariable1DbField = Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable1].dbName;
            }

            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 == -1)
            {
                summaryRowVariable2DbField = CommonFields.ResistanceProfiles.Profile;
                analysisSummaryRowVariableCounter = 2;
            }
            else
            {
                summaryRowVariable2DbField = Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName;
            }

            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable3 == -1)
            {
                summaryRowVariable3DbField = CommonFields.ResistanceProfiles.Profile;
                analysisSummaryRowVariableCounter = 3;
            }
            else
            {
                summaryRowVariable3DbField = Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName;
            }

            // The summary column variable is the date column. It feeds the MIN/MAX query below and
            // every CheckScanDates call.
            userSummaryColName = Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryColumnVariable].dbName;

            // Clears SaTScan files before new ones are written. The simulated prospective loop
            // calls it with false before each run.
            SaTScanCleanupFiles(true);
            Dictionary<string, string> orgToCodeDict = null;
            // The code-to-description dictionary is only needed when a row variable maps to the
            // resistance profile. Otherwise null is passed on to SaTScanRetrieveResults.
            if (analysisSummaryRowVariableCounter > 0)
            {
                orgToCodeDict = modAnalysisRoutines.ResistanceProfileRoutines.GenerateProfileDescriptionDictionary(connection, dataRecordset);
            }

            // Create files
            string casesFilePath = Globals.TemporaryFilesPath;
            string casesFileName = Globals.TempFileSaTScanCasesFile;
            int saveFileNumber = 1;
            string saveFileSuffix = "";
            float saveSingle1 = 0f;
            float saveSingle2 = 0f;
            float saveSingle3 = 0f;
            float saveSingle4 = 0f;
            float saveSingle5 = 0f;
            float saveSingle6 = 0f;
            int saveInt1 = 0;
            int saveInt2 = 0;
            int saveInt3 = 0;
            float saveSingle7 = 0f;
            float saveSingle8 = 0f;
            float saveSingle9 = 0f;
            bool saveFlag = false;
            // Writes the cases file to TemporaryFilesPath plus TempFileSaTScanCasesFile, using the
            // three row variable columns and the date column. The readers below take the first tab
            // field as the location code and the third as the date. The many saveX locals and
            // default arguments only satisfy the signature of this call.
            modDatabaseTools.SaveRecordsetToFile(connection, null, ref dataRecordset, ref casesFilePath, ref casesFileName, ref datafileFormat, false, ref anaFields, ref anaOtherInfo, ref geoDuplicateFlag, ref saveFileNumber, ref saveFileSuffix, ref saveSingle1, ref saveSingle2, ref saveSingle3, ref saveSingle4, ref saveSingle5, ref saveSingle6, ref locationList, ref saveInt1, ref saveInt2, ref saveInt3, ref saveSingle7, ref saveSingle8, ref saveSingle9, ref summaryRowVariable1DbField, ref summaryRowVariable2DbField, ref summaryRowVariable3DbField, ref userSummaryColName, ref saveFlag, default(DateTime), "", false, default(DateTime), default(DateTime), 0, default(DateTime), false);

            // Finds the earliest and latest dates in the recordset. These bound the user's date
            // range below. If the reader returns no row, both dates stay at MinValue.
            using (var dateCommand = new SQLiteCommand(string.Format("SELECT MIN([{0}]) AS [MIN_DATE], MAX([{0}]) AS [MAX_DATE] FROM [{1}]", userSummaryColName, dataRecordset), connection))
            {
                using (SQLiteDataReader dateReader = dateCommand.ExecuteReader())
                {
                    if (dateReader.Read())
                    {
                        dataStartDate = DatabaseHelper.NullSafeSQLiteDate(dateReader["MIN_DATE"]);
                        dataEndDate = DatabaseHelper.NullSafeSQLiteDate(dateReader["MAX_DATE"]);
                    }
                }
            }

            // A start option that is neither FromData nor UserDefined leaves the start at
            // MinValue. The clamp below then raises it to dataStartDate.
            DateRangeOption startDateSelection = (DateRangeOption)Globals.s_analysisClusterDetectionOptions.StartDateType;
            switch (startDateSelection)
            {
                case var @case when @case == DateRangeOption.FromData:
                    {
                        userDefinedStartDate = dataStartDate;
                        break;
                    }

                case var case1 when case1 == DateRangeOption.UserDefined:
                    {
                        userDefinedStartDate = Globals.s_analysisClusterDetectionOptions.StartDate;
                        break;
                    }
            }

            // An end option that is neither FromData nor UserDefined leaves the end at MinValue.
            // That is below any real start date, so the range is then marked invalid.
            DateRangeOption endDateSelection = (DateRangeOption)Globals.s_analysisClusterDetectionOptions.EndDateType;
            switch (endDateSelection)
            {
                case var case2 when case2 == DateRangeOption.FromData:
                    {
                        userDefinedEndDate = dataEndDate;
                        break;
                    }

                case var case3 when case3 == DateRangeOption.UserDefined:
                    {
                        userDefinedEndDate = Globals.s_analysisClusterDetectionOptions.EndDate;
                        break;
                    }
            }

            // Clamps the range to the data. For example, user days 1 to 400 with data on days 20
            // to 350 become 20 to 350. A start after the end, such as user days 360 to 380 against
            // data ending on day 350, sets dateRangeInvalid and the method returns before any run.
            if (userDefinedStartDate < dataStartDate)
                userDefinedStartDate = dataStartDate;
            if (userDefinedEndDate > dataEndDate)
                userDefinedEndDate = dataEndDate;
            if (userDefinedStartDate > userDefinedEndDate)
                dateRangeInvalid = true;

            // Sets the window for each analysis type. Retrospective uses the clamped range as is.
            // Prospective counts back from the end date. Simulated prospective only stores the
            // first and last simulated days; the window for each day is computed in the run loop.
            switch (Globals.s_analysisClusterDetectionOptions.AnalysisType)
            {
                case ClusterAnalysisType.Retrospective:
                    {
                        saTScanStartDate = userDefinedStartDate;
                        saTScanEndDate = userDefinedEndDate;
                        usableStartDate = saTScanStartDate;
                        break;
                    }

                case ClusterAnalysisType.Prospective:
                    {
                        // With 365 baseline days and end day D, the start is D-365, a window of
                        // 366 days. The replicate setting moves it to D-364 and then clamps it up
                        // to the first data date. Otherwise, when UseFirstIsolateForProSimPro is
                        // set and SaTScanProspectiveMinDate has been set, that date replaces the
                        // start entirely.
                        saTScanEndDate = userDefinedEndDate;
                        int baselineOffset = -Globals.s_analysisClusterDetectionOptions.NumberOfBaselineDays;
                        if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56Baseline)
                        {
                            // simulate v5 and v6, which erroneously included the start date in the baseline periods
                            baselineOffset += 1;
                        }

                        saTScanStartDate = saTScanEndDate.AddDays(baselineOffset);
                        if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56Baseline)
                        {
                            if (saTScanStartDate < dataStartDate)
                                saTScanStartDate = dataStartDate;
                        }
                        else if (CALNEVIO.Properties.Settings.Default.UseFirstIsolateForProSimPro && Globals.SaTScanProspectiveMinDate != DateTime.MinValue)
                        {
                            saTScanStartDate = Globals.SaTScanProspectiveMinDate;
                        }

                        s_saTScanSimulationStartDate = saTScanStartDate;
                        usableStartDate = saTScanStartDate;
                        break;
                    }

                case ClusterAnalysisType.SimulatedProspective:
                    {
                        // saTScanStartDate and saTScanEndDate stay at MinValue here. They are set
                        // on each iteration of the simulated loop.
                        s_saTScanSimulationStartDate = userDefinedStartDate;
                        saTScanSimEndDateCalc = userDefinedEndDate;
                        usableStartDate = s_saTScanSimulationStartDate;
                        break;
                    }
            }

            // Stops after only the cases file has been written when the user cancelled, the
            // clamped range is empty, or no usable start date was found.
            if (Globals.CancelAnalysis || dateRangeInvalid || usableStartDate == DateTime.MinValue)
                return;

            // Meta files are used only for geo type 2. The type 2 branch may clear this again when
            // no meta group has at least two members.
            localUseMetaFile = localGeoFileType == 2;
            var saTScanLocationFieldNames = new List<string>();
            // Builds the bracketed column list and the matching field names used to form location
            // codes. Multinomial methods use only the first row variable. Other methods add the
            // second and third when they are not blank. For example, variable 1 plus a non-blank
            // variable 2 gives "[v1], [v2]" and two names. A variable set to -1 is never blank,
            // because it holds the profile column name.
            string sqlColumns = string.Format("[{0}]", summaryRowVariable1DbField);
            saTScanLocationFieldNames.Add(summaryRowVariable1DbField);
            if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.SpatialMultinomial && Globals.s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.TemporalMultinomial && Globals.s_analysisClusterDetectionOptions.AnalysisMethod != ClusterAnalysisMethod.SpaceTimeMultinomial)
            {
                if (!string.IsNullOrWhiteSpace(summaryRowVariable2DbField))
                {
                    sqlColumns += string.Format(", [{0}]", summaryRowVariable2DbField);
                    saTScanLocationFieldNames.Add(summaryRowVariable2DbField);
                }

                if (!string.IsNullOrWhiteSpace(summaryRowVariable3DbField))
                {
                    sqlColumns += string.Format(", [{0}]", summaryRowVariable3DbField);
                    saTScanLocationFieldNames.Add(summaryRowVariable3DbField);
                }
            }

            // Any geo type other than 0, 1 or 2 leaves geoFilePath and geoFileName empty. They are
            // then passed on empty to the parameter file.
            switch (localGeoFileType)
            {
                case 0:
                    {
                        geoFilePath = Globals.TemporaryFilesPath;
                        geoFileName = Globals.TempFileSaTScanGeoFile;
                        // The generated geo file uses the same three location columns and the
                        // usable start date as the cases file.
                        SaTScanMakeGeoFile(connection, dataRecordset, geoFilePath, geoFileName, summaryRowVariable1DbField, summaryRowVariable2DbField, summaryRowVariable3DbField, usableStartDate);
                        break;
                    }

                case 1:
                    {
                        geoFilePath = Globals.s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFilePath;
                        geoFileName = Globals.s_analysisClusterDetectionOptions.GeoFileLatitudeLongitudeFileName;
                        break;
                    }

                case 2:
                    {
                        // Under the replicate setting, the neighbors and meta files are built from
                        // every combination of the sorted distinct values, whether or not that
                        // combination occurs in the data.
                        if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56BehaviorMetaFiles)
                        {
                            var streetLocations = Array.Empty<string>();
                            var neighborLocations2 = Array.Empty<string>();
                            using (var selectCommand = new SQLiteCommand(string.Format("SELECT DISTINCT [{0}] FROM [{1}] ORDER BY [{0}]", summaryRowVariable1DbField, dataRecordset), connection))
                            {
                                using (SQLiteDataReader selectReader = selectCommand.ExecuteReader())
                                {
                                    // Each row grows the array to count+2 and then writes at the
                                    // new count. The first value lands at index 1, the second at
                                    // index 2, and so on, so index 0 stays empty and the final
                                    // length is the count plus one.
                                    int distincter = 0;
                                    while (selectReader.Read())
                                    {
                                        Array.Resize(ref streetLocations, distincter + 2);
                                        distincter += 1;
                                        updateCode = DatabaseHelper.NullSafeString(selectReader[summaryRowVariable1DbField]).Trim();
                                        updateCode = FormatSaTScanLocation(updateCode, new List<string>() { saTScanLocationFieldNames[0] });
                                        streetLocations[distincter] = updateCode;
                                    }
                                }
                            }

                            // The second list is read only when a second location field was
                            // chosen, that is for non-multinomial methods with a non-blank second
                            // variable.
                            if (!string.IsNullOrEmpty(summaryRowVariable2DbField) && saTScanLocationFieldNames.Count > 1)
                            {
                                using (var selectCommand = new SQLiteCommand(string.Format("SELECT DISTINCT [{0}] FROM [{1}] ORDER BY [{0}]", summaryRowVariable2DbField, dataRecordset), connection))
                                {
                                    using (SQLiteDataReader selectReader = selectCommand.ExecuteReader())
                                    {
                                        int distincter = 0;
                                        while (selectReader.Read())
                                        {
                                            Array.Resize(ref neighborLocations2, distincter + 2);
                                            distincter += 1;
                                            updateCode = DatabaseHelper.NullSafeString(selectReader[summaryRowVariable2DbField]).Trim();
                                            updateCode = FormatSaTScanLocation(updateCode, new List<string>() { saTScanLocationFieldNames[1] });
                                            neighborLocations2[distincter] = updateCode;
                                        }
                                    }
                                }
                            }

                            // With one field, each distinct first value becomes one neighbors
                            // line. With two fields, each first value is paired with every second
                            // value, joined by a colon. For example, {A, B} and {X, Y} give A:X,
                            // A:Y, B:X and B:Y. Three fields throw NotSupportedException as the
                            // string is built.
                            string f = string.Join("\r\n", streetLocations.Skip(1).Select(componentOne =>
                                {
                                    if (saTScanLocationFieldNames.Count == 1)
                                        return componentOne;
                                    else if (saTScanLocationFieldNames.Count == 2)
                                        return string.Join("\r\n", neighborLocations2.Skip(1).Select(componentTwo => string.Join(Conversions.ToString(':'), componentOne, componentTwo)));
                                    else
                                        throw new NotSupportedException(string.Format("Invalid number of fields requested: {0}", saTScanLocationFieldNames.Count));
                                }));
                            // Loads the user's meta-location definitions into s_metaLocations.
                            // Both that array and each entry's component array are used from index
                            // 1.
                            ReadMetaLocations(ref Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath, ref Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName, ref s_metaLocations);
                            // Lists each meta-location name, or with two fields, each name paired
                            // with every second value in the same colon form as the plain
                            // locations.
                            string metaFileContents = string.Join("\r\n", s_metaLocations.Skip(1).Select(metaLoc =>
                                {
                                    if (saTScanLocationFieldNames.Count == 1)
                                        return metaLoc.MetaLocation;
                                    else if (saTScanLocationFieldNames.Count == 2)
                                        return string.Join("\r\n", neighborLocations2.Skip(1).Select(componentTwo => string.Join(Conversions.ToString(':'), metaLoc.MetaLocation, componentTwo)));
                                    else
                                        throw new NotSupportedException(string.Format("Invalid number of fields requested: {0}", saTScanLocationFieldNames.Count));
                                }));

                            // The neighbors file holds the plain locations and then the meta
                            // names. The extra line break is written only when there are meta
                            // names, so the file never ends with a blank line for them.
                            using (var neighborWriter = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileSaTScanNeighborsFile))
                            {
                                neighborWriter.Write(f);
                                if (!string.IsNullOrEmpty(metaFileContents))
                                {
                                    neighborWriter.WriteLine();
                                    neighborWriter.Write(metaFileContents);
                                }
                            }

                            // Only the two-field case writes a generated meta file in this branch.
                            // Each line maps a meta name paired with one second value to its
                            // components paired with that value. For example, meta M with
                            // components A and B and second value X gives "M:X = A:X, B:X".
                            if (saTScanLocationFieldNames.Count == 2)
                            {
                                using (var generatedMetaWriter = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempSaTScanGeneratedMetaFile))
                                {
                                    for (int i = 1, loopTo = Information.UBound(s_metaLocations, 1); i <= loopTo; i++)
                                    {
                                        for (int j = 1, loopTo1 = Information.UBound(neighborLocations2, 1); j <= loopTo1; j++)
                                        {
                                            generatedMetaWriter.Write(s_metaLocations[i].MetaLocation + ":" + neighborLocations2[j] + " = ");
                                            for (int k = 1, loopTo2 = Information.UBound(s_metaLocations[i].MetaLocationComponents, 1); k <= loopTo2; k++)
                                            {
                                                if (!s_metaLocations[i].MetaLocationComponents[k].StartsWith("["))
                                                {
                                                    string outputSubFullString = string.Format("{0}{1}{2}", s_metaLocations[i].MetaLocationComponents[k], Conversions.ToString(':'), neighborLocations2[j]);
                                                    generatedMetaWriter.Write(outputSubFullString);
                                                }
                                                else
                                                {
                                                    string outputSubFullString = string.Format("{0}{1}{2}", s_metaLocations[i].MetaLocationComponents[k], Conversions.ToString(':'), neighborLocations2[j]);
                                                    generatedMetaWriter.Write(outputSubFullString);
                                                }

                                                // Adds a comma separator after each component except
                                                // the last. UBound gives the last used index because
                                                // the component arrays start at index 1.
                                                if (k < Information.UBound(s_metaLocations[i].MetaLocationComponents, 1))
                                                {
                                                    generatedMetaWriter.Write(", ");
                                                }
                                            }

                                            generatedMetaWriter.WriteLine();
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Outside the replicate setting, meta groups are built only from
                            // location combinations that actually occur in the data. They are
                            // collected as meta name, then the rest of the code after the first
                            // component, then the set of first components.
                            var localMetaPatterns = new Dictionary<string, Dictionary<string, HashSet<string>>>();
                            ReadMetaLocations(ref Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFilePath, ref Globals.s_analysisClusterDetectionOptions.GeoFileMetaLocationsFileName, ref s_metaLocations);
                            Dictionary<string, ClusterRenamedUnit> renamedUnitsDict;
                            // A renamed-units file is optional. An empty dictionary lets
                            // DetermineSaTScanLocationWithUnitMapping run unchanged when no file
                            // is configured.
                            if (!string.IsNullOrEmpty(Globals.s_analysisClusterDetectionOptions.RenamedUnitsFile))
                            {
                                renamedUnitsDict = ClusterRenamedUnit.ReadRenamedUnitsFile(Globals.s_analysisClusterDetectionOptions.RenamedUnitsFile);
                            }
                            else
                            {
                                renamedUnitsDict = new Dictionary<string, ClusterRenamedUnit>();
                            }

                            // Multinomial methods form locations from the first field only, even
                            // though sqlColumns may list more columns.
                            var locationList2 = new List<string>() { saTScanLocationFieldNames[0] };
                            // DISTINCT over all chosen columns gives one neighbors entry per
                            // distinct combination of location values, not one per isolate.
                            using (var selectCommand = new SQLiteCommand(string.Format("SELECT DISTINCT {0} FROM [{1}]", sqlColumns, dataRecordset), connection))
                            {
                                using (SQLiteDataReader selectReader = selectCommand.ExecuteReader())
                                {
                                    tempInt = 1;
                                    while (selectReader.Read())
                                    {
                                        // Grows the array by one element per row. Because it
                                        // started with one empty slot, row n is written at index
                                        // n, matching tempInt, which starts at 1.
                                        Array.Resize(ref neighborLocations, Information.UBound(neighborLocations, 1) + 1 + 1);
                                        if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
                                        {
                                            tempString = DetermineSaTScanLocationWithUnitMapping(selectReader, locationList2, renamedUnitsDict);
                                            tempString = FormatSaTScanLocation(tempString, locationList2);
                                        }
                                        else
                                        {
                                            tempString = DetermineSaTScanLocationWithUnitMapping(selectReader, saTScanLocationFieldNames, renamedUnitsDict);
                                            tempString = FormatSaTScanLocation(tempString, saTScanLocationFieldNames);
                                        }

                                        neighborLocations[tempInt] = tempString;

                                        // Splits the formatted location at its first colon. The
                                        // rest keeps the colon, so "A:X" gives first value "A" and
                                        // rest ":X", while "A" gives "A" and an empty rest.
                                        string variableOneValue = tempString;
                                        string theRestOfTheCode = string.Empty;
                                        if (tempString.Contains(Conversions.ToString(':')))
                                        {
                                            theRestOfTheCode = variableOneValue.Substring(variableOneValue.IndexOf(':'));
                                            variableOneValue = variableOneValue.Substring(0, variableOneValue.IndexOf(':'));
                                        }
                                        // For every meta-location that lists the first value among
                                        // its components, compared case-insensitively, the first
                                        // value is added under that meta name and the rest. For
                                        // example, with [M] = {A, B} and rows "A:X", "B:X" and
                                        // "A:Y", the map becomes [M] → {":X": {A, B}, ":Y": {A}}.
                                        s_metaLocations.Skip(1).Where(m => m.MetaLocationComponents.Skip(1).Any(mc => (mc.NullSafeUpperInvariant() ?? "") == (variableOneValue.NullSafeUpperInvariant() ?? ""))).Select(m => m.MetaLocation).ToList().ForEach(metaCode =>
                                            {
                                                if (localMetaPatterns.ContainsKey(metaCode))
                                                {
                                                    if (localMetaPatterns[metaCode].ContainsKey(theRestOfTheCode))
                                                        localMetaPatterns[metaCode][theRestOfTheCode].Add(variableOneValue);
                                                    else
                                                    {
                                                        var tempVals = new HashSet<string>() { variableOneValue };
                                                        localMetaPatterns[metaCode].Add(theRestOfTheCode, tempVals);
                                                    }
                                                }
                                                else
                                                {
                                                    var tempVals = new HashSet<string>() { variableOneValue };
                                                    var newInnerDict = new Dictionary<string, HashSet<string>>() { { theRestOfTheCode, tempVals } };
                                                    localMetaPatterns.Add(metaCode, newInnerDict);
                                                }
                                            });
                                        tempInt += 1;
                                    }
                                }
                            }

                            // Writes each location once and adds it to a set used for the
                            // population file. Only groups with at least two first values become
                            // meta lines. In the example above only "[M]:X" is written. The
                            // brackets are stripped and re-added so that names given with or
                            // without brackets come out the same.
                            HashSet<string> allDiffLocString = new HashSet<string>();
                            using (var neighborWriter = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileSaTScanNeighborsFile))
                            {
                                foreach (string outputString in neighborLocations.Skip(1))
                                {
                                    neighborWriter.WriteLine(outputString);
                                    _ = allDiffLocString.Add(outputString);
                                }

                                foreach (var resultKVP in localMetaPatterns)
                                {
                                    foreach (var subResult in resultKVP.Value.Where(s => s.Value.Count > 1))
                                    {
                                        string outputFullString = string.Format("[{0}]{1}", resultKVP.Key.Replace("[", string.Empty).Replace("]", string.Empty), subResult.Key);
                                        neighborWriter.WriteLine(outputFullString);
                                    }
                                }
                            }

                            // Only SpaceTimePoisson writes a population file here. Each distinct
                            // location gets one tab-separated line with the usable start date and
                            // a fixed population of 100.
                            if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson)
                            {
                                string populationFileDateText = usableStartDate.ToSaTScanString();
                                string populationFileContents = string.Join("\r\n", allDiffLocString.Select(l => string.Join("\t", l, populationFileDateText, 100)));
                                using (var populationWriter = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempFileSaTScanPopulationFile))
                                {
                                    populationWriter.WriteLine(populationFileContents);
                                }
                            }

                            // Writes one definition per qualifying group, for example "[M]:X =
                            // A:X,B:X". hasMetas records whether any line was written, which
                            // decides whether the meta files are used.
                            bool hasMetas = false;
                            using (var outputMetaWriter = new StreamWriter(Globals.TemporaryFilesPath + Globals.TempSaTScanGeneratedMetaFile))
                            {
                                foreach (var kvp in localMetaPatterns)
                                {
                                    foreach (var subResult in kvp.Value.Where(s => s.Value.Count > 1))
                                    {
                                        if (!hasMetas)
                                        {
                                            hasMetas = true;
                                        }
                                        string locString = string.Join(",", subResult.Value.Select(loc => $"{loc}{subResult.Key}"));
                                        outputMetaWriter.WriteLine($"[{kvp.Key.Replace("[", string.Empty).Replace("]", string.Empty)}]{subResult.Key} = {locString}");
                                    }
                                }
                            }

                            // With no qualifying group, the meta approach is dropped. The geo type
                            // becomes 0 and a geo file is generated from the data. The ref
                            // parameters carry this switch back to the caller.
                            if (!hasMetas)
                            {
                                localUseMetaFile = false;
                                localGeoFileType = 0;
                                geoFilePath = Globals.TemporaryFilesPath;
                                geoFileName = Globals.TempFileSaTScanGeoFile;
                                SaTScanMakeGeoFile(connection, dataRecordset, geoFilePath, geoFileName, summaryRowVariable1DbField, summaryRowVariable2DbField, summaryRowVariable3DbField, usableStartDate);
                            }

                            // The caller receives every pattern found, including single-member
                            // groups that were not written to the files.
                            metaPatterns = localMetaPatterns;
                        }

                        break;
                    }
            }

            // Clears any earlier results before the runs. A cancel raised while the files were
            // built returns here with these new one-element arrays.
            TheSaTScanClusters = new SaTScanCluster[1];
            TheSaTScanLocations = new SaTScanSignal[1];
            if (Globals.CancelAnalysis)
                return;

            {
                // The number of Monte Carlo simulations is written into every parameter file built
                // below.
                int runIterationsNum = Globals.s_analysisClusterDetectionOptions.NumMonteCarloSimulations;

                // Counts simulated days skipped for lack of data or locations. It is logged when
                // the method completes and stays 0 for the other analysis types.
                int runIterationsCounter = 0;
                var tempColumnNumDict = new Dictionary<string, int>();
                // One insert command on the output table is shared by every SaTScanRetrieveResults
                // call. tempColumnNumDict is filled by this call and passed along with it.
                insertCommand = TorroTec.SQLite_Database.CreateInsertCommand(connection, outputTable, outputFields, ref tempColumnNumDict);
                try
                {
                    // All result rows from every run are inserted under this one transaction.
                    // Commit is reached only when the switch completes. An early return or an
                    // exception skips it, and the finally block still disposes the transaction and
                    // command.
                    runSaTScanTransaction = connection.BeginTransaction();
                    switch (Globals.s_analysisClusterDetectionOptions.AnalysisType)
                    {
                        case ClusterAnalysisType.Retrospective:
                            {
                                // retrospective
                                var allDates = new Dictionary<DateTime, HashSet<string>>();
                                // Groups the case locations by date. Lines without exactly three
                                // tab fields, or with a date not in yyyy/M/d form, are ignored.
                                using (var tempOutputFileReader = new StreamReader(Globals.TemporaryFilesPath + Globals.TempFileSaTScanCasesFile))
                                {
                                    while (!tempOutputFileReader.EndOfStream)
                                    {
                                        string inline = tempOutputFileReader.ReadLine();
                                        thisClusterDate = DateTime.MinValue;
                                        string[] inlineArray = inline.Split('\t');
                                        if (inlineArray.Count() == 3 && DateTime.TryParseExact(inlineArray[2], "yyyy/M/d", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out thisClusterDate))
                                        {
                                            if (allDates.ContainsKey(thisClusterDate))
                                            {
                                                allDates[thisClusterDate].Add(inlineArray[0]);
                                            }
                                            else
                                            {
                                                var hash = new HashSet<string>() { inlineArray[0] };
                                                allDates.Add(thisClusterDate, hash);
                                            }
                                        }
                                    }
                                }

                                // A scan needs at least two distinct locations over all dates. For
                                // example, if every case is at location A the count is 1, nothing
                                // is run, and no results are retrieved.
                                bool dateRangesFailToSupportAnalysis = 2 > allDates.SelectMany(dateAndLocations => dateAndLocations.Value).Distinct().Count();
                                if (!dateRangesFailToSupportAnalysis)
                                {
                                    // CheckScanDates sets daysUntilEndDate for the parameter file
                                    // and may set the flag when the window has too few days.
                                    CheckScanDates(ref daysUntilEndDate, saTScanStartDate, saTScanEndDate, userSummaryColName, ref dateRangesFailToSupportAnalysis);
                                }

                                if (Globals.CancelAnalysis)
                                    return;

                                if (!dateRangesFailToSupportAnalysis)
                                {
                                    // The parameter file ties together the cases, geo, neighbors,
                                    // meta, output and population files with the scan window. A
                                    // failed SaTScanRun sets CancelAnalysis, and the method
                                    // returns without committing.
                                    SaTScanCreateParameterFileVersion_9_7_0(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanCasesFile, localUseMetaFile, localGeoFileType, geoFilePath, geoFileName, Globals.TemporaryFilesPath, Globals.TempFileSaTScanNeighborsFile, Globals.TemporaryFilesPath, Globals.TempSaTScanGeneratedMetaFile, Globals.TempFileSaTScanOutputFile, saTScanStartDate, saTScanEndDate, daysUntilEndDate, runIterationsNum, Globals.TemporaryFilesPath, Globals.TempFileSaTScanPopulationFile);
                                    if (!Globals.CancelAnalysis)
                                    {
                                        modAnalysisRoutines.SaTScanReportProgress(true, TorroTec.Properties.Resources.NonTranslatedResources.SaTScan, -1L);
                                        Globals.CancelAnalysis = !SaTScanRun(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanOutputFile, modAnalysisRoutines.m1_DisplayMessages, saTScanStartDate, saTScanEndDate, daysUntilEndDate);
                                        if (Globals.CancelAnalysis)
                                            return;
                                    }

                                    // A retrospective run does not use per-day counts. It passes
                                    // an empty code dictionary, a 1 by 1 matrix and a day count of
                                    // 0.
                                    s_saTScanCodesDictionary = new Dictionary<string, int>();
                                    s_saTScanNumIsolatesByCodeByDay = new int[1, 1];
                                    // SpatialMultinomial results are not parsed into the table.
                                    // The output, .col, .sci and .gis files are copied into the
                                    // export folder with a shared timestamp prefix. Any export
                                    // format other than Folder throws, which skips Commit.
                                    if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpatialMultinomial)
                                    {
                                        if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == (TorroTec.DataFileFormats.Folder ?? ""))
                                        {
                                            // need to create the folder if it does not exist already
                                            if (!Directory.Exists(Globals.s_analysisExportFiles.FirstExportFilePath))
                                            {
                                                _ = Directory.CreateDirectory(Globals.s_analysisExportFiles.FirstExportFilePath);
                                            }

                                            string baseFilenameTimeStamp = DateTime.Now.ToString("yyyy-MM-dd-HH.mm.ss");
                                            // save a copy of output, .col, .sci and .gis txt files in folder named by export path
                                            File.Copy(Globals.TemporaryFilesPath + Globals.TempFileSaTScanOutputFile, Globals.s_analysisExportFiles.FirstExportFilePath + string.Format("{0}_out.txt", baseFilenameTimeStamp));
                                            File.Copy(Globals.TemporaryFilesPath + Globals.TempFileSaTScanColFile, Globals.s_analysisExportFiles.FirstExportFilePath + string.Format("{0}_out.col.txt", baseFilenameTimeStamp));
                                            File.Copy(Globals.TemporaryFilesPath + Globals.TempFileSaTScanSciFile, Globals.s_analysisExportFiles.FirstExportFilePath + string.Format("{0}_out.sci.txt", baseFilenameTimeStamp));
                                            File.Copy(Globals.TemporaryFilesPath + Globals.TempFileSaTScanGisFile, Globals.s_analysisExportFiles.FirstExportFilePath + string.Format("{0}_out.gis.txt", baseFilenameTimeStamp));
                                        }
                                        else
                                        {
                                            // SpatialMultinomial analysis requires Folder type output.
                                            throw new Exception(TorroTec.TorroTec_Resources.Resources.SpatialMultinomialAnalysesMustUseOutputTypeFolder);
                                        }
                                    }
                                    else
                                    {
                                        SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertCommand, tempColumnNumDict, localUseMetaFile, s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, 0, Globals.s_analysisClusterDetectionOptions.AnalysisMethod, null, analysisSummaryRowVariableCounter, orgToCodeDict);
                                    }
                                }

                                break;
                            }

                        case ClusterAnalysisType.Prospective:
                        case ClusterAnalysisType.SimulatedProspective:
                            {
                                // Builds the static per-day count matrix. Rows are day indices
                                // from the window start, counted from 1. Columns are code ids
                                // numbered from 1 in the order the codes are first seen. Row 0 and
                                // column 0 are not used by the counting code.
                                s_saTScanCodesDictionary = new Dictionary<string, int>();

                                // loop through the dates
                                int baselineDays = Globals.s_analysisClusterDetectionOptions.NumberOfBaselineDays;
                                if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56Baseline)
                                {
                                    // simulate v5 and v6, which erroneously included the start date in the baseline periods
                                    baselineDays -= 1;
                                }

                                if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.Prospective)
                                {
                                    // The window size in days is inclusive of both ends. For
                                    // example, a start of D-365 and an end of D gives 365 + 1 =
                                    // 366 rows.
                                    countOfRowsInProspectivePeriodOfAnalysis = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, saTScanStartDate, saTScanEndDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1);
                                }
                                else if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.SimulatedProspective)
                                {
                                    // The matrix spans from the first simulated day's baseline
                                    // start to the last simulated day. For example, simulated days
                                    // 100 to 109 with 30 baseline days start at day 71, giving 38
                                    // + 1 = 39 rows.
                                    countOfRowsInProspectivePeriodOfAnalysis = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, s_saTScanSimulationStartDate.AddDays(-1 * baselineDays + 1), saTScanSimEndDateCalc, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1);
                                }

                                // The matrix starts with a single column. Each newly seen code
                                // widens it by one.
                                s_saTScanNumIsolatesByCodeByDay = new int[countOfRowsInProspectivePeriodOfAnalysis + 1, 1];
                                string defaultCaseFilePath = Globals.TemporaryFilesPath + Globals.TempFileSaTScanCasesFile;

                                using (var caseFileReader = new StreamReader(defaultCaseFilePath))
                                {
                                    tempInt = 0;
                                    rowSplitArray = new string[4];
                                    while (!caseFileReader.EndOfStream)
                                    {
                                        string rowString = caseFileReader.ReadLine();
                                        result = 0;
                                        // ParseDelimitedLine fills rowSplitArray from index 1, so
                                        // index 1 holds the location code and index 3 holds the
                                        // date text.
                                        TorroTec.Misc.ParseDelimitedLine(rowString, "\t", false, ref result, ref rowSplitArray, 3, true);
                                        code = rowSplitArray[1];
                                        thisOS = rowSplitArray[3];
                                        thisClusterDateFull = Conversions.ToDate(thisOS);
                                        if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.Prospective)
                                        {
                                            // The day index is 1-based from the window start. A
                                            // case on the start day gets 1 and a case on the end
                                            // day gets the row count. Cases outside 0 to the row
                                            // count are ignored.
                                            dayIndex = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, saTScanStartDate, thisClusterDateFull, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1);
                                        }
                                        else if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.SimulatedProspective)
                                        {
                                            // Uses the same origin as the row count for simulated
                                            // prospective, simulation start minus baselineDays
                                            // plus 1, computed through OLE Automation day numbers.
                                            dayIndex = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, DateTime.FromOADate(s_saTScanSimulationStartDate.ToOADate() - baselineDays + 1d), thisClusterDateFull, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1);
                                        }

                                        if (dayIndex >= 0 && dayIndex <= countOfRowsInProspectivePeriodOfAnalysis)
                                        {
                                            // A new code gets id Count+1 and the matrix is rebuilt
                                            // one column wider. Each old row is copied into its
                                            // new row position because Array.Copy treats a 2-D
                                            // array as a flat row-major block. For example, with 3
                                            // rows going from 2 to 3 columns, old row 1 at flat
                                            // offset 2 moves to offset 3.
                                            if (!s_saTScanCodesDictionary.ContainsKey(code))
                                            {
                                                tempInt = s_saTScanCodesDictionary.Count + 1;
                                                s_saTScanCodesDictionary.Add(code, tempInt);
                                                var resize = s_saTScanNumIsolatesByCodeByDay;
                                                s_saTScanNumIsolatesByCodeByDay = new int[countOfRowsInProspectivePeriodOfAnalysis + 1, tempInt + 1];
                                                if (resize is object)
                                                {
                                                    for (int q = 0, loopTo1 = resize.Length / resize.GetLength(1) - 1; q <= loopTo1; q++)
                                                        Array.Copy(resize, q * resize.GetLength(1), s_saTScanNumIsolatesByCodeByDay, q * s_saTScanNumIsolatesByCodeByDay.GetLength(1), Math.Min(resize.GetLength(1), s_saTScanNumIsolatesByCodeByDay.GetLength(1)));
                                                }
                                            }

                                            tempInt2 = s_saTScanCodesDictionary[code];
                                            // Counts one case for this code on this day.
                                            s_saTScanNumIsolatesByCodeByDay[dayIndex, tempInt2] += 1;
                                        }
                                    }
                                }

                                // With a user coordinates file, each location listed there also
                                // gets a code id and a matrix column, even when it has no cases in
                                // the window.
                                if (localGeoFileType == 1)
                                {
                                    using (var tempSrReader = new StreamReader(geoFilePath + geoFileName))
                                    {
                                        while (!tempSrReader.EndOfStream)
                                        {
                                            string inline = tempSrReader.ReadLine();
                                            result = 0;
                                            // Splits on single spaces and drops empty parts, so
                                            // runs of spaces between columns are ignored. An empty
                                            // first element is put back so the first token stays
                                            // at index 1, like ParseDelimitedLine's output.
                                            TorroTec.Misc.ParseDelimitedLine(inline, " ", false, ref result, ref rowSplitArray, 0, true);
                                            var nonEmptyParts = new List<string>() { string.Empty };
                                            nonEmptyParts.AddRange(rowSplitArray.Skip(1).Where(v => !string.IsNullOrWhiteSpace(v)));
                                            rowSplitArray = nonEmptyParts.ToArray();
                                            code = rowSplitArray[1];
                                            if (!s_saTScanCodesDictionary.ContainsKey(code))
                                            {
                                                tempInt = s_saTScanCodesDictionary.Count + 1;
                                                s_saTScanCodesDictionary.Add(code, tempInt);
                                                var resize = s_saTScanNumIsolatesByCodeByDay;
                                                s_saTScanNumIsolatesByCodeByDay = new int[countOfRowsInProspectivePeriodOfAnalysis + 1, tempInt + 1];
                                                if (resize is object)
                                                {
                                                    for (int q = 0, loopTo3 = resize.Length / resize.GetLength(1) - 1; q <= loopTo3; q++)
                                                        Array.Copy(resize, q * resize.GetLength(1), s_saTScanNumIsolatesByCodeByDay, q * s_saTScanNumIsolatesByCodeByDay.GetLength(1), Math.Min(resize.GetLength(1), s_saTScanNumIsolatesByCodeByDay.GetLength(1)));
                                                }
                                            }

                                            tempInt2 = s_saTScanCodesDictionary[code];
                                        }
                                    }
                                }

                                // Clears any earlier results and rebuilds the date-to-locations
                                // map from the cases file, using the same line filter as the
                                // retrospective branch. The simulated loop uses it to test each
                                // day.
                                TheSaTScanClusters = new SaTScanCluster[1];
                                TheSaTScanLocations = new SaTScanSignal[1];
                                allCasesByDate = new Dictionary<DateTime, HashSet<string>>();
                                using (var tempOutputFileReader = new StreamReader(defaultCaseFilePath))
                                {
                                    while (!tempOutputFileReader.EndOfStream)
                                    {
                                        string inline = tempOutputFileReader.ReadLine();
                                        thisClusterDate = DateTime.MinValue;
                                        string[] inlineArray = inline.Split('\t');
                                        if (inlineArray.Count() == 3 && DateTime.TryParseExact(inlineArray[2], "yyyy/M/d", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out thisClusterDate))
                                        {
                                            if (allCasesByDate.ContainsKey(thisClusterDate))
                                            {
                                                allCasesByDate[thisClusterDate].Add(inlineArray[0]);
                                            }
                                            else
                                            {
                                                var hash = new HashSet<string>() { inlineArray[0] };
                                                allCasesByDate.Add(thisClusterDate, hash);
                                            }
                                        }
                                    }
                                }

                                if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.Prospective)
                                {
                                    bool DateRangesFailToSupportAnalysis = false;
                                    // A cancel in CheckScanDates ends the analysis, and too few
                                    // days skip the run, as in the retrospective branch.
                                    CheckScanDates(ref daysUntilEndDate, saTScanStartDate, saTScanEndDate, userSummaryColName, ref DateRangesFailToSupportAnalysis);
                                    if (Globals.CancelAnalysis)
                                        return;
                                    if (DateRangesFailToSupportAnalysis)
                                        break;

                                    SaTScanCreateParameterFileVersion_9_7_0(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanCasesFile, localUseMetaFile, localGeoFileType, geoFilePath, geoFileName, Globals.TemporaryFilesPath, Globals.TempFileSaTScanNeighborsFile, Globals.TemporaryFilesPath, Globals.TempSaTScanGeneratedMetaFile, Globals.TempFileSaTScanOutputFile, saTScanStartDate, saTScanEndDate, daysUntilEndDate, runIterationsNum, Globals.TemporaryFilesPath, Globals.TempFileSaTScanPopulationFile);

                                    if (!Globals.CancelAnalysis)
                                    {
                                        Globals.CancelAnalysis = !SaTScanRun(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanOutputFile, modAnalysisRoutines.m1_DisplayMessages, saTScanStartDate, saTScanEndDate, daysUntilEndDate);
                                        if (Globals.CancelAnalysis)
                                            return;
                                    }

                                    // Passes the full window row count so results can be related
                                    // to the per-day counts built above.
                                    SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertCommand, tempColumnNumDict, localUseMetaFile, s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, countOfRowsInProspectivePeriodOfAnalysis, Globals.s_analysisClusterDetectionOptions.AnalysisMethod, null, analysisSummaryRowVariableCounter, orgToCodeDict);
                                }
                                else if (Globals.s_analysisClusterDetectionOptions.AnalysisType == ClusterAnalysisType.SimulatedProspective)
                                {
                                    // One iteration per simulated day, inclusive. For example,
                                    // simulated days 100 to 109 give 10 iterations, and iteration
                                    // r ends on day 100 + r - 1.
                                    int countOfIterations = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, s_saTScanSimulationStartDate, saTScanSimEndDateCalc, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1);
                                    for (var r = 1; r <= countOfIterations; r++)
                                    {
                                        saTScanEndDate = s_saTScanSimulationStartDate.AddDays(r - 1);

                                        // Sets this iteration's window start. baselineDays was
                                        // already reduced by one under the replicate setting, so
                                        // that mode counts back one day less and is clamped to the
                                        // first data date. The first-isolate setting fixes the
                                        // start at SaTScanProspectiveMinDate. Otherwise, with 30
                                        // baseline days and end day 130, the start is day 100.
                                        if (CALNEVIO.Properties.Settings.Default.SaTScanReplicate56Baseline)
                                        {
                                            // simulate v5 and v6, which erroneously included the start date in the baseline periods
                                            saTScanStartDate = saTScanEndDate.AddDays(-1 * baselineDays);
                                            if (saTScanStartDate < dataStartDate)
                                                saTScanStartDate = dataStartDate;
                                        }
                                        else if (CALNEVIO.Properties.Settings.Default.UseFirstIsolateForProSimPro && Globals.SaTScanProspectiveMinDate != DateTime.MinValue)
                                        {
                                            saTScanStartDate = Globals.SaTScanProspectiveMinDate;
                                        }
                                        else
                                        {
                                            saTScanStartDate = saTScanEndDate.AddDays(-1 * baselineDays);
                                        }

                                        bool DateRangesFailToSupportAnalysis = false;
                                        bool hasNoIsolatesOnEndDate = false;
                                        bool hasNoSpatialVariation = false;
                                        bool useTemporalPoisson = false;
                                        bool useTemporalUniform = false;
                                        CheckScanDates(ref daysUntilEndDate, saTScanStartDate, saTScanEndDate, userSummaryColName, ref DateRangesFailToSupportAnalysis);

                                        // The parameter file is written only on the first
                                        // iteration, using that iteration's window. Later
                                        // iterations pass their own dates to CheckScanDates and
                                        // SaTScanRun.
                                        if (r == 1)
                                        {
                                            SaTScanCreateParameterFileVersion_9_7_0(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanCasesFile, localUseMetaFile, localGeoFileType, geoFilePath, geoFileName, Globals.TemporaryFilesPath, Globals.TempFileSaTScanNeighborsFile, Globals.TemporaryFilesPath, Globals.TempSaTScanGeneratedMetaFile, Globals.TempFileSaTScanOutputFile, saTScanStartDate, saTScanEndDate, daysUntilEndDate, runIterationsNum, Globals.TemporaryFilesPath, Globals.TempFileSaTScanPopulationFile);
                                        }

                                        if (!DateRangesFailToSupportAnalysis)
                                        {
                                            thisClusterDate = saTScanEndDate;

                                            // Only space-time methods are screened further. A day
                                            // with no cases on its end date is skipped.
                                            if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
                                            {
                                                if (allCasesByDate.ContainsKey(thisClusterDate))
                                                {
                                                    var allLocationsOnThisDate = new HashSet<string>();
                                                    bool foundVariation = false;
                                                    // Collects distinct locations seen in the window and
                                                    // stops at the second one. The set therefore ends
                                                    // with one entry, meaning a single location, or two,
                                                    // meaning spatial variation.
                                                    foreach (KeyValuePair<DateTime, HashSet<string>> dateAndLocations in allCasesByDate.Where((KeyValuePair<DateTime, HashSet<string>> kvp) => saTScanStartDate <= kvp.Key && kvp.Key <= saTScanEndDate))
                                                    {
                                                        foreach (string location in dateAndLocations.Value)
                                                        {
                                                            allLocationsOnThisDate.Add(location);
                                                            if (allLocationsOnThisDate.Count > 1)
                                                            {
                                                                foundVariation = true;
                                                                break;
                                                            }
                                                        }

                                                        if (foundVariation)
                                                        {
                                                            break;
                                                        }
                                                    }

                                                    if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation)
                                                    {
                                                        // A space-time permutation scan needs at least two locations
                                                        // in the window, otherwise the day is skipped.
                                                        hasNoSpatialVariation = !foundVariation;
                                                    }
                                                    else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
                                                    {
                                                        // no spatial multinomial
                                                        hasNoSpatialVariation = false;
                                                    }
                                                    else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson)
                                                    {
                                                        // With a single location in the window, a Poisson
                                                        // space-time scan is replaced for this day by an
                                                        // alternate parameter file for a temporal Poisson
                                                        // scan. Results are then read as TemporalPoisson.
                                                        if (allLocationsOnThisDate.Count == 1)
                                                        {
                                                            GenerateAlternateParameterFileForTemporalPoisson();
                                                            useTemporalPoisson = true;
                                                        }
                                                    }
                                                    else if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform)
                                                    {
                                                        // Same substitution for a uniform space-time scan.
                                                        // With a single location, an alternate
                                                        // temporal-uniform parameter file is used and
                                                        // results are read as TemporalUniform.
                                                        if (allLocationsOnThisDate.Count == 1)
                                                        {
                                                            GenerateAlternateParameterFileForTemporalUniform();
                                                            useTemporalUniform = true;
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    hasNoIsolatesOnEndDate = true;
                                                }
                                            }
                                        }

                                        // Logs the first, every hundredth and the last iteration,
                                        // or every iteration when verbose logging is set. For
                                        // example, 250 iterations are logged at r = 1, 100, 200
                                        // and 250.
                                        if (CALNEVIO.Properties.Settings.Default.VerboseSaTScanLog || r == 1 || r % 100 == 0 || r == countOfIterations)
                                        {
                                            string logMessage = string.Join("\t", new[] { DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, modAnalysisRoutines.m1_CurrentAnalysisOrg.Code, $"Iteration: {r}", saTScanStartDate.ToSaTScanString(), saTScanEndDate.ToSaTScanString() });
                                            modAnalysisRoutines.SaTScanReportProgress(true, $"Iteration: {r}", r);
                                            LogSaTScanMessage(logMessage);
                                        }

                                        modAnalysisRoutines.PrintSaTScanUpdate(saTScanEndDate);
                                        // Runs only when the window has enough days, has cases on
                                        // its end date and, for a permutation scan, has at least
                                        // two locations. A failed run or a cancel leaves the loop,
                                        // and the switch then commits the results gathered so far.
                                        if (!DateRangesFailToSupportAnalysis && !hasNoIsolatesOnEndDate && !hasNoSpatialVariation)
                                        {
                                            SaTScanCleanupFiles(false);
                                            if (!Globals.CancelAnalysis)
                                            {
                                                if (useTemporalPoisson)
                                                {
                                                    if (CALNEVIO.Properties.Settings.Default.VerboseSaTScanLog)
                                                    {
                                                        string logMessage = string.Join("\t", new[] { DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, modAnalysisRoutines.m1_CurrentAnalysisOrg.Code, $"Using Temporal Poisson: {r}", saTScanStartDate.ToSaTScanString(), saTScanEndDate.ToSaTScanString() });
                                                        LogSaTScanMessage(logMessage);
                                                    }

                                                    if (!SaTScanRun(Globals.TempFileSaTScanParameterFile_AlternateTemporaryVersion, Globals.TempFileSaTScanOutputFile, modAnalysisRoutines.m1_DisplayMessages, saTScanStartDate, saTScanEndDate, daysUntilEndDate))
                                                        break;
                                                    if (Globals.CancelAnalysis)
                                                        break;
                                                }
                                                else if (useTemporalUniform)
                                                {
                                                    if (CALNEVIO.Properties.Settings.Default.VerboseSaTScanLog)
                                                    {
                                                        string logMessage = string.Join("\t", new[] { DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, modAnalysisRoutines.m1_CurrentAnalysisOrg.Code, $"Using Temporal Uniform: {r}", saTScanStartDate.ToSaTScanString(), saTScanEndDate.ToSaTScanString() });
                                                        LogSaTScanMessage(logMessage);
                                                    }

                                                    if (!SaTScanRun(Globals.TempFileSaTScanParameterFile_AlternateTemporaryVersion, Globals.TempFileSaTScanOutputFile, modAnalysisRoutines.m1_DisplayMessages, saTScanStartDate, saTScanEndDate, daysUntilEndDate))
                                                        break;
                                                    if (Globals.CancelAnalysis)
                                                        break;
                                                }
                                                else if (!SaTScanRun(Globals.TempFileSaTScanParameterFile, Globals.TempFileSaTScanOutputFile, modAnalysisRoutines.m1_DisplayMessages, saTScanStartDate, saTScanEndDate, daysUntilEndDate) || Globals.CancelAnalysis)
                                                    break;
                                            }

                                            // baselineDays + r - 1 is the matrix row for this
                                            // iteration's end date. The row origin is the
                                            // simulation start minus baselineDays plus 1, so with
                                            // 30 baseline days, r = 1 gives row 30, the simulation
                                            // start day. The temporal variants also receive the
                                            // date-to-locations map.
                                            if (useTemporalPoisson)
                                            {
                                                SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertCommand, tempColumnNumDict, localUseMetaFile, s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, baselineDays + r - 1, ClusterAnalysisMethod.TemporalPoisson, allCasesByDate, analysisSummaryRowVariableCounter, orgToCodeDict);
                                            }
                                            else if (useTemporalUniform)
                                            {
                                                SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertCommand, tempColumnNumDict, localUseMetaFile, s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, baselineDays + r - 1, ClusterAnalysisMethod.TemporalUniform, allCasesByDate, analysisSummaryRowVariableCounter, orgToCodeDict);
                                            }
                                            else
                                            {
                                                SaTScanRetrieveResults(ref TheSaTScanClusters, ref TheSaTScanLocations, insertCommand, tempColumnNumDict, localUseMetaFile, s_saTScanCodesDictionary, s_saTScanNumIsolatesByCodeByDay, baselineDays + r - 1, Globals.s_analysisClusterDetectionOptions.AnalysisMethod, null, analysisSummaryRowVariableCounter, orgToCodeDict);
                                            }

                                            if (Globals.CancelAnalysis)
                                                break;
                                        }
                                        else
                                        {
                                            // Counts the skipped day. With verbose logging, one
                                            // reason is logged: the day-count check runs first,
                                            // and the two location checks are only reached when it
                                            // passes.
                                            runIterationsCounter += 1;
                                            if (CALNEVIO.Properties.Settings.Default.VerboseSaTScanLog)
                                            {
                                                if (DateRangesFailToSupportAnalysis == true)
                                                {
                                                    string logMessage = string.Join("\t", new[] { DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, modAnalysisRoutines.m1_CurrentAnalysisOrg.Code, $"Skipping due to too few days in study period: {r}", saTScanStartDate.ToSaTScanString(), saTScanEndDate.ToSaTScanString() });
                                                    LogSaTScanMessage(logMessage);
                                                }

                                                if (hasNoIsolatesOnEndDate)
                                                {
                                                    string logMessage = string.Join("\t", new[] { DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, modAnalysisRoutines.m1_CurrentAnalysisOrg.Code, $"Skipping due to no isolates on study period end date: {r}", saTScanStartDate.ToSaTScanString(), saTScanEndDate.ToSaTScanString() });
                                                    LogSaTScanMessage(logMessage);
                                                }

                                                if (hasNoSpatialVariation)
                                                {
                                                    string logMessage = string.Join("\t", new[] { DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, modAnalysisRoutines.m1_CurrentAnalysisOrg.Code, $"Skipping due to too few locations during study period: {r}", saTScanStartDate.ToSaTScanString(), saTScanEndDate.ToSaTScanString() });
                                                    LogSaTScanMessage(logMessage);
                                                }
                                            }
                                        }
                                    }
                                }

                                break;
                            }
                    }

                    // Reached only when the switch finishes without an early return or exception,
                    // including the paths that skip the run.
                    runSaTScanTransaction.Commit();
                }
                finally
                {
                    // Runs on every exit from the try block, so the shared insert command and the
                    // transaction are released even when an early return skips Commit.
                    if (runSaTScanTransaction != null)
                        runSaTScanTransaction.Dispose();
                    if (insertCommand != null)
                        insertCommand.Dispose();
                }

                // Written only when the method was not left early. It records how many simulated
                // days were skipped, which is 0 for the other analysis types.
                LogSaTScanMessage(string.Join("\t", new[] { DateTime.Now.ToInvarientString("yyyy-MM-dd HH:mm:ss"), Globals.Laboratory.LaboratoryCode, Globals.Analysis.MacroName, modAnalysisRoutines.m1_CurrentAnalysisOrg.Code + "-Completed", $"Iterations skipped:{runIterationsCounter}" }));
            }
        }
    }
}
