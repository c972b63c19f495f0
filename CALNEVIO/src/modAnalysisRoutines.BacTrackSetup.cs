/*
 * Builds the temporary SQLite database for a BacTrack run and checks a stored BacTrack dictionary
 * before it is used for isolate alerts. SetupBacTrack either creates the session database, its
 * tables, the RISDICT insert command, an open connection and a transaction, or, for isolate
 * listing and alert studies, only opens an existing dictionary. SaveBactrackDictionaryInfo is then
 * called once per organism to write one RISDICT row and the profile totals through that shared
 * connection and command. CheckValidBacTrackDictionary rebuilds the expected table layouts and
 * compares them with a dictionary file. OpenBacTrackDictionaryTables runs that check and either
 * sizes the lookup arrays or turns the dictionary flags off.
 */
using System;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {

        internal partial class BacTrackRoutines
        {

            /// <summary>
            /// Returns false only when an existing session file cannot be replaced; every other
            /// path, including study types other than the three handled here, returns true.
            /// </summary>
            public static bool SetupBacTrack()
            {
                bool SetupRet = default;
                // Both arrays have 201 slots, so code that treats slot 0 as unused can index
                // columns 1 to 200.
                s_patientColumnFlag = new bool[201];
                Globals.s_numPatientsByColumn = new int[201];
                var dataFields = new DataField[1];

                var analysis = Globals.Analysis;
                switch (analysis.Study)
                {
                    case AnalysisStudyTypes.BacTrack:
                        {
                            // Quick analysis runs use their own session file; the else branch
                            // switches to the normal BacTrack session file.
                            string tempFileName = Globals.TempFileQuickAnalysisBacTrackSession;
                            if (s_quickAnalysisSpecialReports)
                            {
                                IsolateListingRoutines.DefineFlaggedLineListingTable();
                                DefineAlertSummaryTable();
                                // Cleared first so that it is true only when the dictionary file
                                // is found; OpenBacTrackDictionaryTables can set it back to false
                                // if validation fails.
                                s_bacTrackLookUpRisFile = false;
                                bool argFileFlag = false;
                                if (modDatabaseTools.FileExists(Globals.ApplicationPath, BacTrackFileName, true, ref argFileFlag))
                                {
                                    s_bacTrackLookUpRisFile = true;
                                    OpenBacTrackDictionaryTables(BacTrackFileName);
                                }
                            }
                            else
                            {
                                tempFileName = Globals.TempFileBacTrackSession;
                            }

                            // Delete the Bactrack results database if it exists already
                            bool argTempFileFlag = false;
                            // An existing session file is replaced rather than reused, so each run
                            // starts with empty tables; if the replace fails, nothing has been
                            // created yet and setup stops.
                            if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, tempFileName, false, ref argTempFileFlag))
                            {
                                if (!FileHelper.ReplaceFile(Globals.TemporaryFilesPath, tempFileName, false))
                                {
                                    SetupRet = false;
                                    return SetupRet;
                                }
                            }

                            SQLite_Database.CreateDatabase(Globals.TemporaryFilesPath + tempFileName);

                            // Set before the table definitions below are built.
                            m1_AnalysisSummaryColumnTimeInterval = "m";

                            // Declare and create the BacTrack dictionary parameters table
                            {
                                string studyNameText = "Dictionary Parameters";
                                // The table name depends on the current file and organism
                                // iteration numbers, while CheckValidBacTrackDictionary always
                                // builds the names with 1 and 1.
                                BacTrackDictionaryParametersTableName = AdjustOutputRecordsetName(ref studyNameText, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);

                                int argNumColumns = 0;
                                int argNumDrugsUsed = 0;
                                string argFilterString = "";
                                DateTime argintakeDateTimeStart = DateTime.Parse("0001-01-01");
                                DateTime argintakeDateTimeStop = DateTime.Parse("0001-01-01");
                                // DefineOutputDataFields fills dataFields by ref with the column
                                // layout for the named table; the count, filter and date locals
                                // exist only because every parameter is passed by ref.
                                modReports.DefineOutputDataFields(ref BacTrackDictionaryParametersTableName, ref m1_AnalysisLabDataFields, ref dataFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref argNumColumns, ref m1_ProfileDrugsTotalCurrent, ref argNumDrugsUsed, ref argFilterString, ref argintakeDateTimeStart, ref argintakeDateTimeStop, true);
                                // The first two tables are created through the file path, before
                                // any connection is open.
                                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + tempFileName, BacTrackDictionaryParametersTableName, dataFields);
                            }

                            // Declare and create BacTrack antibiotics table
                            {
                                string studyNameText = "BacTrack Antibiotics";
                                BacTrackAntibioticsTableName = AdjustOutputRecordsetName(ref studyNameText, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);

                                int argNumColumns1 = 0;
                                int argNumDrugsUsed1 = 0;
                                string argFilterString1 = "";
                                DateTime argintakeDateTimeStart1 = DateTime.Parse("0001-01-01");
                                DateTime argintakeDateTimeStop1 = DateTime.Parse("0001-01-01");
                                modReports.DefineOutputDataFields(ref BacTrackAntibioticsTableName, ref m1_AnalysisLabDataFields, ref dataFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref argNumColumns1, ref m1_ProfileDrugsTotalCurrent, ref argNumDrugsUsed1, ref argFilterString1, ref argintakeDateTimeStart1, ref argintakeDateTimeStop1, true);
                                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + tempFileName, BacTrackAntibioticsTableName, dataFields);
                            }

                            // Create and open the lab connection and command object

                            BacTrackConnection = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(Globals.TemporaryFilesPath + tempFileName, false));
                            // The connection stays open after this method returns; the RISDICT
                            // insert command, the transaction and SaveBactrackDictionaryInfo all
                            // depend on it.
                            BacTrackConnection.Open();

                            Globals.Analysis.RisSummaryColumnVariables.Clear();
                            // Leaving only Total here limits the summary variables the RISDICT
                            // definition below is built from; CheckValidBacTrackDictionary sets
                            // the same single value before it rebuilds that layout.
                            Globals.Analysis.RisSummaryColumnVariables.Add(SusceptibilitySummaryTypes.Total);

                            // Create RIS Dictionary table

                            dataFields = new DataField[1];
                            {
                                string studyNameText = "RISDICT";
                                BacTrackRisDictionaryTableName = AdjustOutputRecordsetName(ref studyNameText, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);

                                int argNumDrugsUsed2 = 0;
                                string argFilterString2 = "";
                                DateTime argintakeDateTimeStart2 = DateTime.Parse("0001-01-01");
                                DateTime argintakeDateTimeStop2 = DateTime.Parse("0001-01-01");
                                // s_numBacTrackSuscAntibiotics receives the column count by ref,
                                // and SaveBactrackDictionaryInfo later uses it as the upper bound
                                // of its per-drug loop.
                                modReports.DefineOutputDataFields(ref BacTrackRisDictionaryTableName, ref m1_AnalysisLabDataFields, ref dataFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref s_numBacTrackSuscAntibiotics, ref m1_ProfileDrugsTotalCurrent, ref argNumDrugsUsed2, ref argFilterString2, ref argintakeDateTimeStart2, ref argintakeDateTimeStop2, true);
                                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + tempFileName, BacTrackRisDictionaryTableName, dataFields);

                                // The row-index column is removed so that the insert command binds
                                // only data columns; s_bacTrackRisDictionaryParameters is filled
                                // here and reused by name for every organism row.
                                BacTrackRisDictionaryFields = RemoveRowIndexField(dataFields);
                                s_bacTrackRisDictionaryInsertCmd = SQLite_Database.CreateInsertCommand(BacTrackConnection, BacTrackRisDictionaryTableName, BacTrackRisDictionaryFields, ref s_bacTrackRisDictionaryParameters);
                            }

                            // Create Profile table

                            Globals.s_currentProfileNumber = 0;
                            // Profile setup fills m1_ProfileDrugsTotalCurrent, which the profile
                            // table definitions below read.
                            ResistanceProfileRoutines.Setup(ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent);
                            {
                                string studyNameText = "ProfileListing";
                                ProfileListingTableName = AdjustOutputRecordsetName(ref studyNameText, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                Globals.s_currentProfileNumber = 0;

                                int argNumColumns3 = 0;
                                int argNumDrugsUsed3 = 0;
                                string argFilterString3 = "";
                                DateTime argintakeDateTimeStart3 = DateTime.Parse("0001-01-01");
                                DateTime argintakeDateTimeStop3 = DateTime.Parse("0001-01-01");
                                modReports.DefineOutputDataFields(ref ProfileListingTableName, ref m1_AnalysisLabDataFields, ref dataFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref argNumColumns3, ref m1_ProfileDrugsTotalCurrent, ref argNumDrugsUsed3, ref argFilterString3, ref argintakeDateTimeStart3, ref argintakeDateTimeStop3, true);
                                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + tempFileName, ProfileListingTableName, dataFields);

                                ProfileListingFields = RemoveRowIndexField(dataFields);
                            }

                            // Create Profile Theoretical Dictionary Totals table

                            {
                                string studyNameText = "ProfileOrgTotals";
                                s_profileOrgTotalsTableName = AdjustOutputRecordsetName(ref studyNameText, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                // The headings array is replaced with 201 fresh slots before the
                                // organism totals layout is defined.
                                m1_SummaryColumnHeadings = new string[201];

                                int argNumColumns4 = 0;
                                int argNumDrugsUsed4 = 0;
                                string argFilterString4 = "";
                                DateTime argintakeDateTimeStart4 = DateTime.Parse("0001-01-01");
                                DateTime argintakeDateTimeStop4 = DateTime.Parse("0001-01-01");
                                modReports.DefineOutputDataFields(ref s_profileOrgTotalsTableName, ref m1_AnalysisLabDataFields, ref dataFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref argNumColumns4, ref m1_ProfileDrugsTotalCurrent, ref argNumDrugsUsed4, ref argFilterString4, ref argintakeDateTimeStart4, ref argintakeDateTimeStop4, true);

                                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + tempFileName, s_profileOrgTotalsTableName, dataFields);
                            }

                            // Create Profile Summary table

                            {
                                string studyNameText = "ProfileSummary";
                                ProfileSummaryTableName = AdjustOutputRecordsetName(ref studyNameText, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                                ResistanceProfileRoutines.Setup(ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent);

                                int argNumColumns5 = 0;
                                int argNumDrugsUsed5 = 0;
                                string argFilterString5 = "";
                                DateTime argintakeDateTimeStart5 = DateTime.Parse("0001-01-01");
                                DateTime argintakeDateTimeStop5 = DateTime.Parse("0001-01-01");
                                // Unlike the other tables, this layout is written into
                                // m1_OutputFileFields, so that module field keeps the
                                // ProfileSummary definition after setup.
                                modReports.DefineOutputDataFields(ref ProfileSummaryTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref argNumColumns5, ref m1_ProfileDrugsTotalCurrent, ref argNumDrugsUsed5, ref argFilterString5, ref argintakeDateTimeStart5, ref argintakeDateTimeStop5, true);
                                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + tempFileName, ProfileSummaryTableName, m1_OutputFileFields);
                                ProfileSummaryFields = RemoveRowIndexField(m1_OutputFileFields);
                            }

                            // Create the transaction we'll use from this point on
                            s_bacTrackInsertTrans = BacTrackConnection.BeginTransaction();

                            // Fill in initial values
                            using (var cmd = new SQLiteCommand($"INSERT INTO [{BacTrackDictionaryParametersTableName}] ([Version]) VALUES (@a)", BacTrackConnection))
                            {
                                // CheckValidBacTrackDictionary accepts a dictionary only if this
                                // Version value reads back exactly as "a".
                                cmd.Parameters.AddWithValue("@a", "a");
                                cmd.ExecuteNonQuery();
                            }

                            // First declare our drug code parameter so we can bind/contextualize it
                            using (var cmd = new SQLiteCommand($"INSERT INTO [{BacTrackAntibioticsTableName}] ([ALL]) VALUES (@drugCode)", BacTrackConnection))
                            {
                                // One prepared statement is reused for every drug; only the
                                // parameter value changes between executions.
                                cmd.Parameters.Add(new SQLiteParameter("@drugCode"));

                                cmd.Prepare();

                                // Drugs are read from index 1 up to the array's upper bound, so
                                // the antibiotics table gets one row per lab drug in index order,
                                // and CheckValidBacTrackDictionary compares stored codes in that
                                // same order.
                                for (int i = 1, loopTo = Information.UBound(s_analysisLabDrugs, 1); i <= loopTo; i++)
                                {
                                    cmd.Parameters[0].Value = s_analysisLabDrugs[i].DrugCodeComplete;
                                    cmd.ExecuteNonQuery();
                                }
                            }

                            // Same as before, but this time we're updating based on panel number.
                            for (int i = 1, loopTo1 = Globals.s_numPanels; i <= loopTo1; i++)
                            {
                                // Each panel gets its own column, Prof_1 up to Prof_n, where n is
                                // s_numPanels.
                                string profileColumnName = $"Prof_{i}";
                                using (var cmd = new SQLiteCommand($"UPDATE [{BacTrackAntibioticsTableName}] SET [{profileColumnName}] = @drugCode WHERE [{DatabaseHelper.RowIndexColumnName}] = @rowIndex", BacTrackConnection))
                                {
                                    cmd.Parameters.Add(new SQLiteParameter("@drugCode"));
                                    cmd.Parameters.Add(new SQLiteParameter("@rowIndex"));

                                    cmd.Prepare();

                                    // For panel i, j runs over its primary profile drugs and
                                    // s_profileDrugs[i, j] is an index into s_analysisLabDrugs;
                                    // for example, a panel 2 with three primary drugs writes three
                                    // drug codes into Prof_2, on the rows whose row index is 1, 2
                                    // and 3.
                                    for (int j = 1, loopTo2 = Globals.s_numProfileDrugsPrimary[i]; j <= loopTo2; j++)
                                    {
                                        cmd.Parameters[0].Value = s_analysisLabDrugs[Globals.s_profileDrugs[i, j]].DrugCodeComplete;
                                        // Rows are found by the row-index column, so a panel with
                                        // more primary drugs than there are rows in the table
                                        // updates nothing for the extra j values.
                                        cmd.Parameters[1].Value = j;
                                        cmd.ExecuteNonQuery();
                                    }
                                }
                            }

                            break;
                        }
                    // These studies create no session database; they only set up alert tables and,
                    // when needed, open the existing dictionary.
                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateAlerts:
                        {
                            // First, set up the normal Isolate Alerts stuff
                            if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts)
                            {
                                // Flagged Line Listing Table
                                IsolateListingRoutines.DefineFlaggedLineListingTable();
                                // The alert summary table is defined only for alert studies, not
                                // for plain line listings.
                                DefineAlertSummaryTable();
                            }

                            // Then, if it's an alert study now OR the bactrack special report is enabled alongside a regular line listing report, set up the 'bactrack check
                            if (Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing && Globals.Analysis.LineListingIsolateAlerts)
                            {
                                // The lookup is tried only when low-frequency alerts are on and
                                // s_bacTrackLookUpRisFile is still true from an earlier setup.
                                if (Globals.s_analysisAlerts.ShowLowFrequencyAlerts && s_bacTrackLookUpRisFile)
                                {
                                    bool argFileFlag = false;
                                    if (modDatabaseTools.FileExists(Globals.ApplicationPath, BacTrackFileName, true, ref argFileFlag))
                                    {
                                        OpenBacTrackDictionaryTables(BacTrackFileName);
                                    }
                                    else
                                    {
                                        // Without a dictionary file, low-frequency alerts are
                                        // switched off so that later alert checks do not read
                                        // lookup arrays that were never sized.
                                        Globals.s_profileDictionaryExists = false;
                                        Globals.s_analysisAlerts.ShowLowFrequencyAlerts = false;
                                    }
                                }
                            }

                            break;
                        }
                }

                // Any study type not matched above also reaches this line and reports success
                // without doing any work.
                SetupRet = true;
                return SetupRet;
            }

            /// <summary>
            /// Writes one RISDICT row for the organism just finished, using the insert command and
            /// parameters prepared in SetupBacTrack, so that setup must have run on the BacTrack
            /// path first.
            /// </summary>
            public static void SaveBactrackDictionaryInfo(string previousRowsOrganism)
            {
                // Export results into BacTrack
                // Add this organism to the RIS dictionary

                if (string.IsNullOrEmpty(previousRowsOrganism))
                {
                    // An empty or null organism name means there is no finished organism yet, so
                    // nothing is written or reset.
                    return;
                }

                // Record specific values
                AddParameterByName(s_bacTrackRisDictionaryInsertCmd, "@" + CommonFields.Microbiology.Organism, s_bacTrackRisDictionaryParameters, previousRowsOrganism);
                // NUM_TESTED takes the organism's record count, not a per-drug count.
                AddParameterByName(s_bacTrackRisDictionaryInsertCmd, "@NUM_TESTED", s_bacTrackRisDictionaryParameters, s_thisOrganismRecordCount);
                // Writes all 13 entries, slots 0 to 12 of s_numIsolatesByMonth, each bound to the
                // parameter named by the matching s_monthNames entry.
                for (int m = 0; m <= 12; m++) // Numbers (or months) of isolates
                    AddParameterByName(s_bacTrackRisDictionaryInsertCmd, "@" + Globals.s_monthNames[m].Item2, s_bacTrackRisDictionaryParameters, Globals.s_numIsolatesByMonth[m]);
                for (int i = 1, loopTo3 = s_numBacTrackSuscAntibiotics; i <= loopTo3; i++) // Susceptible test results
                {
                    // The S column is the sum of four susceptible categories; for example 10
                    // susceptible, 2 susceptible-unknown, 1 dose-dependent and 0
                    // dose-dependent-unknown store 13.
                    AddParameterByName(s_bacTrackRisDictionaryInsertCmd, "@S" + s_analysisLabDrugs[i].DrugCodeComplete, s_bacTrackRisDictionaryParameters, Convert.ToInt32(s_susceptibleRates[i]) + Convert.ToInt32(s_susceptibleUnknownRates[i]) + Convert.ToInt32(s_susceptibleDoseDependentRates[i]) + Convert.ToInt32(s_susceptibleDoseDependentUnknownRates[i]));
                    AddParameterByName(s_bacTrackRisDictionaryInsertCmd, "@N" + s_analysisLabDrugs[i].DrugCodeComplete, s_bacTrackRisDictionaryParameters, Globals.s_numTestedByDrug[i]);
                }

                // All parameters are bound before this single execute; a drug column with no
                // matching name in the parameter set would leave that value unset.
                s_bacTrackRisDictionaryInsertCmd.ExecuteNonQuery();
                bool omitOrgI = default;
                // Runs only after the row has been written, so whatever it does to the RIS
                // statistics cannot change the values already stored for this organism.
                RisAnalysisRoutines.InitializeRisStats(ref omitOrgI, ref s_numAnalysisAntibiotics);

                // Save Profile Dictionary Info
                {
                    // Profile totals for the same organism go through the same open connection as
                    // the RISDICT row.
                    ResistanceProfileRoutines.ResistanceProfileOrgTotals(BacTrackConnection, previousRowsOrganism);
                }
            }

            /// <summary>
            /// Returns true only when every table, column list, version value and stored drug code
            /// matches the current setup; it also sets the two global existence flags and
            /// overwrites the module table-name fields with their iteration-1 names.
            /// </summary>
            public static bool CheckValidBacTrackDictionary(string bacTrackFileFullPath, ref DataField[] TheLabDataFields, ref Drug[] TheDrugs, ref CurrentDrug[] TheCurrentDrugs)
            {
                bool CheckValidBacTrackDictionaryRet = default;
                // Empty arrays are created only so that they can be passed by ref to
                // DefineOutputDataFields.
                var SmRoutine = Array.Empty<string>();
                var othInfo = Array.Empty<DataFieldOtherInfo>();

                // Every early return below hands back this false value.
                CheckValidBacTrackDictionaryRet = false;
                Globals.s_risDictionaryExists = false;
                Globals.s_profileDictionaryExists = false;

                // Check that the file exists and has the right tables in it
                using (var tables = SQLite_Database.GetTables(bacTrackFileFullPath))
                {
                    // LIKE with a trailing % matches any table whose name starts with RISDICT,
                    // whatever suffix is added after it.
                    using (var risDict = new DataView(tables) { RowFilter = "[TABLE_NAME] LIKE 'RISDICT%'" })
                        Globals.s_risDictionaryExists = risDict.Count > 0;
                    using (var profileDict = new DataView(tables) { RowFilter = "[TABLE_NAME] LIKE 'ProfileSummary%'" })
                    {
                        Globals.s_profileDictionaryExists = profileDict.Count > 0;
                    }
                }

                // Both the RIS and the profile dictionary must be present; if either is missing,
                // the other flag keeps its found value but the check fails.
                if (!Globals.s_risDictionaryExists || !Globals.s_profileDictionaryExists)
                {
                    return CheckValidBacTrackDictionaryRet;
                }

                // Check the structure of the Bactrack Dictionary parameters tables is correct for the CALNEVIO program version
                {
                    // Assemble our expected schema
                    var dataFields = new DataField[1];
                    string studyNameText = "Dictionary Parameters";
                    int fileIterationNumber = 1;
                    int organismIterationNumber = 1;
                    BacTrackDictionaryParametersTableName = AdjustOutputRecordsetName(ref studyNameText, ref fileIterationNumber, ref organismIterationNumber);
                    // A single empty slot means no summary columns are added to the expected
                    // layout.
                    SmRoutine = new string[1]; // No summary columns

                    int numColumns = 0;
                    int numDrugsUsed = 0;
                    string filterString = "";
                    DateTime intakeDateTimeStart = DateTime.Parse("0001-01-01");
                    DateTime intakeDateTimeStop = DateTime.Parse("0001-01-01");
                    modReports.DefineOutputDataFields(ref BacTrackDictionaryParametersTableName, ref TheLabDataFields, ref dataFields, ref othInfo, ref SmRoutine, ref numColumns, ref m1_ProfileDrugsTotalCurrent, ref numDrugsUsed, ref filterString, ref intakeDateTimeStart, ref intakeDateTimeStop, true);


                    using (var sqliteConn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(bacTrackFileFullPath, false)))
                    {
                        sqliteConn.Open();
                        using (var tableInfo = SQLite_Database.Get_SQLiteSchemaDataTable(sqliteConn, BacTrackDictionaryParametersTableName))
                        {
                            // dataFields is 1-based with slot 0 unused, so an array of length 6
                            // expects exactly 5 columns in the stored table.
                            if (dataFields.Count() - 1 != tableInfo.Rows.Count)
                            {
                                return CheckValidBacTrackDictionaryRet;
                            }
                            for (int i = 0, loopTo = tableInfo.Rows.Count - 1; i <= loopTo; i++)
                            {
                                var row = tableInfo.Rows[i];
                                // Column names are compared case-insensitively and by position, so
                                // the same columns in a different order still fail; i + 1 skips
                                // the unused slot 0.
                                if ((dataFields[i + 1].dbName.NullSafeUpperInvariant() ?? "") != (DatabaseHelper.NullSafeString(row["COLUMN_NAME"]).NullSafeUpperInvariant() ?? ""))
                                {
                                    return CheckValidBacTrackDictionaryRet;
                                }
                            }
                        }
                        using (var ver = new SQLiteCommand($"SELECT [Version] FROM [{BacTrackDictionaryParametersTableName}] LIMIT 1", sqliteConn))
                        {
                            // A missing row reads as an empty string, which fails the comparison
                            // just as a different version value does.
                            string dictVersion = DatabaseHelper.NullSafeString(ver.ExecuteScalar());
                            if (dictVersion != "a")
                                return CheckValidBacTrackDictionaryRet;
                        }

                        // Check that the antibiotics table has the same columns as the passed-in drug list (which in a running state comes from the analysis routines,
                        // but when the RIS library is adapted to run standalone it'll come from a drug file stored on the users' computer.
                        {
                            // dataFields is reused here; DefineOutputDataFields replaces its
                            // contents with the antibiotics layout.
                            studyNameText = "BacTrack Antibiotics";
                            fileIterationNumber = 1;
                            organismIterationNumber = 1;
                            BacTrackAntibioticsTableName = AdjustOutputRecordsetName(ref studyNameText, ref fileIterationNumber, ref organismIterationNumber); // Bactrack study file may not exist yet
                            SmRoutine = new string[1]; // No summary columns
                            numColumns = 0;
                            numDrugsUsed = 0;
                            filterString = "";
                            intakeDateTimeStart = DateTime.Parse("0001-01-01");
                            intakeDateTimeStop = DateTime.Parse("0001-01-01");
                            modReports.DefineOutputDataFields(ref BacTrackAntibioticsTableName, ref TheLabDataFields, ref dataFields, ref othInfo, ref SmRoutine, ref numColumns, ref m1_ProfileDrugsTotalCurrent, ref numDrugsUsed, ref filterString, ref intakeDateTimeStart, ref intakeDateTimeStop, true);
                            using (var tableInfo = SQLite_Database.Get_SQLiteSchemaDataTable(sqliteConn, BacTrackAntibioticsTableName))
                            {
                                if (dataFields.Count() - 1 != tableInfo.Rows.Count)
                                {
                                    return CheckValidBacTrackDictionaryRet;
                                }
                                for (int i = 0, loopTo1 = tableInfo.Rows.Count - 1; i <= loopTo1; i++)
                                {
                                    var row = tableInfo.Rows[i];
                                    if ((dataFields[i + 1].dbName.NullSafeUpperInvariant() ?? "") != (DatabaseHelper.NullSafeString(row["COLUMN_NAME"]).NullSafeUpperInvariant() ?? ""))
                                    {
                                        return CheckValidBacTrackDictionaryRet;
                                    }
                                }
                            }
                            long rowCount = SQLite_Database.GetRowCount(sqliteConn, BacTrackAntibioticsTableName);
                            // When TheCurrentDrugs is null the row-count check is skipped;
                            // otherwise the table must hold one row per current drug, counting the
                            // array's unused slot 0 out.
                            if (TheCurrentDrugs != null && TheCurrentDrugs.Count() - 1 != Convert.ToInt32(rowCount))
                            {
                                return CheckValidBacTrackDictionaryRet;
                            }
                            // Need to check if there are actually stored drug codes since we're going to do away with the idea of the dictionary updating itself.
                            using (var drugs = new SQLiteCommand($"SELECT [ALL] FROM [{BacTrackAntibioticsTableName}]", sqliteConn))
                            {
                                using (
                                    SQLiteDataReader dr = drugs.ExecuteReader())
                                {
                                    // Codes are compared in the order the reader returns them
                                    // against TheDrugs[1] onward; fewer rows than drugs, or any
                                    // differing code, fails the check.
                                    for (int i = 1, loopTo2 = TheDrugs.Count() - 1; i <= loopTo2; i++)
                                    {
                                        if (!dr.Read())
                                            return CheckValidBacTrackDictionaryRet;
                                        string drugCode = DatabaseHelper.NullSafeString(dr["ALL"]);
                                        if ((drugCode ?? "") != (TheDrugs[i].DrugCodeComplete ?? ""))
                                            return CheckValidBacTrackDictionaryRet;
                                    }
                                }
                            }
                        }

                        // Some definition stuff that we don't care about in this case, but wasn't directly removed
                        Globals.Analysis.RisSummaryColumnVariables = new List<SusceptibilitySummaryTypes>(1) { SusceptibilitySummaryTypes.Total };

                        // Create RIS Dictionary table
                        dataFields = new DataField[1];
                        // The RISDICT layout is rebuilt with the same single Total summary
                        // variable that SetupBacTrack uses, so the expected columns match those
                        // written in a new session.
                        studyNameText = "RISDICT";
                        fileIterationNumber = 1;
                        organismIterationNumber = 1;
                        BacTrackRisDictionaryTableName = AdjustOutputRecordsetName(ref studyNameText, ref fileIterationNumber, ref organismIterationNumber);
                        // The one-element array with a null entry gives the same "no summary
                        // columns" layout as the antibiotics check.
                        SmRoutine = new string[1] { null }; // Ugly but necessary.
                        numColumns = 0;
                        numDrugsUsed = 0;
                        filterString = "";
                        intakeDateTimeStart = DateTime.Parse("0001-01-01");
                        intakeDateTimeStop = DateTime.Parse("0001-01-01");
                        modReports.DefineOutputDataFields(ref BacTrackRisDictionaryTableName, ref TheLabDataFields, ref dataFields, ref othInfo, ref SmRoutine, ref numColumns, ref m1_ProfileDrugsTotalCurrent, ref numDrugsUsed, ref filterString, ref intakeDateTimeStart, ref intakeDateTimeStop, true);


                        using (var tableInfo = SQLite_Database.Get_SQLiteSchemaDataTable(sqliteConn, BacTrackRisDictionaryTableName))
                        {
                            if (dataFields.Count() - 1 != tableInfo.Rows.Count)
                            {
                                return CheckValidBacTrackDictionaryRet;
                            }
                            for (int i = 0, loopTo3 = tableInfo.Rows.Count - 1; i <= loopTo3; i++)
                            {
                                var row = tableInfo.Rows[i];
                                if ((dataFields[i + 1].dbName.NullSafeUpperInvariant() ?? "") != (DatabaseHelper.NullSafeString(row["COLUMN_NAME"]).NullSafeUpperInvariant() ?? ""))
                                {
                                    return CheckValidBacTrackDictionaryRet;
                                }
                            }
                        }

                        // If all the checks pass, we finally get to return true.
                        return true;
                    }
                }
            }

            /// <summary>
            /// Opens a dictionary file in the application folder only after it passes
            /// CheckValidBacTrackDictionary; a missing file does nothing and leaves every flag
            /// unchanged.
            /// </summary>
            private static void OpenBacTrackDictionaryTables(string theBacTrackFileName)
            {
                bool argFileFlag = false;
                if (modDatabaseTools.FileExists(Globals.ApplicationPath, theBacTrackFileName, true, ref argFileFlag))
                {
                    // Checks against the module's current lab fields and drug arrays, so a
                    // dictionary built with a different drug list is rejected.
                    if (CheckValidBacTrackDictionary(Globals.ApplicationPath + theBacTrackFileName, ref m1_AnalysisLabDataFields, ref s_analysisLabDrugs, ref Globals.s_analysisCurrentLabDrugs))
                    {

                        // Define memory for RIS dictionary information
                        Globals.s_bacTrackPerctSusceptibleLookup = new float[s_numAnalysisAntibioticsTruncated + 1];
                        // Both lookup arrays are sized one above the truncated antibiotic count so
                        // that they can be indexed from 1.
                        Globals.s_numTestedByDrugLookup = new int[s_numAnalysisAntibioticsTruncated + 1];
                        Globals.s_numIsolatesByOrganismRISLookup = 0;
                    }
                    else
                    {
                        // On failure every dictionary flag is cleared, so later lookups are not
                        // tried for the rest of the run.
                        Globals.s_risDictionaryExists = false;
                        Globals.s_profileDictionaryExists = false;
                        s_bacTrackLookUpRisFile = false;
                        Globals.s_risDictionaryExists = false;
                        Globals.s_profileDictionaryExists = false;
                        // The message is shown only when message boxes are enabled and the study
                        // is IsolateAlerts; other studies fail silently.
                        if (m1_DisplayMessageBoxes && Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts)
                        {
                            // The message joins two resource strings with a blank line between
                            // them.
                            string message = TorroTec.TorroTec_Resources.Resources.TheBacTrackDictionaryIsNotUpToDate;
                            message += "\r\n" + "\r\n" + TorroTec.TorroTec_Resources.Resources.ToUseBacTrackCreateTheBacTrackDictionaryAgainInTheDataAnalysisProgram;
                            MessageBox.Show(message);
                        }
                    }
                }
            }
        }
    }
}
