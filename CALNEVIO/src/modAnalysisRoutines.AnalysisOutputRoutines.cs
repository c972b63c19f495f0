/*
 * Selects the session results table that matches the current study type and print section, reads
 * it from the temporary SQLite session file, and hands it to an AnalysisOutput form that either
 * shows it on screen or writes export files. LoadOutputFormRoutine does one section: it picks the
 * table, builds the sort order, samples the widest value of each column for on-screen layouts,
 * then runs the form. PrintStudy drives a whole run: it handles the BacTrack file move, the
 * no-result and empty-scatterplot messages, then calls LoadOutputFormRoutine for section 1, for
 * section 2 of two-part studies, and for a third Isolates section of some cluster-alert runs. Both
 * methods read and update shared static state such as the iteration counters, the summary column
 * headings and the export file settings.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using static CALNEVIO.modAnalysisRoutines;
using static TorroTec.SQLite_Database;

namespace CALNEVIO;

internal static partial class modAnalysisRoutines
{

    internal partial class AnalysisOutputRoutines
    {
        //Load the Output Details Form
        public static void LoadOutputFormRoutine(int ThePrintSection, string TheExportFilePath, string TheExportFileName, string EARSNet_CAESAR_DataSource, bool EARSNet_CAESAR_EncryptSpecimenNumber, string ClusterAnalysis = "", bool EnforceCodeLists = false, DateTime DalmeRix_Month = default, DateTime whoCandidaReportingPeriodStartDate = default, DateTime whoCandidaReportingPeriodEndDate = default)
        {
            // The analysis runs on a worker, and under Mono one thread serves the windows (one shown on another
            // thread hung at its first scroll): the output window is made and shown on the main window's thread, the worker waiting
            var mainForm = Application.OpenForms.OfType<CALNEVIO_MainForm>().FirstOrDefault();
            if (Globals.Analysis.OutputMode == OutputModes.Screen && mainForm != null && mainForm.InvokeRequired)
            {
                mainForm.Invoke((Action)(() => LoadOutputFormRoutine(ThePrintSection, TheExportFilePath, TheExportFileName, EARSNet_CAESAR_DataSource, EARSNet_CAESAR_EncryptSpecimenNumber, ClusterAnalysis, EnforceCodeLists, DalmeRix_Month, whoCandidaReportingPeriodStartDate, whoCandidaReportingPeriodEndDate)));
                return;
            }
            // Stays empty for any study type that no case below handles, so such a study is
            // queried against an empty table name.
            string currentResultsTable = string.Empty;
            switch (Globals.Analysis.Study)
            {
                // Both scatterplot variants use the fixed ScatterplotTable name, without file or
                // organism iteration numbers.
                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    {
                        currentResultsTable = ScatterplotTable;
                        break;
                    }
                case AnalysisStudyTypes.RIS:
                    {
                        {
                            // AdjustOutputRecordsetName takes its base name by ref, so each case
                            // copies the literal into a local first; the returned name combines
                            // the base with the current file and organism iteration numbers.
                            string withBlock = "RIS";
                            currentResultsTable = AdjustOutputRecordsetName(ref withBlock, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                        }

                        break;
                    }
                case AnalysisStudyTypes.ResistanceProfiles:
                    {
                        // Because && binds tighter than ||, this reads Listing, or
                        // ListingAndSummary on print section 1; ListingAndSummary on any other
                        // section, and the Summary option, fall through to the profile summary
                        // table.
                        if (Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.Listing || Globals.Analysis.ProfileListingAndSummaryOption == ResistanceProfileAnalysisOptions.ListingAndSummary && ThePrintSection == 1)
                        {
                            string withBlock1 = "ProfileListing";
                            currentResultsTable = AdjustOutputRecordsetName(ref withBlock1, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                        }
                        else
                        {
                            string withBlock2 = "ProfileSummary";
                            currentResultsTable = AdjustOutputRecordsetName(ref withBlock2, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                        }

                        break;
                    }
                case AnalysisStudyTypes.SusceptibilitySummary:
                    {
                        string withBlock3 = "SUSC";
                        currentResultsTable = AdjustOutputRecordsetName(ref withBlock3, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                        break;
                    }
                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        // Chooses the file number used to name the multi-file output tables: fixed
                        // at 1 unless the user chose separate files, in which case the current
                        // file iteration number is used.
                        int second_file_NumberForOutputTableNames;
                        if (Globals.Analysis.SeparateFileUser == false)
                        {
                            second_file_NumberForOutputTableNames = 1;
                        }
                        else
                        {
                            second_file_NumberForOutputTableNames = m1_AnalysisFileIterationNumber;
                        }

                        // MultiFileRisAndDistributions always reads the MRIS table;
                        // MultiFileSusceptibilitySummary reads MRIS only on print section 2 and
                        // MSUSC otherwise.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileRisAndDistributions || ThePrintSection == 2)
                        {
                            {
                                string withBlock4 = "MRIS";
                                // The local second_file number is passed instead of
                                // m1_AnalysisFileIterationNumber, so the shared counter is not
                                // handed to this call by ref.
                                currentResultsTable = AdjustOutputRecordsetName(ref withBlock4, ref second_file_NumberForOutputTableNames, ref m1_OrganismIterationNumber);
                            }
                        }
                        else
                        {
                            {
                                string withBlock5 = "MSUSC";
                                currentResultsTable = AdjustOutputRecordsetName(ref withBlock5, ref second_file_NumberForOutputTableNames, ref m1_OrganismIterationNumber);
                            }
                        }

                        break;
                    }
                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                    {
                        // IsolateListingSummary always reads the summary table; IsolateListing
                        // reads the listing on section 1 and the summary on section 2.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateListingSummary || ThePrintSection == 2)
                        {
                            {
                                string withBlock6 = "ListingSummary";
                                currentResultsTable = AdjustOutputRecordsetName(ref withBlock6, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            }
                        }
                        else
                        {
                            {
                                string withBlock7 = "IsolateListing";
                                currentResultsTable = AdjustOutputRecordsetName(ref withBlock7, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            }
                        }

                        break;
                    }
                case AnalysisStudyTypes.IsolateAlerts:
                    {
                        // On section 1 the IsolateAlertListing option picks the listing or the
                        // alert summary; every later section reads the alert summary.
                        if (ThePrintSection == 1)
                        {
                            if (Globals.Analysis.IsolateAlertListing)
                            {
                                {
                                    string withBlock8 = "IsolateListing";
                                    currentResultsTable = AdjustOutputRecordsetName(ref withBlock8, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                }
                            }
                            else
                            {
                                {
                                    string withBlock9 = "AlertSummary";
                                    currentResultsTable = AdjustOutputRecordsetName(ref withBlock9, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                }
                            }
                        }
                        else
                        {
                            {
                                string withBlock10 = "AlertSummary";
                                currentResultsTable = AdjustOutputRecordsetName(ref withBlock10, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                            }
                        }

                        break;
                    }
                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        {
                            // A null ClusterAnalysis is treated as empty, which matches none of
                            // the three names and so reaches the exception below.
                            var withBlock11 = ClusterAnalysis ?? "";
                            if (withBlock11 == "DailySignals")
                            {
                                {
                                    string withBlock12 = "ClusterAlertDetails";
                                    currentResultsTable = AdjustOutputRecordsetName(ref withBlock12, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                }
                            }
                            else if (withBlock11 == "Summary")
                            {
                                {
                                    string withBlock13 = "ClusterAlertSummary";
                                    currentResultsTable = AdjustOutputRecordsetName(ref withBlock13, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                }
                            }
                            else if (withBlock11 == "Isolates")
                            {
                                // The Isolates cluster output comes from the profile-based table
                                // when m1_ClusterAlertsNeedsProfiles is set, and from the plain
                                // isolate listing otherwise.
                                if (m1_ClusterAlertsNeedsProfiles == false)
                                {
                                    {
                                        string withBlock14 = "IsolateListingClusters";
                                        currentResultsTable = AdjustOutputRecordsetName(ref withBlock14, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                    }
                                }
                                else
                                {
                                    {
                                        string withBlock15 = "ProfileListingClusters";
                                        currentResultsTable = AdjustOutputRecordsetName(ref withBlock15, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                    }
                                }
                            }
                            else
                            {
                                // Any other value, including the empty string PrintStudy passes
                                // when no cluster analysis is selected, stops the routine before
                                // the database is opened.
                                throw new global::System.Exception(string.Format("Invalid Cluster analysis: '{0}'", ClusterAnalysis));
                            }
                        }

                        break;
                    }
                case AnalysisStudyTypes.NosocomialListing:
                    {
                        // The nosocomial listing table name comes from NosocomialListing and is
                        // not adjusted by iteration numbers.
                        currentResultsTable = NosocomialListing.OutputRecordsetName;
                        break;
                    }
            }

            // Computed before the connection opens; ThePrintSection is passed by ref, so any
            // change GetSortExpression makes to it is seen by the rest of this method and by
            // LoadOutputForm.
            string customOrderBy = GetSortExpression(ref ThePrintSection, ClusterAnalysis);
            // One connection to the session database serves both the column sample query and
            // LoadOutputForm; it is disposed when this block ends, so the form must finish all
            // reading before this method returns, which the modal display below ensures.
            using (var connection = new SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, false)))
            {
                connection.Open();

                var customValues = new Dictionary<string, string>();
                // The sample values are gathered only for screen-style output; in File mode
                // customValues stays empty when passed to the form.
                if (Globals.Analysis.OutputMode != OutputModes.File)
                {
                    var schema = GetTableSchema(connection, currentResultsTable, true);
                    TorroTec.DataField[] tempArray3 = null;
                    DataFieldOtherInfo[] tempArray4 = null;
                    // These locals are passed by ref to DefineOutputDataFields and their returned
                    // values are not read afterwards.
                    int tempRef_Analysis_StudyPhaseTotalCurrent = 0;
                    int tempRef_Analysis_StudyPhasePrimaryCurrent = 0;
                    string tempRef_IsolateAlertsSelectedStratification = "";
                    DateTime tempRef_ClusterAlertsAtypicalPeriodStart = DateTime.Parse("0001-01-01");
                    DateTime tempRef_ClusterAlertsAtypicalPeriodEnd = DateTime.Parse("0001-01-01");
                    // Fills tempArray3 and tempArray4 with field definitions and their extra info
                    // for currentResultsTable; the two arrays are read in step, so index i of one
                    // describes the same column as index i of the other.
                    modReports.DefineOutputDataFields(ref currentResultsTable, ref m1_AnalysisLabDataFields, ref tempArray3, ref tempArray4, ref m1_SummaryColumnHeadings, ref tempRef_Analysis_StudyPhaseTotalCurrent, ref m1_ProfileDrugsTotalCurrent, ref tempRef_Analysis_StudyPhasePrimaryCurrent, ref tempRef_IsolateAlertsSelectedStratification, ref tempRef_ClusterAlertsAtypicalPeriodStart, ref tempRef_ClusterAlertsAtypicalPeriodEnd, true);
                    // Element 0 of both arrays is dropped, so the lists hold only the fields from
                    // index 1 up and stay aligned with each other.
                    var dataFields = tempArray3.Skip(1).ToList();
                    var dataFieldsOtherInfo = tempArray4.Skip(1).ToList();
                    // Builds one SELECT made of a scalar subquery per column. Float, double and
                    // decimal columns return their value with the largest absolute size, rounded
                    // to that field's DecimalPoint and cast to text, or '0' when the table has no
                    // value; for example -12.345 and 3.2 with DecimalPoint 1 give '-12.3'. Other
                    // columns return their longest non-blank text. A numeric column whose key
                    // matches no upper-cased dbName makes First throw.
                    string customLookupSql = string.Format("SELECT {0}", string.Join(", ", schema
                        .Select(field =>
                            new[] { typeof(float), typeof(double), typeof(decimal) }.Contains(field.Value.FieldType) ?
                                string.Format("(SELECT COALESCE(CAST(ROUND([{0}], {1}) AS TEXT), '0') FROM [{2}] ORDER BY ABS([{0}]) DESC LIMIT 1) AS [{0}]",
                                    field.Key,
                                    dataFieldsOtherInfo[dataFields.IndexOf(dataFields.First(f => (f.dbName.ToUpperInvariant() ?? "") == (field.Key ?? "")))].DecimalPoint,
                                    currentResultsTable) :
                                string.Format("(SELECT COALESCE(CAST([{0}] AS TEXT), '') FROM [{1}] WHERE TRIM(COALESCE(CAST([{0}] AS TEXT), '')) <> '' ORDER BY LENGTH(CAST([{0}] AS TEXT)) DESC LIMIT 1) AS [{0}]",
                                    field.Key,
                                    currentResultsTable))));
                    using (var command = new SQLiteCommand(customLookupSql, connection))
                    {
                        using (var reader = command.ExecuteReader())
                        {
                            // A SELECT made only of scalar subqueries always yields one row; a
                            // text column with no non-blank value gives NULL there, which
                            // NullSafeString converts before it is stored.
                            if (reader.Read())
                            {
                                foreach (var field in schema)
                                {
                                    // Keys come straight from the schema dictionary, so each
                                    // column is added once and Add does not meet a duplicate key.
                                    customValues.Add(field.Key, TorroTec.DatabaseHelper.NullSafeString(reader[field.Key]));
                                }
                            }
                        }
                    }
                }

                // The sort expression is appended as raw SQL; when it is empty the rows come back
                // in the table's own order.
                string customResultsSql = string.Format("SELECT * FROM [{0}]", currentResultsTable);
                if (!string.IsNullOrEmpty(customOrderBy))
                {
                    customResultsSql += string.Format(" ORDER BY {0}", customOrderBy);
                }

                using (var command = new SQLiteCommand(customResultsSql, connection))
                {
                    // Created before the try so the finally block can dispose the form even if
                    // LoadOutputForm throws.
                    var analysisOutput = new AnalysisOutput();
                    try
                    {
                        // Values that cannot be passed by ref directly, such as the organism name
                        // and the long iteration counter, are copied into locals and written back
                        // after the call, so changes made by LoadOutputForm reach the shared
                        // state.
                        string[] tempRef_SummaryColumnHeadings = m1_SummaryColumnHeadings;
                        string tempRef_s_summaryColumnFieldType = s_summaryColumnFieldType;
                        string tempRef_m1_CurrentAnalysisOrgName = m1_CurrentAnalysisOrg.Name;
                        // The long counter is narrowed to int for the call and widened again on
                        // the way back.
                        int tempRef_s_iterationCountOrgSelection = (int)s_iterationCountOrgSelection;
                        // LoadOutputForm receives the open connection, the command holding the
                        // results query and the sampled widest values, plus the export path, file
                        // name and format; its result reports whether the results could be
                        // prepared.
                        bool result = analysisOutput.LoadOutputForm(connection, command, customValues, ref ThePrintSection, ref currentResultsTable, ref tempRef_m1_CurrentAnalysisOrgName, ref tempRef_s_iterationCountOrgSelection, ref TheExportFilePath, ref TheExportFileName, ref Globals.s_analysisExportFiles.OutputFileFormat, Globals.s_analysisExportFiles.OutputToCALNEVIOStructure, ref s_nxy, ref tempRef_SummaryColumnHeadings, ref tempRef_s_summaryColumnFieldType, ref m1_AnalysisSummaryColumnTimeInterval, ref s_lowestDate, ref s_highestDate, ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent, ref m1_DisplayMessageBoxes, DalmeRix_Month, ClusterAnalysis, EARSNet_CAESAR_DataSource, EARSNet_CAESAR_EncryptSpecimenNumber, EnforceCodeLists, whoCandidaReportingPeriodStartDate, whoCandidaReportingPeriodEndDate);
                        m1_SummaryColumnHeadings = tempRef_SummaryColumnHeadings;
                        s_summaryColumnFieldType = tempRef_s_summaryColumnFieldType;
                        m1_CurrentAnalysisOrg.Name = tempRef_m1_CurrentAnalysisOrgName;
                        s_iterationCountOrgSelection = tempRef_s_iterationCountOrgSelection;
                        // The form is shown only for screen output; in other modes no window is
                        // opened here, and a true result simply lets the routine end.
                        if (result && Globals.Analysis.OutputMode == OutputModes.Screen)
                        {
                            // Shown modally, so this call blocks until the user closes the window,
                            // and only then are the form and connection disposed.
                            TorroTec.FormHelper.ShowModalChild(null, analysisOutput, true, FormStartPosition.CenterParent);
                        }

                        // A failed load is reported only when message boxes are enabled; otherwise
                        // it ends silently.
                        if (!result && m1_DisplayMessageBoxes)
                        {
                            Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.ThereWasAnErrorInDisplayingTheResults, MsgBoxStyle.OkOnly);
                        }
                    }
                    finally
                    {
                        if (analysisOutput is not null)
                            ((global::System.IDisposable)analysisOutput).Dispose();
                    }
                }
            }
        }





        //Output results

        public static void PrintStudy(DateTime DalmeRix_Month = default, string EARSNetCAESAR_DataSource = "", bool EARSNetEncryptSpecimenNumber = false, DateTime whoCandidaReportingPeriodStartDate = default, DateTime whoCandidaReportingPeriodEndDate = default, bool EnforceCodeLists = false)
        {
            // Print section number passed to LoadOutputFormRoutine: 1 for the first part, 2 for
            // the second part of a two-part study, 3 for the extra Isolates cluster section.
            int d;
            bool no_files = false;

            // Quick-analysis special reports leave the method before any file is moved or any
            // output is produced.
            if (s_quickAnalysisSpecialReports)
                // not being output that way
                return;

            // move the bactrack session file to current directory
            if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
            {
                // BacTrack studies never open the output form; their only output step is moving
                // the temporary session file to BacTrackFileName under the application path, and
                // nothing happens when no session file exists.
                if (global::System.IO.File.Exists(Globals.TemporaryFilesPath + Globals.TempFileBacTrackSession))
                {
                    // The shared lock on the normalised target path is held for the whole move, so
                    // other holders of the same lock cannot touch the file meanwhile.
                    using (TorroTec.SharedResourceLock.Acquire("file", TorroTec.SharedResourceLock.NormalizePath(Globals.ApplicationPath + modAnalysisRoutines.BacTrackFileName), TorroTec.SharedResourceLock.SharedFileTimeout))
                    {
                        var deadline = global::System.DateTime.UtcNow + TorroTec.SharedResourceLock.SharedFileTimeout;
                        while (true)
                        {
                            try
                            {
                                // File.Move fails when the target already exists, so an existing
                                // BacTrack file is overwritten with File.Replace, with a null
                                // backup name meaning no backup copy is kept.
                                if (global::System.IO.File.Exists(Globals.ApplicationPath + modAnalysisRoutines.BacTrackFileName))
                                {
                                    global::System.IO.File.Replace(Globals.TemporaryFilesPath + Globals.TempFileBacTrackSession, Globals.ApplicationPath + modAnalysisRoutines.BacTrackFileName, null);
                                }
                                else
                                {
                                    global::System.IO.File.Move(Globals.TemporaryFilesPath + Globals.TempFileBacTrackSession, Globals.ApplicationPath + modAnalysisRoutines.BacTrackFileName);
                                }

                                break;
                            }
                            catch (global::System.IO.IOException) when (global::System.DateTime.UtcNow < deadline)
                            {
                                global::System.Threading.Thread.Sleep(500);
                            }
                        }
                    }
                }
            }
            else
            {
                if (Globals.CancelAnalysis)
                {
                    return;
                }

                // A zero organism-selection count means no results were produced: Folder-format
                // output opens the export folder in the shell unless in batch mode or the folder
                // is missing, and any other format shows a warning when message boxes are on.
                if (s_iterationCountOrgSelection == 0L)
                {
                    if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == (TorroTec.DataFileFormats.Folder ?? ""))
                    {
                        if (!Globals.s_batchMode && global::System.IO.Directory.Exists(Globals.s_analysisExportFiles.FirstExportFilePath))
                        {
                            Process.Start(Globals.s_analysisExportFiles.FirstExportFilePath);
                        }
                    }
                    else if (m1_DisplayMessageBoxes)
                    {
                        Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.NoResultsHaveBeenFoundMatchingYourSelectionCriteria, MsgBoxStyle.Exclamation);
                    }
                }
                else
                {
                    if (Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotSameTestMethod || Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotDifferentTestMethod)
                    {
                        // A scatterplot with no graphs ends the run without calling the output
                        // form; the message says whether no isolates were tested with both
                        // antibiotics or whether they were tested but had no measurements.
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
                                    string message = TorroTec.TorroTec_Resources.Resources.NoTestMeasurementsForTheseTwoAntibioticsWereFound + "\r" + TorroTec.TorroTec_Resources.Resources.YouShouldRepeatTheAnalysisUsingTestInterpretations;
                                    Interaction.MsgBox(message, MsgBoxStyle.Exclamation);
                                }
                            }

                            return;
                        }
                    }

                    // For DHIS2 output, an existing file at the metadata file name is deleted
                    // before any section is written.
                    if ((Globals.s_analysisExportFiles.OutputFileFormat ?? "") == (TorroTec.DataFileFormats.DHIS2 ?? ""))
                    {
                        if (!string.IsNullOrEmpty(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName) && global::System.IO.File.Exists(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName))
                        {
                            global::System.IO.File.Delete(Globals.s_analysisExportFiles.DHIS2_Options.MetadataFileName);
                        }
                    }

                    d = 1;
                    // Section 1 always goes to the first export file path and name.
                    string TheExportFilePath = Globals.s_analysisExportFiles.FirstExportFilePath;
                    string TheExportFileName = Globals.s_analysisExportFiles.FirstExportFileName;
                    if (Globals.CancelAnalysis)
                        return;

                    string ClusterAnalysis = string.Empty;
                    // Section 1 uses the first selected cluster analysis in the order
                    // DailySignals, Summary, Isolates; with none selected it stays empty, which
                    // only matters for cluster-alert studies.
                    if (Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals)
                    {
                        ClusterAnalysis = "DailySignals";
                    }
                    else if (Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary)
                    {
                        ClusterAnalysis = "Summary";
                    }
                    else if (Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates)
                    {
                        ClusterAnalysis = "Isolates";
                    }

                    // The WHO Candida reporting dates are passed only to this first call; later
                    // sections get their default values.
                    LoadOutputFormRoutine(d, TheExportFilePath, TheExportFileName, EARSNetCAESAR_DataSource, EARSNetEncryptSpecimenNumber, ClusterAnalysis, EnforceCodeLists, DalmeRix_Month, whoCandidaReportingPeriodStartDate, whoCandidaReportingPeriodEndDate);

                    if (Globals.CancelAnalysis || no_files)
                    {
                        return;
                    }

                    // do the second part of two-part analysis, if applicable
                    if (m1_TwoPartStudy)
                    {
                        // Section 2 picks its export target from the number of export files: none
                        // gives empty path and name, one reuses the first file, two uses the
                        // second; any other count keeps the section 1 target.
                        d = 2;
                        ref CALNEVIO.AnalysisExportFiles withBlock3 = ref Globals.s_analysisExportFiles;
                        if (withBlock3.NumExportFiles == 0)
                        {
                            TheExportFilePath = string.Empty;
                            TheExportFileName = string.Empty;
                        }
                        else if (withBlock3.NumExportFiles == 1)
                        {
                            TheExportFilePath = withBlock3.FirstExportFilePath;
                            TheExportFileName = withBlock3.FirstExportFileName;
                        }
                        else if (withBlock3.NumExportFiles == 2)
                        {
                            TheExportFilePath = withBlock3.SecondExportFilePath;
                            TheExportFileName = withBlock3.SecondExportFileName;
                        }

                        // Section 2 uses Summary when selected, else Isolates, else empty. For
                        // example, with DailySignals and Isolates selected, section 1 is
                        // DailySignals and section 2 is Isolates; with only Summary selected, both
                        // sections use Summary.
                        if (Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary)
                        {
                            ClusterAnalysis = "Summary";
                        }
                        else if (Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates)
                        {
                            ClusterAnalysis = "Isolates";
                        }
                        else
                        {
                            ClusterAnalysis = string.Empty;
                        }

                        LoadOutputFormRoutine(d, TheExportFilePath, TheExportFileName, EARSNetCAESAR_DataSource, EARSNetEncryptSpecimenNumber, ClusterAnalysis, EnforceCodeLists, DalmeRix_Month);
                    }

                    // display the results file that was created
                    if (Globals.CancelAnalysis || no_files)
                    {
                        return;
                    }

                    // A third section runs only for cluster-alert studies with Isolates selected
                    // together with DailySignals or Summary, and only for the listed analysis
                    // methods.
                    if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                    {
                        // if doing Isolates cluster analysis
                        if (Globals.Analysis.ClusterAlertsSelectedAnalyses.Isolates)
                        {
                            // if another cluster analysis was done
                            if (Globals.Analysis.ClusterAlertsSelectedAnalyses.DailySignals || Globals.Analysis.ClusterAlertsSelectedAnalyses.Summary)
                            {
                                // unless the variable is either organism or resistance profile, put the case only once
                                if (Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePermutation || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimePoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalPoisson || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalUniform || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.TemporalMultinomial || Globals.s_analysisClusterDetectionOptions.AnalysisMethod == ClusterAnalysisMethod.SpaceTimeMultinomial)
                                {
                                    string variable_dbname_1;
                                    {
                                        // A row variable of -1 stands for the resistance profile
                                        // field; any other value indexes Globals.s_labDataFields
                                        // to get the field's dbName.
                                        int withBlock5 = Globals.Analysis.ClusterAlertsRowVariable1;
                                        if (withBlock5 != -1)
                                        {
                                            variable_dbname_1 = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable1].dbName;
                                        }
                                        else
                                        {
                                            variable_dbname_1 = TorroTec.CommonFields.ResistanceProfiles.Profile;
                                        }
                                    }

                                    string variable_dbname_2;
                                    {
                                        int withBlock6 = Globals.Analysis.ClusterAlertsRowVariable2;
                                        if (withBlock6 != -1)
                                        {
                                            variable_dbname_2 = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable2].dbName;
                                        }
                                        else
                                        {
                                            variable_dbname_2 = TorroTec.CommonFields.ResistanceProfiles.Profile;
                                        }
                                    }

                                    string variable_dbname_3;
                                    {
                                        int withBlock7 = Globals.Analysis.ClusterAlertsRowVariable3;
                                        if (withBlock7 != -1)
                                        {
                                            variable_dbname_3 = Globals.s_labDataFields[Globals.Analysis.ClusterAlertsRowVariable3].dbName;
                                        }
                                        else
                                        {
                                            variable_dbname_3 = TorroTec.CommonFields.ResistanceProfiles.Profile;
                                        }
                                    }

                                    // This is true only when none of the three variables is
                                    // Organism and none is the resistance profile. For example
                                    // Ward, Ward, Ward gives true, while Organism, Ward, Ward
                                    // gives false.
                                    if ((variable_dbname_1 ?? "") != (TorroTec.CommonFields.Microbiology.Organism ?? "") && (variable_dbname_2 ?? "") != (TorroTec.CommonFields.Microbiology.Organism ?? "") && (variable_dbname_3 ?? "") != (TorroTec.CommonFields.Microbiology.Organism ?? "") && (variable_dbname_1 ?? "") != (TorroTec.CommonFields.ResistanceProfiles.Profile ?? "") && (variable_dbname_2 ?? "") != (TorroTec.CommonFields.ResistanceProfiles.Profile ?? "") && (variable_dbname_3 ?? "") != (TorroTec.CommonFields.ResistanceProfiles.Profile ?? ""))
                                    {
                                        // The third section reuses the export path and name chosen
                                        // for section 2, or for section 1 when the count matched
                                        // no branch there.
                                        d = 3;
                                        ClusterAnalysis = "Isolates";
                                        LoadOutputFormRoutine(d, TheExportFilePath, TheExportFileName, EARSNetCAESAR_DataSource, EARSNetEncryptSpecimenNumber, ClusterAnalysis, EnforceCodeLists, DalmeRix_Month);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
    }
}
