/*
 * The entry of the analysis engine. The caller (the analysis screen, a macro, a report, a quick
 * analysis, an export) has set Globals.Analysis and the other analysis settings; BeginAnalysis then
 * drives the existing routines in their order: SetupOverall once, then for each organism iteration
 * SetupOrg, the reading of the data files into the session database (ReadDataRecords, which applies
 * IncludeRecordInAnalysis), SetupStudy, AnalyzeTempFile and the RIS output (for cluster alerts then
 * FinishClusterAlerts, which runs the cluster detection), and at the end the
 * output of the study (PrintStudy: screen, Excel, text, SQLite or DHIS2 as the settings ask).
 * Files are read one by one (ReadDataFilesSeparately) when the study or the user asks for it, or
 * together into one table otherwise.
 */
using System;
using System.Data.SQLite;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <param name="theIsolateCount">Returns the number of isolates the analysis counted.</param>
        /// <param name="ifDisplayMessages">Messages and the cancel of the screen are used (false in batch runs).</param>
        /// <param name="ifErrorFound">Returns whether an error was met during the analysis.</param>
        /// <param name="ifKeepAnalysisTempFile">The data read may be kept for the next analysis of the same data.</param>
        /// <param name="ifCloseAfterAnalysis">The study is closed and output when the analysis ends.</param>
        /// <param name="ifInitializeCheckSameDataset">First analysis of the session: nothing read before may be reused.</param>
        /// <param name="temporaryFilesGenerated">Returns whether the data were read into the session database.</param>
        /// The last six parameters are handed to PrintStudy.
        internal static void BeginAnalysis(ref int theIsolateCount, ref bool ifDisplayMessages, ref bool ifErrorFound, ref bool ifKeepAnalysisTempFile,
            ref bool ifCloseAfterAnalysis, ref bool ifInitializeCheckSameDataset, ref bool temporaryFilesGenerated,
            DateTime DalmeRix_Month = default, string EARSNetCAESAR_DataSource = "", bool EARSNetEncryptSpecimenNumber = false,
            DateTime whoCandidaReportingPeriodStartDate = default, DateTime whoCandidaReportingPeriodEndDate = default, bool enforceCodeLists = false)
        {
            Globals.CancelAnalysis = false;
            Globals.s_errorEncounteredDuringAnalysis = false;
            m1_DisplayMessages = ifDisplayMessages;
            m1_DisplayMessageBoxes = ifDisplayMessages && !Globals.s_batchMode;
            m1_AnalyzingPartTwo = false;
            theIsolateCount = 0;
            s_textFileOfRun = default;
            temporaryFilesGenerated = false;

            // Criteria, options, drug labels, profiles: once for the whole analysis
            if (!SetupOverall())
            {
                ifErrorFound = true;
                return;
            }

            // After SetupOverall, which decides grouping and separate files, as the comparison needs them
            bool ifSameAnalysisDataSet = CheckIfSameAnalysisDataset(ref ifInitializeCheckSameDataset) && ifKeepAnalysisTempFile;
            ifInitializeCheckSameDataset = false;

            int analysisAsciiDataFileHandle = 0;
            DataField[] rawDataFileFields = new DataField[1];
            string organismCodeString = string.Empty;
            int organismIterations = s_groupOrganisms ? 1 : Information.UBound(Globals.s_analysisOrganisms, 1);
            long isolateCount = 0L;

            for (m1_OrganismIterationNumber = 1; m1_OrganismIterationNumber <= organismIterations; m1_OrganismIterationNumber++)
            {
                int iterationNumber = m1_OrganismIterationNumber;
                SetupOrg(ref iterationNumber, ref organismCodeString);

                if (s_analyzeFilesSeparately)
                {
                    // With one output for all the files, they all write into the multi-file
                    // tables numbered 1, made here once (per file when each has its own output)
                    if (!Globals.Analysis.SeparateFileUser) CreateMSuscMRisTempFiles();
                    ReadDataFilesSeparately(analysisAsciiDataFileHandle, organismCodeString, ref rawDataFileFields, ifSameAnalysisDataSet);
                }
                else
                {
                    ReadDataFilesTogether(analysisAsciiDataFileHandle, organismCodeString, ref rawDataFileFields, ifSameAnalysisDataSet);
                }
                temporaryFilesGenerated = true;
                isolateCount += s_iterationCountOrgSelection;

                // Cluster alerts: cluster detection over the isolates just analysed, then their second pass
                if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts && !Globals.CancelAnalysis)
                {
                    using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, false)))
                    {
                        connection.Open();
                        modSatScanRoutines.FinishClusterAlerts(connection);
                    }
                }

                if (Globals.CancelAnalysis) break;

                // Per-file output was made inside ReadDataFilesSeparately. The export routines (DalmeRix,
                // EARS-Net, text, DHIS2) pass false here and still need their file written.
                // Each organism iteration's tables are named with its number, so they are printed in the loop.
                if (!(s_analyzeFilesSeparately && Globals.Analysis.SeparateFileUser))
                {
                    AnalysisOutputRoutines.CloseStudy();
                    AnalysisOutputRoutines.PrintStudy(DalmeRix_Month, EARSNetCAESAR_DataSource, EARSNetEncryptSpecimenNumber, whoCandidaReportingPeriodStartDate, whoCandidaReportingPeriodEndDate, enforceCodeLists);
                }
            }

            theIsolateCount = (int)isolateCount;

            ifErrorFound = Globals.s_errorEncounteredDuringAnalysis;
        }

        /// <summary>
        /// Reads every analysis file into one work table of the session database and analyses it
        /// once, as ReadDataFilesSeparately does for each file. With ifSameAnalysisDataSet the table
        /// of the previous analysis is analysed again and no file is opened.
        /// </summary>
        private static void ReadDataFilesTogether(int analysisAsciiDataFileHandle, string theOrganismCodeString, ref DataField[] theRawDataFileFields, bool ifSameAnalysisDataSet)
        {
            s_iterationCountTotal = 0L;
            s_iterationCountOrg = 0L;
            s_iterationCountOrgSelection = 0L;
            if (!ifSameAnalysisDataSet)
            {
                s_thisFileCountOrgSelection = new long[Information.UBound(Globals.s_analysisFiles, 1) + 1];
            }
            s_thisFileCountPatientSelection = new long[Information.UBound(Globals.s_analysisFiles, 1) + 1];

            // One table for all files
            m1_AnalysisFileIterationNumber = 1;
            bool anyFileOpened = ifSameAnalysisDataSet;
            if (!ifSameAnalysisDataSet)
            {
                for (m1_AnalysisFileNumber = 1; m1_AnalysisFileNumber <= Information.UBound(Globals.s_analysisFiles, 1); m1_AnalysisFileNumber++)
                {
                    s_currentAnalysisFilename = Globals.s_analysisFiles[m1_AnalysisFileNumber];
                    GetFileCountryAndLab(s_currentAnalysisFilename.FileName);
                    string fileDirectory = s_currentAnalysisFilename.FilePath;
                    string fileName = s_currentAnalysisFilename.FileName;
                    if (!AnalysisDataFileOpen(ref theRawDataFileFields, ref analysisAsciiDataFileHandle, ref fileDirectory, ref fileName, ref s_dataFileFormat)) continue;
                    if (!anyFileOpened) StudyDataTable = MakeAnalysisWorkRecordset();
                    anyFileOpened = true;
                    FindDataFileFields(ref theRawDataFileFields);
                    ReadDataRecords(ref theOrganismCodeString);
                    if (Globals.CancelAnalysis) return;
                }
                m1_AnalysisFileNumber = Information.UBound(Globals.s_analysisFiles, 1);
            }
            if (!anyFileOpened) return;

            if (!SetupStudy())
            {
                Globals.CancelAnalysis = true;
                return;
            }
            AnalyzeTempFile();
            if (Globals.CancelAnalysis) return;

            long selected = 0L;
            for (int file = 1; file <= Information.UBound(s_thisFileCountOrgSelection, 1); file++) selected += s_thisFileCountOrgSelection[file];
            if (selected > 0)
            {
                using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, false)))
                {
                    string blankRef1 = string.Empty;
                    string blankRef3 = string.Empty;
                    connection.Open();
                    RisAnalysisRoutines.RisOut(connection, string.Empty, ref blankRef1, ref blankRef1, ref blankRef3);
                }
            }
            PrintAnalysisFinalTotals(true, s_iterationCountTotal);
        }

        /// <summary>
        /// The point counts of the last scatterplot (s_nxy, by the x and y result groups of ScattIn, 1-based).
        /// </summary>
        internal static int[,] ScatterplotPointCounts => s_nxy;

        /// <summary>
        /// Creates (empty) the work table of the current file and organism iteration in the session
        /// database, with the fields DefineOutputDataFields gives the "STUDYDAT" table, and returns its
        /// name; ReadDataRecords fills it and AnalyzeTempFile reads it.
        /// </summary>
        private static string MakeAnalysisWorkRecordset()
        {
            string dataRecordsetName = "STUDYDAT";
            string tableName = AdjustOutputRecordsetName(ref dataRecordsetName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
            CreateSessionOutputTable(tableName, ref m_MainTempFileFields);
            return tableName;
        }

        /// <summary>
        /// Creates (empty) a table of the session database with the fields DefineOutputDataFields
        /// gives a table of its name, and returns the session database's path.
        /// </summary>
        private static string CreateSessionOutputTable(string tableName, ref DataField[] fields)
        {
            DataFieldOtherInfo[] otherInfo = Array.Empty<DataFieldOtherInfo>();
            int outputLabDataFieldCount = 0, outputProfileDrugs = 0;
            string outputProfileDrugCodes = string.Empty;
            DateTime outputProfileDrugTestDate = default, outputProfileDrugStartDate = default;
            string outputRecordsetName = tableName;
            modReports.DefineOutputDataFields(ref outputRecordsetName, ref m1_AnalysisLabDataFields, ref fields, ref otherInfo, ref m1_SummaryColumnHeadings, ref outputLabDataFieldCount, ref m1_ProfileDrugsTotalCurrent, ref outputProfileDrugs, ref outputProfileDrugCodes, ref outputProfileDrugTestDate, ref outputProfileDrugStartDate, true);
            string sessionDatabase = Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite;
            using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(sessionDatabase, false)))
            {
                connection.Open();
                using (var drop = new SQLiteCommand($"DROP TABLE IF EXISTS [{tableName}]", connection)) drop.ExecuteNonQuery();
            }
            SQLite_Database.CreateSQLiteTableDef(sessionDatabase, tableName, fields);
            return sessionDatabase;
        }

        internal partial class AnalysisOutputRoutines
        {
            /// <summary>
            /// Ends the writing of the study's output tables: the cached insert commands of the
            /// listings and profiles are freed, so the tables can be read and the next study starts anew.
            /// A profile summary study then summarises its listing (ResistanceProfileSummary). A scatterplot ends with its regression (ScattOut) and writes its totals as the one row
            /// of the ScatterplotTable that its output reads (the point counts stay in s_nxy).
            /// </summary>
            internal static void CloseStudy()
            {
                IsolateListingRoutines.Dispose();
                ResistanceProfileRoutines.Dispose();
                IsolateListingRoutines.CompleteListingSummary();
                // A profile summary is made from the finished profile listing
                if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles && Globals.Analysis.ProfileListingAndSummaryOption != ResistanceProfileAnalysisOptions.Listing)
                {
                    using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, false)))
                    {
                        connection.Open();
                        ResistanceProfileRoutines.ResistanceProfileSummary(connection);
                    }
                }
                if (Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotSameTestMethod && Globals.Analysis.Study != AnalysisStudyTypes.ScatterplotDifferentTestMethod) return;

                ScatterplotAnalysisRoutines.ScattOut();
                string tableName = ScatterplotTable;
                DataField[] fields = Array.Empty<DataField>();
                string sessionDatabase = CreateSessionOutputTable(tableName, ref fields);
                using (var connection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(sessionDatabase, false)))
                {
                    connection.Open();
                    using (var insert = new SQLiteCommand($"INSERT INTO [{tableName}] (GRAPH_TOT, REG_TOT, REG_BETA0, REG_BETA1, REG_R) VALUES (@total, @regressionTotal, @intercept, @slope, @r)", connection))
                    {
                        insert.Parameters.AddWithValue("@total", s_graphTot);
                        insert.Parameters.AddWithValue("@regressionTotal", s_regressTot);
                        insert.Parameters.AddWithValue("@intercept", s_yIntercept);
                        insert.Parameters.AddWithValue("@slope", s_regressionSlope);
                        insert.Parameters.AddWithValue("@r", R);
                        insert.ExecuteNonQuery();
                    }
                }
            }
        }
    }
}
