/*
 * Produces the displayed or exported output for a finished analysis. PrintStudy is the entry
 * point. It first returns early for quick special reports, BacTrack session promotion,
 * cancellation, an empty organism count and an empty scatterplot. Otherwise it calls
 * LoadOutputFormRoutine for section 1, again for section 2 when m1_TwoPartStudy is set, and a
 * third time for some cluster-alert runs. Each call picks a results table from the study type,
 * print section and cluster analysis, reads it from the session SQLite database, and passes it
 * with sample display widths to AnalysisOutput.LoadOutputForm. State moves through Globals and the
 * static m1_ and s_ fields, some of which the form updates by ref and which are copied back.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.DataManipulation;
using TorroTec.DataManipulation.Export;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class AnalysisOutputRoutines
        {
            /// <summary>
            /// Loads one print section. It resolves the results table name, builds a sort
            /// expression and, for non-file output, one sample row of widest values per column. It
            /// then gives an open connection and a sorted SELECT command to AnalysisOutput, and
            /// shows the form modally only in Screen mode. ClusterAnalysis must be "DailySignals",
            /// "Summary" or "Isolates" when the study is ClusterAlerts, or the method throws.
            /// </summary>
            public static void LoadOutputFormRoutine(int ThePrintSection, string TheExportFilePath, string TheExportFileName, string EARSNet_CAESAR_DataSource, bool EARSNet_CAESAR_EncryptSpecimenNumber, string ClusterAnalysis = "", bool EnforceCodeLists = false, DateTime DalmeRix_Month = default(DateTime), DateTime whoCandidaReportingPeriodStartDate = default(DateTime), DateTime whoCandidaReportingPeriodEndDate = default(DateTime))
            {
                // A study type with no case in the switch below leaves this empty.
                string currentResultsTable = string.Empty;
                // A local copy, so the multi-file case can pass a forced value by ref without
                // overwriting m1_AnalysisFileIterationNumber.
                int AnalysisFilesIterationNumber;
                string sortExpression = string.Empty;
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.ScatterplotSameTestMethod:
                    case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                        {
                            // Scatterplots use the fixed ScatterplotTable name and skip
                            // AdjustOutputRecordsetName.
                            currentResultsTable = ScatterplotTable;
                            break;
                        }

                    case AnalysisStudyTypes.RIS:
                        {
                            string tableName = "RIS";
                            // The base name sits in a local because ref arguments need a variable.
                            // The returned value becomes the table name queried below.
                            currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            break;
                        }

                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            // Listing gives the profile listing in every section.
                            // ListingAndSummary gives the listing in section 1 and the summary in
                            // later sections. Any other option always gives the summary, so
                            // ListingAndSummary in section 2 resolves to ProfileSummary.
                            if (Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.Listing || (Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.ListingAndSummary && ThePrintSection == 1))
                            {
                                string tableName = "ProfileListing";
                                currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            }
                            else
                            {
                                string tableName = "ProfileSummary";
                                currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            }

                            break;
                        }

                    case AnalysisStudyTypes.SusceptibilitySummary:
                        {
                            string tableName = "SUSC";
                            currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            break;
                        }

                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                        {
                            // When SeparateFileUser is false the iteration number is forced to 1.
                            // The name is then adjusted as for the first file, not the current
                            // one.
                            if (!Globals.Analysis.SeparateFileUser)
                            {
                                AnalysisFilesIterationNumber = 1;
                            }
                            else
                            {
                                AnalysisFilesIterationNumber = m1_AnalysisFileIterationNumber;
                            }

                            // MultiFileRisAndDistributions always uses MRIS.
                            // MultiFileSusceptibilitySummary uses MSUSC in section 1 and MRIS in
                            // section 2.
                            if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileRisAndDistributions || ThePrintSection == 2)
                            {
                                string tableName = "MRIS";
                                currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref AnalysisFilesIterationNumber, ref m1_OrganismIterationNumber);
                            }
                            else
                            {
                                string tableName = "MSUSC";
                                currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref AnalysisFilesIterationNumber, ref m1_OrganismIterationNumber);
                            }

                            break;
                        }

                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        {
                            // IsolateListingSummary always reads ListingSummary. IsolateListing
                            // reads IsolateListing in section 1 and ListingSummary in section 2.
                            if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary || ThePrintSection == 2)
                            {
                                string tableName = "ListingSummary";
                                currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            }
                            else
                            {
                                string tableName = "IsolateListing";
                                currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            }

                            break;
                        }

                    case AnalysisStudyTypes.IsolateAlerts:
                        {
                            // Section 1 shows the isolate listing only when IsolateAlertListing is
                            // set. Every other case, including all later sections, reads
                            // AlertSummary.
                            if (ThePrintSection == 1)
                            {
                                if (Globals.Analysis.IsolateAlertListing)
                                {
                                    string tableName = "IsolateListing";
                                    currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                }
                                else
                                {
                                    string tableName = "AlertSummary";
                                    currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                }
                            }
                            else
                            {
                                string tableName = "AlertSummary";
                                currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            }

                            break;
                        }

                    case AnalysisStudyTypes.ClusterAlerts:
                        {
                            // A null ClusterAnalysis is treated as empty and so falls to the
                            // default branch.
                            switch ((ClusterAnalysis ?? ""))
                            {
                                case "DailySignals":
                                    {
                                        string tableName = "ClusterAlertDetails";
                                        currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                        break;
                                    }

                                case "Summary":
                                    {
                                        string tableName = "ClusterAlertSummary";
                                        currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                        break;
                                    }

                                case "Isolates":
                                    {
                                        // m1_ClusterAlertsNeedsProfiles switches the isolate
                                        // output from the plain isolate listing to the profile
                                        // listing of the clusters.
                                        if (m1_ClusterAlertsNeedsProfiles == false)
                                        {
                                            string tableName = "IsolateListingClusters";
                                            currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                        }
                                        else
                                        {
                                            string tableName = "ProfileListingClusters";
                                            currentResultsTable = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                        }

                                        break;
                                    }

                                default:
                                    {
                                        // Any other value, including the empty string PrintStudy
                                        // passes when no cluster analysis was selected, aborts the
                                        // output with this exception.
                                        throw new Exception(string.Format("Invalid Cluster analysis: '{0}'", ClusterAnalysis));
                                    }
                            }

                            break;
                        }

                    case AnalysisStudyTypes.NosocomialListing:
                        {
                            // The nosocomial listing takes its table name from NosocomialListing
                            // without adjustment.
                            currentResultsTable = NosocomialListing.OutputRecordsetName;
                            break;
                        }
                }

                // The print section is passed by ref. The result is appended verbatim as the ORDER
                // BY clause below, or omitted when empty.
                sortExpression = GetSortExpression(ref ThePrintSection, ClusterAnalysis);
                // The connection stays open until the output form is closed and disposed, because
                // the form receives both the connection and the command.
                using (SQLiteConnection conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite)))
                {
                    conn.Open();
                    // NOTE: Instead using the dBase file, we would prefer to use the SQLite Results Table because 1) there will not be any data with nulls,
                    // and 2) we can support longer character strings (for example, Drug Ab [ATEPT] column name in DALMERIX sessions
                    var displayValues = new Dictionary<string, string>();
                    // In File mode displayValues stays empty. The width sampling is only done for
                    // output that is displayed.
                    if (Globals.Analysis.OutputMode != OutputModes.File)
                    {
                        // NOTE: Because we might have used the 'Save to new session' feature in the past which set the column heading to all of the macro columns, 
                        // this may have set entire columns to be non-empty.  We need to figure out the longest textual (without decimal points) or decimal values 
                        // match what will appear in the output displayListView control.  We do this by querying the SQLite Results Table for the longest textual
                        // values, and decimal values using similar decimal places as specified in the field metadata in the main dbase file (DataFields and m1_AnalysisLabDataFields).
                        var columns = SQLite_Database.GetTableSchema(conn, currentResultsTable, true);
                        // Filled by DefineOutputDataFields through ref parameters. dataFields and
                        // otherInfo are parallel arrays describing the same fields by index.
                        DataField[] dataFields = null;
                        DataFieldOtherInfo[] otherInfo = null;
                        string stringISOLATE_NO_String = string.Empty;
                        // These ref arguments must be definitely assigned before the call. Their
                        // returned values are not read in this method.
                        DateTime zSampleDateMinFieldLowest = DateTime.Parse("0001-01-01");
                        DateTime zSampleDateMaxFieldHighest = DateTime.Parse("0001-01-01");
                        int MACROprofileDrugsTotalCurrent = 0;
                        int MACROdrugCountCurrent = 0;
                        modReports.DefineOutputDataFields(ref currentResultsTable, ref m1_AnalysisLabDataFields, ref dataFields, ref otherInfo, ref m1_SummaryColumnHeadings, ref MACROprofileDrugsTotalCurrent, ref m1_ProfileDrugsTotalCurrent, ref MACROdrugCountCurrent, ref stringISOLATE_NO_String, ref zSampleDateMinFieldLowest, ref zSampleDateMaxFieldHighest, showErrorMessages: true);
                        // The first element is dropped from both arrays alike, so an index into
                        // fieldList still points at the matching DecimalPoint in fieldInfo.
                        var fieldList = dataFields.Skip(1).ToList();
                        var fieldInfo = otherInfo.Skip(1).ToList();
                        // Builds one SELECT with a scalar subquery per column. For float, double
                        // or decimal columns it takes the value with the largest absolute value,
                        // rounded to the field's DecimalPoint. For other columns it takes the
                        // longest non-blank text. For example, values 3.14159 and -12.5 with
                        // DecimalPoint 2 yield "-12.5", which is wider than "3.14". Columns are
                        // matched by comparing the upper-cased dbName to the schema key, and First
                        // throws if no field matches.
                        using (var dbCommand = new SQLiteCommand(string.Format("SELECT {0}", string.Join(", ", columns.Select(field => (new Type[] { typeof(float), typeof(double), typeof(decimal) }).Contains(field.Value.FieldType) ? string.Format("(SELECT COALESCE(CAST(ROUND([{0}], {1}) AS TEXT), '0') FROM [{2}] ORDER BY ABS([{0}]) DESC LIMIT 1) AS [{0}]", field.Key, fieldInfo[fieldList.IndexOf(fieldList.First(f => (f.dbName.ToUpperInvariant() ?? "") == (field.Key ?? "")))].DecimalPoint, currentResultsTable) : String.Format("(SELECT COALESCE(CAST([{0}] AS TEXT), '') FROM [{1}] WHERE TRIM(COALESCE(CAST([{0}] AS TEXT), '')) <> '' ORDER BY LENGTH(CAST([{0}] AS TEXT)) DESC LIMIT 1) AS [{0}]", field.Key, currentResultsTable)))), conn))
                        using (var dbReader = dbCommand.ExecuteReader())
                        {
                            // The query has no outer FROM, so it returns exactly one row. Each
                            // column key maps to its widest sample string for the form to size its
                            // display.
                            if (dbReader.Read())
                            {
                                foreach (var field in columns)
                                    displayValues.Add(field.Key, DatabaseHelper.NullSafeString(dbReader[field.Key]));
                            }
                        }
                    }

                    // SELECT * keeps every results column. The sort expression is inserted as SQL
                    // text, not as a parameter.
                    string selectSQL = string.Format("SELECT * FROM [{0}]", currentResultsTable);
                    if (!string.IsNullOrEmpty(sortExpression))
                        selectSQL += string.Format(" ORDER BY {0}", sortExpression);
                    using (var cmdResults = new SQLiteCommand(selectSQL, conn))
                    using (var frmOutput = new AnalysisOutput())
                    {
                        {
                            // LoadOutputForm takes the organism name and iteration count by ref.
                            // They are copied to locals, with the count field cast to int, and the
                            // possibly changed values are written back after the call.
                            string tempOrganism = m1_CurrentAnalysisOrg.Name;
                            int tempIterationCountOrgSelection = (int)s_iterationCountOrgSelection;
                            // The form reads the rows from cmdResults on the open connection. It
                            // returns false when the results could not be loaded.
                            bool outputLoaded = frmOutput.LoadOutputForm(conn, cmdResults, displayValues, ref ThePrintSection, ref currentResultsTable, ref tempOrganism, ref tempIterationCountOrgSelection, ref TheExportFilePath, ref TheExportFileName, ref Globals.s_analysisExportFiles.OutputFileFormat, Globals.s_analysisExportFiles.OutputToCALNEVIOStructure, ref s_nxy, ref m1_SummaryColumnHeadings, ref s_summaryColumnFieldType, ref m1_AnalysisSummaryColumnTimeInterval, ref s_lowestDate, ref s_highestDate, ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent, ref m1_DisplayMessageBoxes, DalmeRix_Month, ClusterAnalysis, EARSNet_CAESAR_DataSource, EARSNet_CAESAR_EncryptSpecimenNumber, EnforceCodeLists, whoCandidaReportingPeriodStartDate, whoCandidaReportingPeriodEndDate);
                            m1_CurrentAnalysisOrg.Name = tempOrganism;
                            s_iterationCountOrgSelection = tempIterationCountOrgSelection;
                            // Only Screen mode shows the loaded form. In the other modes the form
                            // is disposed at the end of the using block without being shown.
                            if (outputLoaded && Globals.Analysis.OutputMode == OutputModes.Screen)
                                FormHelper.ShowModalChild(null, frmOutput, true);
                            // The failure message is suppressed when m1_DisplayMessageBoxes is
                            // false.
                            if (!outputLoaded && m1_DisplayMessageBoxes)
                                Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorInDisplayingTheResults, MsgBoxStyle.OkOnly);
                        }
                    }
                }
            }

            /// <summary>
            /// Runs the output for the current analysis after the early-exit checks. Section 1
            /// always runs unless cancelled, section 2 runs for two-part studies, and an extra
            /// cluster isolate section runs when the row variables call for it.
            /// Globals.CancelAnalysis is rechecked between sections so a cancel stops the remaining
            /// sections.
            /// </summary>
            public static void PrintStudy(DateTime DalmeRix_Month = default(DateTime), string EARSNetCAESAR_DataSource = "", bool EARSNetEncryptSpecimenNumber = false, DateTime whoCandidaReportingPeriodStartDate = default(DateTime), DateTime whoCandidaReportingPeriodEndDate = default(DateTime), bool EnforceCodeLists = false)
            {
                int ThePrintSection;
                string TheExportFilePath, TheExportFileName, ClusterAnalysis;

                // Quick special reports produce no output here.
                if (s_quickAnalysisSpecialReports)
                    return;

                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                {
                    // BacTrack studies open no output form. The temporary session file, when
                    // present, is moved over the application copy under a shared file lock.
                    if (File.Exists(Globals.TemporaryFilesPath + Globals.TempFileBacTrackSession))
                    {
                        using (SharedResourceLock.Acquire("file", SharedResourceLock.NormalizePath(Globals.ApplicationPath + BacTrackFileName), SharedResourceLock.SharedFileTimeout))
                        {
                            // Retries on IOException every 500 ms until SharedFileTimeout has
                            // passed since the lock was taken. After that the exception filter is
                            // false and the IOException propagates. A 5-second timeout would allow
                            // about 10 attempts.
                            var deadline = DateTime.UtcNow + SharedResourceLock.SharedFileTimeout;
                            while (true)
                            {
                                try
                                {
                                    // File.Replace needs an existing destination, so File.Move is
                                    // used for the first copy. The null backup argument means no
                                    // backup of the replaced file is kept.
                                    if (File.Exists(Globals.ApplicationPath + BacTrackFileName))
                                        File.Replace(
                                            Globals.TemporaryFilesPath + Globals.TempFileBacTrackSession,
                                            Globals.ApplicationPath + BacTrackFileName,
                                            null);
                                    else
                                        File.Move(
                                            Globals.TemporaryFilesPath + Globals.TempFileBacTrackSession,
                                            Globals.ApplicationPath + BacTrackFileName);
                                    // Leaving the loop after a successful replace or move ends the
                                    // retry.
                                    break;
                                }
                                catch (IOException) when (DateTime.UtcNow < deadline)
                                {
                                    Thread.Sleep(500);
                                }
                            }
                        }
                    }
                    return;
                }

                // A cancelled analysis produces no output.
                if (Globals.CancelAnalysis == true)
                    return;

                // count of organisms is zero
                if (s_iterationCountOrgSelection == 0L)
                {
                    // With Folder output and no organisms, the first export folder is opened in
                    // the shell instead of showing a message. Batch mode skips this, as does a
                    // folder that does not exist.
                    if (Globals.s_analysisExportFiles.OutputFileFormat == DataFileFormats.Folder)
                    {
                        if (!Globals.s_batchMode) { if (Directory.Exists(Globals.s_analysisExportFiles.FirstExportFilePath)) { Process.Start(Globals.s_analysisExportFiles.FirstExportFilePath); } }
                    }
                    else if (m1_DisplayMessageBoxes)
                    {
                        Interaction.MsgBox(Resources.NoResultsHaveBeenFoundMatchingYourSelectionCriteria, MsgBoxStyle.Exclamation);
                    }
                    return;
                }

                if (Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotSameTestMethod || Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotDifferentTestMethod)
                {
                    // With no graph points, the message depends on s_scatterPlotBothDrugsTested.
                    // False means no isolate had both antibiotics tested. True means they were
                    // tested but had no measurements, so interpretations are suggested.
                    if (s_graphTot == 0)
                    {
                        if (m1_DisplayMessageBoxes)
                        {
                            if (s_scatterPlotBothDrugsTested == false)
                            {
                                Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.NoIsolatesTestedWithTheseTwoAntibioticsWereFound, MsgBoxStyle.Exclamation);
                            }
                            else
                            {
                                Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.NoTestMeasurementsForTheseTwoAntibioticsWereFound + "\r" + TorroTec.TorroTec_Resources.Resources.YouShouldRepeatTheAnalysisUsingTestInterpretations, MsgBoxStyle.Exclamation);
                            }
                        }

                        return;
                    }
                }

                // For DHIS2 output any existing metadata file is deleted before the sections are
                // produced.
                if (Globals.s_analysisExportFiles.OutputFileFormat == DataFileFormats.DHIS2)
                {
                    if (!string.IsNullOrEmpty(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName))
                    {
                        if (File.Exists(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName))
                            File.Delete(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName);
                    }
                }

                // Print first section for the first 2-part study
                ThePrintSection = 1;
                // Section 1 always writes to the first export file.
                TheExportFilePath = Globals.s_analysisExportFiles.FirstExportFilePath;
                TheExportFileName = Globals.s_analysisExportFiles.FirstExportFileName;
                if (Globals.CancelAnalysis)
                    return;
                // Cluster analysis options
                ClusterAnalysis = string.Empty;
                // Only one analysis goes to section 1, chosen in the order DailySignals, Summary,
                // Isolates. The value is set for every study but read only by the ClusterAlerts
                // case.
                if (Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals)
                    ClusterAnalysis = "DailySignals";
                else if (Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary)
                    ClusterAnalysis = "Summary";
                else if (Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates)
                    ClusterAnalysis = "Isolates";
                LoadOutputFormRoutine(ThePrintSection, TheExportFilePath, TheExportFileName, EARSNetCAESAR_DataSource, EARSNetEncryptSpecimenNumber, ClusterAnalysis, EnforceCodeLists, DalmeRix_Month, whoCandidaReportingPeriodStartDate, whoCandidaReportingPeriodEndDate);
                if (Globals.CancelAnalysis)
                    return;

                // Print second section for the 2-part study
                if (m1_TwoPartStudy)
                {
                    // Section 2 picks its export target from the number of export files. With 0 it
                    // gets no path, with 1 it shares the first file, and with 2 it uses the
                    // second; any other count keeps the section 1 values. Its cluster analysis is
                    // Summary, else Isolates, never DailySignals, so selecting DailySignals and
                    // Summary gives DailySignals then Summary.
                    ThePrintSection = 2;
                    switch (Globals.s_analysisExportFiles.NumExportFiles)
                    {
                        case 0:
                            {
                                TheExportFilePath = string.Empty;
                                TheExportFileName = string.Empty;
                                break;
                            }

                        case 1:
                            {
                                TheExportFilePath = Globals.s_analysisExportFiles.FirstExportFilePath;
                                TheExportFileName = Globals.s_analysisExportFiles.FirstExportFileName;
                                break;
                            }

                        case 2:
                            {
                                TheExportFilePath = Globals.s_analysisExportFiles.SecondExportFilePath;
                                TheExportFileName = Globals.s_analysisExportFiles.SecondExportFileName;
                                break;
                            }
                    }

                    // Cluster analysis options
                    if (Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary)
                        ClusterAnalysis = "Summary";
                    else if (Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates)
                        ClusterAnalysis = "Isolates";
                    else
                        ClusterAnalysis = string.Empty;
                    // Like section 1, this call passes the WHO Candida period dates.
                    LoadOutputFormRoutine(ThePrintSection, TheExportFilePath, TheExportFileName, EARSNetCAESAR_DataSource, EARSNetEncryptSpecimenNumber, ClusterAnalysis, EnforceCodeLists, DalmeRix_Month, whoCandidaReportingPeriodStartDate, whoCandidaReportingPeriodEndDate);
                }

                // Stops before the extra cluster section when the user cancelled during section 1
                // or 2.
                if (Globals.CancelAnalysis)
                    return;

                // The extra section applies only when Isolates was selected together with
                // DailySignals or Summary, because in that case Isolates was not produced in
                // section 1.
                if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts && Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates)
                {
                    if (Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals || Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary)
                    {
                        // Only these cluster detection methods, including None, qualify for the
                        // extra isolate section.
                        if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.None || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalPoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
                        {
                            string rowVariable1Name, rowVariable2Name, rowVariable3Name;
                            // A row variable of -1 means none is set, and it is then treated as
                            // the resistance profile.
                            if (Globals.Analysis.ClusterAlertsRowVariable1 != -1)
                                rowVariable1Name = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable1].dbName;
                            else
                                rowVariable1Name = CommonFields.ResistanceProfiles.Profile;
                            if (Globals.Analysis.ClusterAlertsRowVariable2 != -1)
                                rowVariable2Name = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable2].dbName;
                            else
                                rowVariable2Name = CommonFields.ResistanceProfiles.Profile;
                            if (Globals.Analysis.ClusterAlertsRowVariable3 != -1)
                                rowVariable3Name = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable3].dbName;
                            else
                                rowVariable3Name = CommonFields.ResistanceProfiles.Profile;
                            // If we need isolates, set it now
                            if (((rowVariable1Name ?? "") != (CommonFields.Microbiology.Organism ?? "") && (rowVariable2Name ?? "") != (CommonFields.Microbiology.Organism ?? "") && (rowVariable3Name ?? "") != (CommonFields.Microbiology.Organism ?? "")) && ((rowVariable1Name ?? "") != (CommonFields.ResistanceProfiles.Profile ?? "") && (rowVariable2Name ?? "") != (CommonFields.ResistanceProfiles.Profile ?? "") && (rowVariable3Name ?? "") != (CommonFields.ResistanceProfiles.Profile ?? "")))
                            {
                                // The extra section runs only when none of the three row variables
                                // is Organism or Profile. Since an unset variable counts as
                                // Profile, all three must be set to other lab fields. For example,
                                // two lab fields plus Organism skip this section.
                                ThePrintSection = 3;
                                ClusterAnalysis = "Isolates";
                                // Section 3 reuses the export path and name left by the last
                                // section that ran.
                                LoadOutputFormRoutine(ThePrintSection, TheExportFilePath, TheExportFileName, EARSNetCAESAR_DataSource, EARSNetEncryptSpecimenNumber, ClusterAnalysis, EnforceCodeLists, DalmeRix_Month);
                            }
                        }
                    }
                }
            }
        }
    }
}
