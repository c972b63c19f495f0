/*
 * Builds the per-organism resistance profile summary table from the profile listing table, and
 * writes organism total rows. ResistanceProfileSummary creates the output table, reads the listing
 * sorted by organism, row variables and profile, and walks it as a control-break loop. Each row is
 * compared with the previous one; when the grouping key changes, the open group is passed to
 * SummarizeResistanceProfile and its counters are reset by InitializeResistanceProfileSummary.
 * Group state lives in local "previous" and counter variables, while the row, column and interval
 * settings, the cached insert commands and the organism record and patient counts are shared
 * statics. ResistanceProfileOrgTotals writes one TOTAL row for an organism from those shared
 * counts and the global per-column totals, so they must already hold that organism's values when
 * it is called.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;
using System.Data.SQLite;
using System.Data.Common;


namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        internal partial class ResistanceProfileRoutines
        {
            /// <summary>
            /// Create database if needed.  Generate all tables.
            /// </summary>
            public static void ResistanceProfileSummary(SQLiteConnection connection)
            {
                int i;
                string currentPatientNumber = string.Empty, currentUniquePatientNumber = string.Empty;
                int columnIndex;

                // Values from the row just read, kept so the next row can be compared with it;
                // together with the counters below they describe the group that is still open.
                string previousProfileLong = string.Empty;
                string previousProfileNumber = string.Empty;
                string previousProfileClasses = string.Empty;

                string currentProfile = string.Empty;
                string currentProfileLong = string.Empty;
                string previousProfile = string.Empty;
                string previousRowProfileLong = string.Empty;

                int currentNumberClassesNonsusceptible = 0;

                int previousNumberClassesTested = 0;
                int previousNumberResistant = 0;
                int previousNumberMissing = 0;
                int previousNumberClassesNonsusceptible = 0;

                // Isolate and patient counts for the open group;
                // InitializeResistanceProfileSummary receives both by reference each time a group
                // is closed.
                int isolatesInProfileRow = 0;
                int patientsInProfileRow = 0;
                bool foundMatchingPatient;
                // The Age1 and Age2 pairs hold the values of row variables 2 and 3, whatever
                // fields those are; only when the field is Age is the value turned into an age
                // group.
                string currentAge1 = string.Empty;
                string previousAge1 = string.Empty;
                string currentAge2 = string.Empty;
                string previousAge2 = string.Empty;
                string currentAge1Description = string.Empty;
                string previousAge1Description = string.Empty;
                string currentAge2Description = string.Empty;
                string previousAge2Description = string.Empty;

                string previousRowsOrganism = string.Empty;

                // Per-column flags for the current patient: index N is set once that patient has
                // been counted in column N, so later isolates of the same patient in that column
                // add no further patient.
                bool[] foundThisPatient = Array.Empty<bool>();

                int columnStart;
                int columnEnd;

                // Per-column counts for the open group: uniqueIsolateCounter counts each patient
                // once per column, and numberIsolatesByColumn counts every isolate.
                int[] uniqueIsolateCounter = Array.Empty<int>();
                int[] numberIsolatesByColumn = Array.Empty<int>();

                // Text of the three columns with the highest counts for the open group. It is
                // rebuilt after every row and handed to the summarizer when the group closes.
                string column1Data = string.Empty;
                string column2Data = string.Empty;
                string column3Data = string.Empty;

                int column1NumberIsolates;

                int currentNumberClassesTested = 0;
                int currentNumberResistant = 0;
                int currentNumberMissing = 0;

                // The row variables are shifted below for studies other than ResistanceProfiles,
                // so their entry values are saved here and written back at the end of the method.
                int analysisSummaryRow1Saved = m1_AnalysisSummaryRowVariable1;
                int analysisSummaryRow2Saved = m1_AnalysisSummaryRowVariable2;
                int analysisSummaryRow3Saved = m1_AnalysisSummaryRowVariable3;

                // Running MDR, XDR and PDR case counts, set back to zero after each group is
                // summarized.
                long currentMDRCases = 0;
                long currentXDRCases = 0;
                long currentPDRCases = 0;

                string tableName = "ProfileSummary";
                ProfileSummaryTableName = AdjustOutputRecordsetName(ref tableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);

                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack || Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts)
                {
                    // BacTrack and IsolateAlerts runs restart the global profile numbering at zero
                    // for this summary.
                    Globals.s_currentProfileNumber = 0;
                }

                // Prepares the total and primary profile drug lists before the total list is
                // passed to DefineOutputDataFields.
                Setup(ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent);

                {
                    int argiResultsValueLength = 0;
                    int argiQCCheckValueLength = 0;
                    string argANTIBIOTIC_CODE = "";
                    System.DateTime argCurrentIsolateDate = DateTime.Parse("0001-01-01");
                    System.DateTime argCurrentAge = DateTime.Parse("0001-01-01");
                    // The output fields, lab data fields, summary column headings and profile drug
                    // list are what this method uses afterwards; the local length, antibiotic code
                    // and date arguments are not read after the call.
                    modReports.DefineOutputDataFields(ref ProfileSummaryTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref argiResultsValueLength, ref m1_ProfileDrugsTotalCurrent, ref argiQCCheckValueLength, ref argANTIBIOTIC_CODE, ref argCurrentIsolateDate, ref argCurrentAge, true);
                }

                // Create the database table first
                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                {
                    // BacTrack creates the table through the supplied connection.
                    SQLite_Database.CreateSQLiteTableDef(connection, ProfileSummaryTableName, m1_OutputFileFields);
                }
                else
                {
                    // Other studies create the table in the session SQLite file under the
                    // temporary files path.
                    SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, ProfileSummaryTableName, m1_OutputFileFields);
                }


                // Iterate through file to organism to create summaries.

                // Create a copy of output list, with the row index field removed.
                // I created this new ProfileSummaryFields variable because the OutputFields array is used
                // in checking unique entries on each pass.
                // We need to remove the ROWID from the tables we create because it was causing threads to collide
                // when they all created fields with the same name.
                ProfileSummaryFields = RemoveRowIndexField(m1_OutputFileFields);

                // Outside ResistanceProfiles studies, the chart profile (option 0) is forced into
                // row variable 1 and the user's choices move down one slot. Example: row variables
                // 5, -1, -1 become 0, 5, -1; row variables 5, 7, -1 become 0, 5, 7. If variable 1
                // is unset it becomes 0 and the others stay. When all three are already set,
                // nothing moves.
                if (Globals.Analysis.Study != AnalysisStudyTypes.ResistanceProfiles)
                {
                    // One flag per column, indices 0 to 200, matching the range the column index
                    // is kept in.
                    foundThisPatient = new bool[201];

                    if (m1_AnalysisSummaryRowVariable1 == -1) // unspecified
                    {
                        m1_AnalysisSummaryRowVariable1 = 0; // Chart profile
                    }

                    else if (m1_AnalysisSummaryRowVariable2 == -1)
                    {
                        m1_AnalysisSummaryRowVariable2 = m1_AnalysisSummaryRowVariable1;
                        m1_AnalysisSummaryRowVariable1 = 0;
                    }

                    else if (m1_AnalysisSummaryRowVariable3 == -1)
                    {
                        m1_AnalysisSummaryRowVariable3 = m1_AnalysisSummaryRowVariable2;
                        m1_AnalysisSummaryRowVariable2 = m1_AnalysisSummaryRowVariable1;
                        m1_AnalysisSummaryRowVariable1 = 0;
                    }
                }

                // The sort order is what makes the control-break loop work, because all rows of a
                // group must be adjacent. Organism comes first, then row variables 2 and 3, the
                // resistant and missing counts, the profile or class text for row variable 1, and
                // patient ID last, so each patient's isolates within a group follow one another.
                string sqlQueryDescending = "[ORGANISM]";

                if (m1_AnalysisSummaryRowVariable2 > 0)
                {
                    // Field names for the ORDER BY come from Globals.s_labDataFields. Row variable
                    // 3 is added only when row variable 2 is set, so a third variable without a
                    // second does not affect the order.
                    sqlQueryDescending += $", [{Globals.s_labDataFields[m1_AnalysisSummaryRowVariable2].dbName}]";

                    if (m1_AnalysisSummaryRowVariable3 > 0)
                    {
                        sqlQueryDescending += $", [{Globals.s_labDataFields[m1_AnalysisSummaryRowVariable3].dbName}]";
                    }
                }

                // Within one organism and pair of row variables, rows are ordered by resistant
                // count and then missing count before the profile key.
                if (m1_AnalysisSummaryRowVariable1 == 3)
                    sqlQueryDescending += $", [{CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible}]";
                sqlQueryDescending += $", [{CommonFields.ResistanceProfiles.NumberResistant}], [{CommonFields.ResistanceProfiles.NumberMissing}]";

                // Only options 0 and 1 add a sort key here (option 3 adds its key above); the value used by option 2, the resistant
                // count, is already in the key above.
                switch (m1_AnalysisSummaryRowVariable1)
                {

                    // Chart Profile
                    case 0:
                        sqlQueryDescending += $", [{CommonFields.ResistanceProfiles.Profile}]";
                        break;
                    // Resistance Profile Class
                    case 1:
                        sqlQueryDescending += $", [{CommonFields.ResistanceProfiles.ResistanceClasses}]";
                        break;
                    // # Resistant Classes
                    case 2:
                        break;
                    // # Classes tested
                    case 3:
                        break;
                    // Organism groups
                    case 4:
                        break;
                    // Sex
                    case 5:
                        break;
                }

                // Add Patient ID if defined.
                if (s_labFieldsFieldNumber.PatientNumber > 0)
                {
                    // Patient ID is appended only when the lab data defines a patient number
                    // field, the same test that guards its read inside the loop.
                    sqlQueryDescending += $", [{CommonFields.Origin.PatientID}]";
                }

                // Receives the group counters, column arrays and previous-row values by reference.
                // It is called again after every summarized group, so each group starts from the
                // state it sets.
                InitializeResistanceProfileSummary(ref isolatesInProfileRow,
                                                    ref patientsInProfileRow,
                                                    ref uniqueIsolateCounter,
                                                    ref numberIsolatesByColumn,
                                                    ref foundThisPatient,
                                                    ref currentUniquePatientNumber,
                                                    ref previousProfileNumber,
                                                    ref previousProfile,
                                                    ref previousAge1,
                                                    ref previousAge2,
                                                    ref previousRowProfileLong,
                                                    ref previousAge1Description,
                                                    ref previousAge2Description,
                                                    ref previousNumberResistant,
                                                    ref previousNumberMissing,
                                                    ref previousNumberClassesTested,
                                                    ref previousNumberClassesNonsusceptible,
                                                    currentNumberResistant,
                                                    currentNumberMissing,
                                                    currentNumberClassesTested,
                                                    currentNumberClassesNonsusceptible);


                // Rows processed so far, used only for progress reporting.
                int i_count = 0;

                using var cmdProfileListingQuery = new SQLiteCommand($"SELECT * FROM [{ProfileListingTableName}] ORDER BY {sqlQueryDescending}", connection);
                using var rdrProfileListingQuery = cmdProfileListingQuery.ExecuteReader();

                // Each pass reads one isolate row. The grouping, column and patient logic below
                // depends on the row order set by the query.
                while (rdrProfileListingQuery.Read())
                {
                    if (s_labFieldsFieldNumber.PatientNumber > 0)
                    {
                        // Without a patient number field, currentPatientNumber stays empty, so
                        // every row counts as a new patient in the matching below.
                        currentPatientNumber = DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.Origin.PatientID]);
                    }

                    string currentOrganism2 = DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.Microbiology.Organism]);

                    // Missing counts read as 0. Values are read as longs and narrowed to int.
                    currentNumberResistant = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdrProfileListingQuery[CommonFields.ResistanceProfiles.NumberResistant], 0L));
                    currentNumberMissing = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdrProfileListingQuery[CommonFields.ResistanceProfiles.NumberMissing], 0L));
                    currentNumberClassesTested = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdrProfileListingQuery[CommonFields.ResistanceProfiles.NumberOfClassesTested], 0L));
                    currentNumberClassesNonsusceptible = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdrProfileListingQuery[CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible], 0L));

                    string currentProfileNumber2 = DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.ResistanceProfiles.Profile]);
                    string currentProfileLong2 = DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.ResistanceProfiles.ProfileLong]);
                    string currentResistanceProfileClasses2 = DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.ResistanceProfiles.ResistanceClasses]);

                    string currentMDR2 = DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.ResistanceProfiles.MDR]);
                    string currentXDR2 = DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.ResistanceProfiles.XDR]);
                    string currentPDR = DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.ResistanceProfiles.PDR]);

                    // Which field will be used to sort data by the text year fields?
                    switch (m1_AnalysisSummaryRowVariable1)
                    {
                        // Chart Profile
                        case 0:
                            // Row variable 1 decides which value forms the grouping key compared
                            // across rows. Example: with option 2, a row with 3 resistant classes
                            // after one with 2 gives keys "3" and "2", which closes the group.
                            currentProfile = currentProfileNumber2;
                            previousProfile = previousProfileNumber;
                            currentProfileLong = currentProfileLong2;
                            previousRowProfileLong = previousProfileLong;
                            break;
                        // Resistance Profile Class
                        case 1:
                            // Option 1 groups by the resistance class text.
                            currentProfile = currentResistanceProfileClasses2;
                            previousProfile = previousProfileClasses;
                            break;
                        // # Resistant Classes
                        case 2:
                            currentProfile = currentNumberResistant.ToString();
                            previousProfile = previousNumberResistant.ToString();
                            break;
                        // # Classes tested
                        case 3:
                            // Option 3 compares the number of nonsusceptible classes.
                            currentProfile = currentNumberClassesNonsusceptible.ToString();
                            previousProfile = previousNumberClassesNonsusceptible.ToString();
                            break;
                        // Organism groups
                        case 4:
                            // For options 4 and 5, currentProfile is never assigned, and
                            // previousProfile is copied from it at the end of each row. The
                            // profile therefore never closes a group; only the organism and row
                            // variables 2 and 3 do.
                            break;
                        // Sex
                        case 5:
                            break;
                    }


                    // Save probable first hit data for a row variable
                    if (m1_AnalysisSummaryRowVariable2 > 0)
                    {
                        // Value of row variable 2 for this row. Field lookups inside the loop use
                        // m1_AnalysisLabDataFields.
                        currentAge1 = DatabaseHelper.NullSafeString(rdrProfileListingQuery[m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable2].dbName]);

                        if (m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable2].dbName == CommonFields.Origin.Age)
                        {
                            // Ages are replaced by their age group, so isolates of different ages
                            // in the same band stay in one row.
                            currentAge1 = CalculateAgeGroup(currentAge1);
                        }

                        // The code's description is looked up here and kept with the code until
                        // the group is summarized.
                        GetCodeDescription(m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable2].dbName, currentAge1, ref currentAge1Description);
                    }

                    else // Empty values when the option not being used are needed for separation of rows in query output.
                    {
                        // Empty values keep the group and patient comparisons equal when a row
                        // variable is unused.
                        currentAge1 = string.Empty;
                        currentAge1Description = string.Empty;
                    }

                    // Save probable first hit data for a column variable
                    if (m1_AnalysisSummaryRowVariable3 > 0)
                    {
                        // Same handling for row variable 3, stored in the Age2 pair.
                        currentAge2 = DatabaseHelper.NullSafeString(rdrProfileListingQuery[m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable3].dbName]);

                        if (m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable3].dbName == CommonFields.Origin.Age)
                        {
                            currentAge2 = CalculateAgeGroup(currentAge2);
                        }

                        GetCodeDescription(m1_AnalysisLabDataFields[m1_AnalysisSummaryRowVariable3].dbName, currentAge2, ref currentAge2Description);
                    }

                    else
                    {
                        currentAge2 = string.Empty;
                        currentAge2Description = string.Empty;
                    }


                    // Determine which column the data should be placed in (based upon the value of the column variable).
                    columnIndex = 0;

                    // The column variable decides which of the 201 columns (0 to 200) the isolate
                    // is counted in. Index 0 is used when no value places it elsewhere.
                    switch (m1_AnalysisLabDataFields[m1_AnalysisSummaryColumnVariable].dbName)
                    {
                        // Age
                        case CommonFields.Origin.Age:
                            // Age columns are matched by age group text, not by raw age.
                            string columnText = CalculateAgeGroup(DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.Origin.Age]));
                            columnIndex = GetTextColumnIndex(s_columnCollection, columnText);
                            break;

                        // Day of Hospitalization
                        case CommonFields.Location.DateOfAdmission:
                            // When the column variable is the admission date, the column comes
                            // from the hospital day field, matched as text.
                            columnIndex = GetTextColumnIndex(s_columnCollection, DatabaseHelper.NullSafeString(rdrProfileListingQuery[CommonFields.Specimen.HospitalDay]));
                            break;

                        // Form properly computed variables to be put into ColumnIndex.
                        default:

                            // Date columns are numbered by intervals from s_lowestDate, as the
                            // interval count plus 1. Example: if the interval counts months,
                            // s_lowestDate is in January and the isolate is in March, DateDiff
                            // gives 2 and the column is 3.
                            if (m1_AnalysisLabDataFields[m1_AnalysisSummaryColumnVariable].dbType == FieldTypes.Date_)
                            {
                                var defaultDate = DatabaseHelper.NullSafeSQLiteDate(rdrProfileListingQuery[m1_AnalysisLabDataFields[m1_AnalysisSummaryColumnVariable].dbName]);

                                // A missing date reads as DateTime.MinValue and leaves the isolate
                                // in column 0; a lowest date that is not a valid date does the
                                // same.
                                if (defaultDate != DateTime.MinValue)
                                {
                                    if (Information.IsDate(s_lowestDate))
                                    {
                                        columnIndex = (int)(DateAndTime.DateDiff(m1_AnalysisSummaryColumnTimeInterval, s_lowestDate, defaultDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L);
                                    }
                                    // If the date is lower than the lowest date bound (by month or by year), 
                                    // make it's column index the lowest value.

                                    if (columnIndex < 0)
                                    {
                                        // Dates before s_lowestDate give index 0 or less and are
                                        // moved to 0. Any date 199 or more intervals after it
                                        // lands in column 200, the last column.
                                        columnIndex = 0;
                                    }
                                    if (columnIndex > 200)
                                    {
                                        columnIndex = 200;
                                    }
                                }
                            }

                            // Form column data based upon the data field's data type information.
                            else
                            {
                                // Other non-date fields are matched as text against the column
                                // collection.
                                columnIndex = GetTextColumnIndex(s_columnCollection, DatabaseHelper.NullSafeString(rdrProfileListingQuery[m1_AnalysisLabDataFields[m1_AnalysisSummaryColumnVariable].dbName]));
                            }

                            break;
                    } // end of column (first row)  variable switch

                    // Nothing is summarized on the first row, since previousRowsOrganism is still
                    // empty; rows whose organism is empty text skip this check as well.
                    if (!string.IsNullOrEmpty(previousRowsOrganism))
                    {
                        // If the profile, age1 or age2 data is different from that which preceded it, summarize the previous profile.
                        if (currentProfile != previousProfile
                            || currentAge1 != previousAge1
                            || currentAge2 != previousAge2
                            || currentOrganism2 != previousRowsOrganism && Globals.Analysis.GroupOrganismsUser == false
                            )
                        {
                            // The group closes when the profile key, either row variable, or the
                            // organism changes. An organism change only counts when the user has
                            // not grouped organisms, because && binds tighter than ||.
                            // Previous-row values are passed because the current row already
                            // belongs to the next group. The column texts still hold what was
                            // computed at that group's last row.
                            SummarizeResistanceProfile(connection, previousRowsOrganism, previousProfile, previousAge1, previousAge2,
                                                        previousRowProfileLong, previousAge1Description, previousAge2Description,
                                                        previousProfileClasses, currentMDRCases, currentXDRCases, currentPDRCases,
                                                        previousNumberMissing, previousNumberClassesNonsusceptible, previousNumberResistant,
                                                        isolatesInProfileRow, patientsInProfileRow,
                                                        column1Data, column2Data, column3Data, uniqueIsolateCounter, numberIsolatesByColumn);

                            // Case counters restart for the next group.
                            currentMDRCases = 0;
                            currentXDRCases = 0;
                            currentPDRCases = 0;

                            // Reinitialize
                            InitializeResistanceProfileSummary(ref isolatesInProfileRow,
                                                                ref patientsInProfileRow,
                                                                ref uniqueIsolateCounter,
                                                                ref numberIsolatesByColumn,
                                                                ref foundThisPatient,
                                                                ref currentUniquePatientNumber,
                                                                ref previousProfileNumber,
                                                                ref previousProfile,
                                                                ref previousAge1,
                                                                ref previousAge2,
                                                                ref previousRowProfileLong,
                                                                ref previousAge1Description,
                                                                ref previousAge2Description,
                                                                ref previousNumberResistant,
                                                                ref previousNumberMissing,
                                                                ref previousNumberClassesTested,
                                                                ref previousNumberClassesNonsusceptible,
                                                                currentNumberResistant,
                                                                currentNumberMissing,
                                                                currentNumberClassesTested,
                                                                currentNumberClassesNonsusceptible);

                        }
                    }

                    // Write organism so we know when summarize helper method should be used in next round of processing.
                    // Moved this to outside of if loop (above) to avoid comparing it against rows that may span previous loops and worksheets.
                    if (currentOrganism2 != previousRowsOrganism)
                    {

                        // Read this organism's row from the Org_Totals table.

                        using var cmdCreateRow = new SQLiteCommand($"SELECT * FROM [{s_profileOrgTotalsTableName}] WHERE [ORGANISMS] = @currentOrg",
                                                                        connection);
                        // Runs each time the organism changes, after the previous organism's last
                        // group was closed above. The organism name is bound as a parameter.
                        cmdCreateRow.Parameters.AddWithValue("@currentOrg", currentOrganism2);

                        using var rdrCreateRow = cmdCreateRow.ExecuteReader();

                        // If the organism has no totals row, the record and patient counts keep
                        // their values from the previous organism.
                        if (rdrCreateRow.Read())
                        {
                            // These shared counts are also what ResistanceProfileOrgTotals writes
                            // as NUMISOLATE and NUMPATIENT.
                            s_thisOrganismRecordCount = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdrCreateRow["NUMISOLATE"], 0L));
                            s_thisOrganismPatientCount = Convert.ToInt32(DatabaseHelper.NullSafeLong(rdrCreateRow["NUMPATIENT"], 0L));

                            // Only BacTrack copies the totals row into the summary table, so there
                            // each organism's total row is written before its profile rows.
                            if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                            {
                                // Use optimized SQL insertion.

                                if (s_resistanceProfileSummaryInsertCmd == null)
                                {
                                    // The insert command and its parameter list are built once and
                                    // kept in statics; later organisms only reset the parameters
                                    // and reuse the command.
                                    s_resistanceProfileSummaryInsertCmd = SQLite_Database.CreateInsertCommand(connection, ProfileSummaryTableName, ProfileSummaryFields, ref s_resistanceProfileSummaryParameters);
                                }
                                else
                                {
                                    ResetAllParameters(s_resistanceProfileSummaryInsertCmd);
                                }


                                // Copies the totals row field by field, except that NUMISOLATE and
                                // NUMPATIENT take the counts read above.
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@ORGANISMS", s_resistanceProfileSummaryParameters, rdrCreateRow["ORGANISMS"]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{CommonFields.ResistanceProfiles.Profile}", s_resistanceProfileSummaryParameters, rdrCreateRow[CommonFields.ResistanceProfiles.Profile]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{CommonFields.ResistanceProfiles.ProfileLong}", s_resistanceProfileSummaryParameters, rdrCreateRow[CommonFields.ResistanceProfiles.ProfileLong]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{CommonFields.ResistanceProfiles.ResistanceClasses}", s_resistanceProfileSummaryParameters, rdrCreateRow[CommonFields.ResistanceProfiles.ResistanceClasses]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@CODE1", s_resistanceProfileSummaryParameters, rdrCreateRow["CODE1"]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@CODE2", s_resistanceProfileSummaryParameters, rdrCreateRow["CODE2"]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@DESCRIPT1", s_resistanceProfileSummaryParameters, rdrCreateRow["DESCRIPT1"]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@DESCRIPT2", s_resistanceProfileSummaryParameters, rdrCreateRow["DESCRIPT2"]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{CommonFields.ResistanceProfiles.MDR}", s_resistanceProfileSummaryParameters, rdrCreateRow[CommonFields.ResistanceProfiles.MDR]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{CommonFields.ResistanceProfiles.XDR}", s_resistanceProfileSummaryParameters, rdrCreateRow[CommonFields.ResistanceProfiles.XDR]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{CommonFields.ResistanceProfiles.PDR}", s_resistanceProfileSummaryParameters, rdrCreateRow[CommonFields.ResistanceProfiles.PDR]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberOfClassesTested}", s_resistanceProfileSummaryParameters, rdrCreateRow[CommonFields.ResistanceProfiles.NumberOfClassesTested]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible}", s_resistanceProfileSummaryParameters, rdrCreateRow[CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@NUMISOLATE", s_resistanceProfileSummaryParameters, s_thisOrganismRecordCount);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@PERC_ISOL", s_resistanceProfileSummaryParameters, rdrCreateRow["PERC_ISOL"]);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@NUMPATIENT", s_resistanceProfileSummaryParameters, s_thisOrganismPatientCount);
                                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@PERC_PAT", s_resistanceProfileSummaryParameters, rdrCreateRow["PERC_PAT"]);

                                // ----------------------- Columns ---------------------

                                for (int resistanceIt = 0; resistanceIt <= 200; resistanceIt++)
                                {
                                    // COLUMN0 to COLUMN200 are copied, one per column index, so
                                    // the totals row is read for all 201 column names.
                                    string columnname = $"COLUMN{resistanceIt}";
                                    string parametername = $"@{columnname}";
                                    AddParameterByName(s_resistanceProfileSummaryInsertCmd, parametername, s_resistanceProfileSummaryParameters, rdrCreateRow[columnname]);

                                }

                                // Inserts one total row per change of organism.
                                s_resistanceProfileSummaryInsertCmd.ExecuteNonQuery();
                            }
                        }
                    }

                    // A row counts as MDR only when its MDR field holds exactly the same text as
                    // the MDR column name constant.
                    if (currentMDR2 == CommonFields.ResistanceProfiles.MDR)
                    {
                        currentMDRCases++; // Counter for an organism.
                    }

                    // XDR also counts when the field equals the true-XDR resource text or contains
                    // the possible-XDR text, so possible cases are included in the count.
                    if (currentXDR2 == CommonFields.ResistanceProfiles.XDR ||
                        currentXDR2.Contains(Resources.PossibleXdr) ||
                        currentXDR2 == Resources.TrueXDR)
                    {
                        currentXDRCases++; // Counter for an organism.
                    }

                    // PDR counts exact matches only, either the PDR constant or the possible-PDR
                    // resource text.
                    if (currentPDR == CommonFields.ResistanceProfiles.PDR ||
                        currentPDR == Resources.PossiblePdr)
                    {
                        currentPDRCases++;
                    }

                    // Every row adds one isolate to the open group.
                    isolatesInProfileRow++;

                    // Check to see if the patient found in a previous record matches the patient in the current record.
                    foundMatchingPatient = false;

                    {
                        var withBlock = Globals.Analysis;
                        // foundMatchingPatient is set when this row starts a new patient: a
                        // different patient number from the previous row, a blank one, or a change
                        // in either row variable. Because patient ID is the last sort key, a
                        // same-patient row here is a further isolate of the patient just seen.
                        if (currentPatientNumber != currentUniquePatientNumber
                            || string.IsNullOrWhiteSpace(currentPatientNumber)
                            || currentAge1 != previousAge1
                            || currentAge2 != previousAge2
                           )
                        {
                            foundMatchingPatient = true;
                        }

                        if (foundMatchingPatient)
                        {
                            // Patients are counted only when row variable 1 is one of the four
                            // profile options. This reads
                            // Globals.Analysis.ProfileSummaryRowVariable1, not the shifted m1_
                            // value.
                            switch (withBlock.ProfileSummaryRowVariable1)
                            {
                                case (int)RowVariableOptions.ChartProfile:
                                case (int)RowVariableOptions.ResistanceProfileClass:
                                case (int)RowVariableOptions.NumberOfResistantClasses:
                                case (int)RowVariableOptions.NumberOfClassesTested:
                                    {
                                        patientsInProfileRow += 1;
                                        break;
                                    }

                                default:
                                    break;
                            }

                            // "Reset" foundThisPatient method.
                            foundThisPatient = new bool[201];
                        }
                    }

                    // Keep track of data for this isolate (first hit for the uniqueIsolateCounter).
                    numberIsolatesByColumn[columnIndex]++;

                    // A column gets a patient count on a new patient, or on a further isolate of
                    // the same patient in a column where that patient was not yet counted.
                    // Example: patient A with isolates in columns 2, 2 and 5 adds 2 isolates to
                    // column 2 and 1 to column 5, but only 1 patient to each of
                    // uniqueIsolateCounter[2] and [5].
                    if (foundMatchingPatient || (!foundThisPatient[columnIndex] && (currentPatientNumber == currentUniquePatientNumber) && (currentAge1 == previousAge1) && (currentAge2 == previousAge2)))
                    {
                        uniqueIsolateCounter[columnIndex] = uniqueIsolateCounter[columnIndex] + 1;
                        foundThisPatient[columnIndex] = true;
                    }

                    {
                        // The top-three texts are built only when the column variable is a text
                        // field whose name does not contain the Date_ marker; otherwise they stay
                        // empty.
                        var withBlock1 = m1_AnalysisLabDataFields[m1_AnalysisSummaryColumnVariable];

                        // Only run queries on columns with data - else there will be errors.
                        if (withBlock1.dbType == FieldTypes.Text)
                        {
                            if (Strings.InStr(m1_AnalysisLabDataFields[m1_AnalysisSummaryColumnVariable].dbName, FieldTypes.Date_, CompareMethod.Binary) == 0)
                            {
                                // A 201-element array used one-based: index 0 stays null and
                                // indices 1 to 200 are filled, so column 0 never competes for the
                                // top three.
                                string[] unsortedColumns = new string[201];

                                for (i = 1; i <= Information.UBound(unsortedColumns, 1); i++)
                                {
                                    if (!Globals.s_analysisOptions.ProfileSummaryByIsolate)
                                    {
                                        // Each entry is the count zero-padded to seven digits,
                                        // followed by the column heading, so a text sort orders by
                                        // count. Example: 12 in a column headed Ward A gives
                                        // 0000012Ward A. The count is patients, unless
                                        // ProfileSummaryByIsolate is set.
                                        unsortedColumns[i] = $"{uniqueIsolateCounter[i]:0000000}{m1_SummaryColumnHeadings[i]}";
                                    }
                                    else
                                    {
                                        unsortedColumns[i] = $"{numberIsolatesByColumn[i]:0000000}{m1_SummaryColumnHeadings[i]}";
                                    }
                                }

                                // The loop below takes the last three entries of the sorted array
                                // as the three highest counts.
                                string[] sortedColumns = modDatabaseTools.SortOneBasedStringArray(unsortedColumns);

                                column1Data = string.Empty;
                                column2Data = string.Empty;
                                column3Data = string.Empty;
                                // columnEnd and columnStart bound the last three indices, 198 to
                                // 200 for this array. The guard keeps the lower bound at 1 for
                                // shorter arrays.
                                columnEnd = Information.UBound(sortedColumns, 1) - 2;
                                columnStart = Information.UBound(sortedColumns, 1);

                                if (columnEnd < 1) // Prevent errors for the text columns - first field is the column header.
                                {
                                    columnEnd = 1;
                                }

                                for (i = columnEnd; i <= columnStart; i++)
                                {
                                    // Isolate counter column data
                                    column1NumberIsolates = (int)Math.Round(Conversion.Val(Strings.Left(sortedColumns[i], 7)));
                                    // The first seven characters are the count and the rest is the
                                    // heading, undoing the padding above.
                                    string temporaryString = Strings.Mid(sortedColumns[i], 8);

                                    string resultString;
                                    if (patientsInProfileRow != 0)
                                    {
                                        // The percentage is the column count divided by the
                                        // group's patient count (isolate count when
                                        // ProfileSummaryByIsolate is set), formatted with P0 after the
                                        // heading in brackets. Example: 3 of 4 patients gives 75
                                        // percent. With no patients counted, the text is empty.
                                        resultString = $"{temporaryString} ({column1NumberIsolates / (double)(Globals.s_analysisOptions.ProfileSummaryByIsolate ? isolatesInProfileRow : patientsInProfileRow):P0})";
                                    }

                                    else
                                    {
                                        resultString = string.Empty;
                                    }

                                    if (column1NumberIsolates != 0)
                                    {

                                        // The highest entry goes to column1Data, the next to
                                        // column2Data and the third to column3Data. An entry with
                                        // a zero count leaves its slot empty, since all three were
                                        // cleared before the loop.
                                        switch (i)
                                        {
                                            case int case1 when case1 == columnStart:
                                                {
                                                    column1Data = resultString;
                                                    break;
                                                }

                                            case int case2 when case2 == columnStart - 1:
                                                {
                                                    column2Data = resultString;
                                                    break;
                                                }

                                            case int case3 when case3 == columnStart - 2:
                                                {
                                                    column3Data = resultString;
                                                    break;
                                                }

                                            default:
                                                break;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // Save information for next row referral
                    currentUniquePatientNumber = currentPatientNumber;
                    // The current row becomes the previous row for the next comparison; the
                    // patient number saved just above is the one the next row is matched against.
                    previousProfileNumber = currentProfileNumber2;
                    previousProfileLong = currentProfileLong2;
                    previousProfileClasses = currentResistanceProfileClasses2;

                    previousProfile = currentProfile;
                    previousRowProfileLong = currentProfileLong;

                    previousAge1 = currentAge1;
                    previousAge2 = currentAge2;
                    previousAge1Description = currentAge1Description;
                    previousAge2Description = currentAge2Description;

                    previousNumberResistant = currentNumberResistant;
                    previousNumberMissing = currentNumberMissing;
                    previousNumberClassesNonsusceptible = currentNumberClassesNonsusceptible;

                    // Set last, so the organism comparisons above always see the previous row's
                    // organism.
                    previousRowsOrganism = currentOrganism2;

                    // If the user canceled the analysis, don't do anything else.
                    if (Globals.CancelAnalysis)
                    {
                        // On cancel the loop stops, but the open group is still summarized after
                        // the loop.
                        break;
                    }

                    // Update the status form
                    i_count++;

                    // Progress is shown every 100 rows below 1000, then every 1000 rows. Example:
                    // 100, 200, ... 900, then 1000, 2000.
                    if (i_count < 1000 && i_count % 100 == 0 || i_count >= 1000 && i_count % 1000 == 0)
                    {
                        PrintAnalysisRunningTotals(true, i_count, "");
                    }

                }
                // Closes the last group, which no following row can close. This call also runs
                // when the listing returned no rows, with the initial empty values.
                SummarizeResistanceProfile(connection, previousRowsOrganism, previousProfile, previousAge1, previousAge2,
                                            previousRowProfileLong, previousAge1Description, previousAge2Description,
                                            previousProfileClasses, currentMDRCases, currentXDRCases, currentPDRCases,
                                            previousNumberMissing, previousNumberClassesNonsusceptible, previousNumberResistant,
                                            isolatesInProfileRow, patientsInProfileRow,
                                            column1Data, column2Data, column3Data, uniqueIsolateCounter, numberIsolatesByColumn);

                // Restore for anti_org or comment on building tables and linkage by organism.
                if (Globals.Analysis.Study != AnalysisStudyTypes.ResistanceProfiles)
                {
                    // Restores the values saved on entry, undoing the shift made before the sort.
                    m1_AnalysisSummaryRowVariable1 = analysisSummaryRow1Saved;
                    m1_AnalysisSummaryRowVariable2 = analysisSummaryRow2Saved;
                    m1_AnalysisSummaryRowVariable3 = analysisSummaryRow3Saved;
                }
            }

            /// <summary>
            /// Writes one TOTAL row for the given organism, with isolate and patient shares of 100.
            /// NUMISOLATE and NUMPATIENT come from the shared s_thisOrganismRecordCount and
            /// s_thisOrganismPatientCount, which are not set here, so they must already hold this
            /// organism's counts.
            /// </summary>
            public static void ResistanceProfileOrgTotals(SQLiteConnection connection, string previousRowsOrganism)
            {
                // Setup column data and write to db.

                if (s_resistanceProfileOrgTotalsInsertCmd == null)
                {
                    // The insert command and its parameters are built on first use and reused for
                    // every later organism.
                    GenerateResisistanceProfileOrgTotalsInsertCommand(connection);
                }

                AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@ORGANISMS", s_resistanceProfileOrgTotalsParameters, previousRowsOrganism);
                // Profile and long profile both hold the literal TOTAL, which marks this as the
                // organism's total row.
                AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@" + CommonFields.ResistanceProfiles.Profile, s_resistanceProfileOrgTotalsParameters, "TOTAL");
                AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@" + CommonFields.ResistanceProfiles.ProfileLong, s_resistanceProfileOrgTotalsParameters, "TOTAL");
                AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@NUMISOLATE", s_resistanceProfileOrgTotalsParameters, s_thisOrganismRecordCount);
                AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@PERC_ISOL", s_resistanceProfileOrgTotalsParameters, 100);
                AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@NUMPATIENT", s_resistanceProfileOrgTotalsParameters, s_thisOrganismPatientCount);
                AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@PERC_PAT", s_resistanceProfileOrgTotalsParameters, 100);

                // All 201 columns are written from the global per-column totals: patient counts by
                // default, or isolate counts when ProfileSummaryByIsolate is set, the same choice
                // used for the top-three texts.
                for (int i = 0; i <= 200; i++)
                {
                    if (!Globals.s_analysisOptions.ProfileSummaryByIsolate)
                    {
                        AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, $"@COLUMN{i}", s_resistanceProfileOrgTotalsParameters, Globals.s_numPatientsByColumn[i]);
                    }
                    else
                    {
                        AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, $"@COLUMN{i}", s_resistanceProfileOrgTotalsParameters, Globals.s_numIsolatesByColumn[i]);
                    }
                }

                // Inserts one row per call.
                s_resistanceProfileOrgTotalsInsertCmd.ExecuteNonQuery();
            }
        }
    }
}
