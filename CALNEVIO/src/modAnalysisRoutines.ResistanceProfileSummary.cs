/*
 * Builds the resistance profile summary from the profile listing table. Rows are read in a fixed
 * sort order. Consecutive rows that share a profile value, up to two row fields and, unless
 * organisms are grouped, the organism form one group, and each group goes to
 * SummarizeResistanceProfile with its isolate and patient counts, MDR/XDR/PDR tallies, per-column
 * counts and its three largest columns. InitializeResistanceProfileSummary resets the group state
 * before the first row and after each break, and a last call after the loop flushes the final
 * group. On each organism change the organism's totals row is loaded into shared counts; BacTrack
 * studies also copy that row into the summary table. ResistanceProfileOrgTotals writes a TOTAL row
 * for one organism from those shared counts and the global per-column arrays.
 */
using System;
using System.Data.SQLite;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class ResistanceProfileRoutines
        {
            /// <summary>
            /// Single pass over the listing table, as a control break. The group key compared from
            /// row to row comes from the current row variables, so the ORDER BY built below must
            /// keep rows with equal keys next to each other. If it does not, the same key would be
            /// summarized as several groups. It reads the column setup (s_columnCollection,
            /// s_lowestDate, m1_SummaryColumnHeadings) and the organism totals table, and writes
            /// none of them.
            /// </summary>
            public static void ResistanceProfileSummary(SQLiteConnection connection)
            {
                // Loop counter shared by the 201-column parameter loop and the top-column loops
                // below.
                int column;
                string tablePatientId = string.Empty;
                string lastPatientId = string.Empty;
                // Column bucket of the current row, used as an index into rowCountByColumn,
                // rowCountByOrganism and columnChecked. It is clamped to 0..200 in the date case;
                // the other cases take what GetTextColumnIndex returns.
                int howMany;
                string lastResistanceProfileLongFormat = string.Empty;
                string lastResistanceProfile = string.Empty;
                string lastResistanceClasses = string.Empty;
                int resistanceClassesNonsusceptibleCount = 0;
                int resistanceCount = 0;
                int missingCount = 0;
                int resistanceClassesTotalCount = 0;
                int numNonsusceptibleLast = 0;
                int numResistantLast = 0;
                int numMissingLast = 0;
                int numClassesTestedLast = 0;
                // True when the row starts a new patient within the group, which restarts the
                // per-patient column flags.
                bool outputRow;
                string tableField1Description = string.Empty;
                string tableProfileValue = string.Empty;
                string tableResistanceProfileLongFormat = string.Empty;
                string tableField2Description = string.Empty;
                string lastField1Description = string.Empty;
                string lastField2 = string.Empty;
                string lastProfileValue = string.Empty;
                string lastField1 = string.Empty;
                string lastProfileDescription = string.Empty;
                string lastField2Description = string.Empty;
                string topColumn2 = string.Empty;
                string topColumn1 = string.Empty;
                string topColumn3 = string.Empty;
                // Bounds of the last three slots of the sorted column array, where the largest
                // counts end up.
                int lowestRank;
                int highestRank;
                // Per-column flags set once a column has been counted for the current patient, so
                // rowCountByOrganism counts each patient at most once per column. The array is
                // replaced with 201 fresh entries on every new patient.
                bool[] columnChecked = Array.Empty<bool>();
                // Isolates (rows) and patients counted so far in the current group.
                int numIsolatesLine = 0;
                int numPatientsLine = 0;
                int thisCount;
                // Per-column counts for the current group: rowCountByColumn counts every row,
                // rowCountByOrganism counts each patient once per column. Both are passed by ref
                // to InitializeResistanceProfileSummary, which must leave them with at least 201
                // entries, because howMany can reach 200.
                int[] rowCountByOrganism = Array.Empty<int>();
                int[] rowCountByColumn = Array.Empty<int>();
                int cursorRow;
                // The shift below changes the shared row-variable globals in place; these copies
                // restore them after the loop.
                int oldRowVariable1 = modAnalysisRoutines.m1_AnalysisSummaryRowVariable1;
                int oldRowVariable2 = modAnalysisRoutines.m1_AnalysisSummaryRowVariable2;
                int oldRowVariable3 = modAnalysisRoutines.m1_AnalysisSummaryRowVariable3;
                // MDR, XDR and PDR isolate tallies for the current group, cleared after each group
                // is summarized.
                long numMDR = 0;
                long numXDR = 0;
                long numPDR = 0;
                // Base table name. AdjustOutputRecordsetName takes it by ref along with the file
                // and organism iteration numbers and returns the name that is actually used.
                string tableName = "ProfileSummary";

                modAnalysisRoutines.ProfileSummaryTableName = AdjustOutputRecordsetName(ref tableName, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);

                // Profile numbering restarts at 0 for BacTrack and isolate alert studies only;
                // other study types keep the current number.
                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack || Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts)
                    Globals.s_currentProfileNumber = 0;

                // Fills the current total and primary profile drug lists by ref.
                // DefineOutputDataFields below reads the total list, so this call has to come
                // first.
                Setup(ref modAnalysisRoutines.m1_ProfileDrugsTotalCurrent, ref modAnalysisRoutines.m1_ProfileDrugsPrimaryCurrent);

                // Values for by-ref parameters of DefineOutputDataFields that this summary does
                // not use; both dates parse to DateTime.MinValue.
                int tempRecordNumberPlaceholder = 0;
                int isolateNumberPlaceholder = 0;
                string antibioticPlaceholder = "";
                DateTime maxDatePlaceholder = DateTime.Parse("0001-01-01");
                DateTime minDatePlaceholder = DateTime.Parse("0001-01-01");

                // Fills m1_OutputFileFields and m1_SummaryColumnHeadings for the summary table.
                // The headings are read again later when the top columns are ranked.
                modReports.DefineOutputDataFields(ref modAnalysisRoutines.ProfileSummaryTableName, ref modAnalysisRoutines.m1_AnalysisLabDataFields, ref modAnalysisRoutines.m1_OutputFileFields, ref modAnalysisRoutines.m1_OutputFileFieldsOtherInfo, ref modAnalysisRoutines.m1_SummaryColumnHeadings, ref tempRecordNumberPlaceholder, ref modAnalysisRoutines.m1_ProfileDrugsTotalCurrent, ref isolateNumberPlaceholder, ref antibioticPlaceholder, ref maxDatePlaceholder, ref minDatePlaceholder, true);

                // BacTrack creates the table on the caller's connection, which is also where its
                // rows are inserted below. Other studies create it in the session SQLite file
                // under the temporary files path.
                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                    SQLite_Database.CreateSQLiteTableDef(connection, modAnalysisRoutines.ProfileSummaryTableName, modAnalysisRoutines.m1_OutputFileFields);
                else
                    SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, modAnalysisRoutines.ProfileSummaryTableName, modAnalysisRoutines.m1_OutputFileFields);

                // Field list without the row index field; it is the column set of the cached
                // insert command.
                modAnalysisRoutines.ProfileSummaryFields = modAnalysisRoutines.RemoveRowIndexField(modAnalysisRoutines.m1_OutputFileFields);

                // Outside resistance-profile studies, the profile is forced in as row variable 1.
                // The user's row variables shift down one slot into the first free (-1) slot.
                // Examples: -1 becomes 0; 7, -1 becomes 0, 7; 7, 9, -1 becomes 0, 7, 9. If all
                // three slots are already set, nothing shifts.
                if (Globals.Analysis.Study != AnalysisStudyTypes.ResistanceProfiles)
                {
                    // In resistance-profile studies the array stays empty here and is only passed
                    // by ref to InitializeResistanceProfileSummary before use.
                    columnChecked = new bool[201];

                    if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 == -1)
                        modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 = 0;
                    else if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 == -1)
                    {
                        modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 = modAnalysisRoutines.m1_AnalysisSummaryRowVariable1;
                        modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 = 0;
                    }
                    else if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable3 == -1)
                    {
                        modAnalysisRoutines.m1_AnalysisSummaryRowVariable3 = modAnalysisRoutines.m1_AnalysisSummaryRowVariable2;
                        modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 = modAnalysisRoutines.m1_AnalysisSummaryRowVariable1;
                        modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 = 0;
                    }
                }

                // Sort order that makes each group's rows consecutive: organism, then the
                // row-variable fields, then the counts and the profile. Example: row variable 1 is
                // 0, there is no second or third variable, and a patient field exists. The result
                // is then [ORGANISM], [NUM_RES], [NUM_MISS], [PROFILE], [PATIENT_ID].
                string orderByFilter = "[ORGANISM]";

                // The third variable is only added when the second is set, which matches the shift
                // above filling slots in order.
                if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 > 0)
                {
                    orderByFilter += string.Format(", [{0}]", Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName);

                    if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable3 > 0)
                        orderByFilter += string.Format(", [{0}]", Globals.s_labDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName);
                }

                // Grouping by the count of nonsusceptible classes (variable 1 = 3) needs that
                // count sorted ahead of the resistant and missing counts.
                if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 == 3)
                    orderByFilter += string.Format(", [{0}]", CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible);
                orderByFilter += ", [NUM_RES], [NUM_MISS]";

                // Only the profile (0) and class-list (1) groupings add a text key. The count
                // groupings are already covered by the count columns above, and 4 and 5 add
                // nothing.
                switch (modAnalysisRoutines.m1_AnalysisSummaryRowVariable1)
                {
                    case 0:
                        orderByFilter += ", [PROFILE]";
                        break;
                    case 1:
                        orderByFilter += ", [PROF_CLASS]";
                        break;
                    case 2:
                        break;
                    case 3:
                        break;
                    case 4:
                        break;
                    case 5:
                        break;
                }

                // Putting the patient ID last keeps each patient's isolates together within a
                // group. The patient counting below depends on this order.
                if (modAnalysisRoutines.s_labFieldsFieldNumber.PatientNumber > 0)
                    orderByFilter += ", [PATIENT_ID]";

                // Empty until the first row is stored, which suppresses a group break on the first
                // row.
                string previousRowsOrganism = string.Empty;
                // Resets the group state before any row. The current-row counts passed by value
                // are still 0 here.
                InitializeResistanceProfileSummary(ref numIsolatesLine, ref numPatientsLine, ref rowCountByOrganism, ref rowCountByColumn, ref columnChecked, ref lastPatientId, ref lastResistanceProfile, ref lastProfileValue, ref lastField1, ref lastField2, ref lastProfileDescription, ref lastField1Description, ref lastField2Description, ref numResistantLast, ref numMissingLast, ref numClassesTestedLast, ref numNonsusceptibleLast, resistanceCount, missingCount, resistanceClassesTotalCount, resistanceClassesNonsusceptibleCount);

                // Row counter used only for progress output.
                cursorRow = 0;
                using (SQLiteCommand cmd = new SQLiteCommand(string.Format("SELECT * FROM [{0}] ORDER BY {1}", modAnalysisRoutines.ProfileListingTableName, orderByFilter), connection))
                {
                    using (SQLiteDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // Without a patient number field, tablePatientId stays empty, and
                            // every row is then treated as a new patient below.
                            if (modAnalysisRoutines.s_labFieldsFieldNumber.PatientNumber > 0)
                                tablePatientId = DatabaseHelper.NullSafeString(reader[CommonFields.Origin.PatientID]);

                            string organism = DatabaseHelper.NullSafeString(reader[CommonFields.Microbiology.Organism]);
                            resistanceCount = Convert.ToInt32(DatabaseHelper.NullSafeLong(reader[CommonFields.ResistanceProfiles.NumberResistant]));
                            missingCount = Convert.ToInt32(DatabaseHelper.NullSafeLong(reader[CommonFields.ResistanceProfiles.NumberMissing]));
                            resistanceClassesTotalCount = Convert.ToInt32(DatabaseHelper.NullSafeLong(reader[CommonFields.ResistanceProfiles.NumberOfClassesTested]));
                            resistanceClassesNonsusceptibleCount = Convert.ToInt32(DatabaseHelper.NullSafeLong(reader[CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible]));
                            string profile = DatabaseHelper.NullSafeString(reader[CommonFields.ResistanceProfiles.Profile]);
                            string profileLongFormat = DatabaseHelper.NullSafeString(reader[CommonFields.ResistanceProfiles.ProfileLong]);
                            string resistanceClasses = DatabaseHelper.NullSafeString(reader[CommonFields.ResistanceProfiles.ResistanceClasses]);
                            string mdrValue = DatabaseHelper.NullSafeString(reader[CommonFields.ResistanceProfiles.MDR]);
                            string xdrValue = DatabaseHelper.NullSafeString(reader[CommonFields.ResistanceProfiles.XDR]);
                            string pdrValue = DatabaseHelper.NullSafeString(reader[CommonFields.ResistanceProfiles.PDR]);

                            // Picks the value that defines the group, together with the previous
                            // row's matching value. For 0 the long profile text is also carried as
                            // the description. For 4 and 5 neither value is touched here.
                            switch (modAnalysisRoutines.m1_AnalysisSummaryRowVariable1)
                            {
                                case 0:
                                    tableProfileValue = profile;
                                    lastProfileValue = lastResistanceProfile;
                                    tableResistanceProfileLongFormat = profileLongFormat;
                                    lastProfileDescription = lastResistanceProfileLongFormat;
                                    break;
                                case 1:
                                    tableProfileValue = resistanceClasses;
                                    lastProfileValue = lastResistanceClasses;
                                    break;
                                case 2:
                                    tableProfileValue = resistanceCount.ToString();
                                    lastProfileValue = numResistantLast.ToString();
                                    break;
                                case 3:
                                    tableProfileValue = resistanceClassesNonsusceptibleCount.ToString();
                                    lastProfileValue = numNonsusceptibleLast.ToString();
                                    break;
                                case 4:
                                    break;
                                case 5:
                                    break;
                            }

                            string tableField1CodeValue;
                            // The second row variable becomes the first extra key. An age column
                            // is compared and stored as an age group rather than a raw age, so
                            // ages in the same group share one summary row.
                            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 > 0)
                            {
                                tableField1CodeValue = DatabaseHelper.NullSafeString(reader[modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName]);
                                if ((modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName ?? "") == (CommonFields.Origin.Age ?? ""))
                                {
                                    tableField1CodeValue = modAnalysisRoutines.CalculateAgeGroup(tableField1CodeValue);
                                }
                                modAnalysisRoutines.GetCodeDescription(modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable2].dbName, tableField1CodeValue, ref tableField1Description);
                            }
                            else
                            {
                                tableField1CodeValue = "";
                                tableField1Description = "";
                            }

                            string tableField2CodeValue;
                            // Same handling for the third row variable, which becomes the second
                            // extra key.
                            if (modAnalysisRoutines.m1_AnalysisSummaryRowVariable3 > 0)
                            {
                                tableField2CodeValue = DatabaseHelper.NullSafeString(reader[modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName]);
                                if ((modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName ?? "") == (CommonFields.Origin.Age ?? ""))
                                {
                                    tableField2CodeValue = modAnalysisRoutines.CalculateAgeGroup(tableField2CodeValue);
                                }
                                modAnalysisRoutines.GetCodeDescription(modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryRowVariable3].dbName, tableField2CodeValue, ref tableField2Description);
                            }
                            else
                            {
                                tableField2CodeValue = "";
                                tableField2Description = "";
                            }

                            // Defaults to column 0, which also receives rows whose date cannot be
                            // placed.
                            howMany = 0;
                            // The column variable decides how each row is placed into a column.
                            string tableColumn = modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryColumnVariable].dbName ?? "";
                            // Ages are turned into age groups first, then looked up among the
                            // columns.
                            if (tableColumn == (CommonFields.Origin.Age ?? ""))
                            {
                                string age_group = modAnalysisRoutines.CalculateAgeGroup(DatabaseHelper.NullSafeString(reader[CommonFields.Origin.Age]));
                                howMany = modAnalysisRoutines.GetTextColumnIndex(modAnalysisRoutines.s_columnCollection, age_group);
                            }
                            else if (tableColumn == (CommonFields.Location.DateOfAdmission ?? ""))
                            {
                                // Admission-date columns are placed by the row's hospital day
                                // value, not by the admission date itself.
                                howMany = modAnalysisRoutines.GetTextColumnIndex(modAnalysisRoutines.s_columnCollection, DatabaseHelper.NullSafeString(reader[CommonFields.Specimen.HospitalDay]));
                            }
                            else if ((modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryColumnVariable].dbType ?? "") == (FieldTypes.Date_ ?? ""))
                            {
                                // Date columns: the column number is the count of intervals from
                                // s_lowestDate, plus 1. Example, for a day interval: s_lowestDate
                                // on the 1st and a row dated the 3rd give a DateDiff of 2, so the
                                // row lands in column 3.
                                DateTime rowDateValue = DatabaseHelper.NullSafeSQLiteDate(reader[modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryColumnVariable].dbName]);
                                // A MinValue date, or an s_lowestDate that is not a date, leaves
                                // the row in column 0.
                                if (rowDateValue != DateTime.MinValue)
                                {
                                    if (Information.IsDate(modAnalysisRoutines.s_lowestDate))
                                        howMany = Convert.ToInt32(DateAndTime.DateDiff(modAnalysisRoutines.m1_AnalysisSummaryColumnTimeInterval, modAnalysisRoutines.s_lowestDate, rowDateValue, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L);

                                    // Dates before s_lowestDate give 0 or less and are clamped to
                                    // 0. Dates beyond column 200 all go to column 200, the last
                                    // slot of the 201-entry arrays.
                                    if (howMany < 0)
                                        howMany = 0;
                                    if (howMany > 200)
                                        howMany = 200;
                                }
                            }
                            else
                            {
                                // Any other column field is matched by its text against the column
                                // collection.
                                howMany = modAnalysisRoutines.GetTextColumnIndex(modAnalysisRoutines.s_columnCollection, DatabaseHelper.NullSafeString(reader[modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryColumnVariable].dbName]));
                            }
                            // Group break. Once a previous row exists, a change in the profile
                            // value, in either row field or, unless organisms are grouped, in the
                            // organism ends the group. The break is handled before the current row
                            // touches any counter, so everything summarized belongs to the
                            // previous group only.
                            if (!string.IsNullOrEmpty(previousRowsOrganism) && ((tableProfileValue ?? "") != (lastProfileValue ?? "") || (tableField1CodeValue ?? "") != (lastField1 ?? "") || (tableField2CodeValue ?? "") != (lastField2 ?? "") || ((organism ?? "") != previousRowsOrganism && !Globals.Analysis.GroupOrganismsUser)))
                            {
                                // The last* values and topColumn1..3 still hold the previous row's
                                // data at this point.
                                SummarizeResistanceProfile(connection, previousRowsOrganism, lastProfileValue, lastField1, lastField2, lastProfileDescription, lastField1Description, lastField2Description, lastResistanceClasses, numMDR, numXDR, numPDR, numMissingLast, numNonsusceptibleLast, numResistantLast, numIsolatesLine, numPatientsLine, topColumn1, topColumn2, topColumn3, rowCountByOrganism, rowCountByColumn);

                                // The current row's MDR, XDR and PDR flags are counted below,
                                // in the new group.
                                numMDR = 0;
                                numXDR = 0;
                                numPDR = 0;

                                // Starts the new group; the current row's counts are passed by
                                // value.
                                InitializeResistanceProfileSummary(ref numIsolatesLine, ref numPatientsLine, ref rowCountByOrganism, ref rowCountByColumn, ref columnChecked, ref lastPatientId, ref lastResistanceProfile, ref lastProfileValue, ref lastField1, ref lastField2, ref lastProfileDescription, ref lastField1Description, ref lastField2Description, ref numResistantLast, ref numMissingLast, ref numClassesTestedLast, ref numNonsusceptibleLast, resistanceCount, missingCount, resistanceClassesTotalCount, resistanceClassesNonsusceptibleCount);
                            }

                            // A row counts as MDR only when its MDR column equals
                            // CommonFields.ResistanceProfiles.MDR, the same constant used as the
                            // column name.
                            if ((mdrValue ?? "") == (CommonFields.ResistanceProfiles.MDR ?? ""))
                                numMDR++;
                            // XDR also counts text that contains the possible-XDR resource text or
                            // equals the true-XDR text. A row adds at most 1, even if several
                            // tests match.
                            if ((xdrValue ?? "") == (CommonFields.ResistanceProfiles.XDR ?? "") || xdrValue.Contains(Resources.PossibleXdr) || (xdrValue ?? "") == (Resources.TrueXDR ?? ""))
                                numXDR++;
                            // PDR needs an exact match with the PDR text or the possible-PDR text.
                            if ((pdrValue ?? "") == (CommonFields.ResistanceProfiles.PDR ?? "") || (pdrValue ?? "") == (Resources.PossiblePdr ?? ""))
                                numPDR++;

                            // Runs on every organism change, including the first row unless its
                            // organism is empty. It also runs when grouping keeps several
                            // organisms in one group.
                            if ((organism ?? "") != (previousRowsOrganism ?? ""))
                            {
                                // Only the first matching totals row is read.
                                using (SQLiteCommand totalsCmd = new SQLiteCommand(string.Format("SELECT * FROM [{0}] WHERE [ORGANISMS] = @currentOrg", modAnalysisRoutines.s_profileOrgTotalsTableName), connection))
                                {
                                    totalsCmd.Parameters.AddWithValue("@currentOrg", organism);
                                    using (SQLiteDataReader totalsReader = totalsCmd.ExecuteReader())
                                    {
                                        if (totalsReader.Read())
                                        {
                                            // Stored in shared fields that
                                            // ResistanceProfileOrgTotals also reads. If no totals
                                            // row is found, they keep the previous organism's
                                            // values.
                                            modAnalysisRoutines.s_thisOrganismRecordCount = Convert.ToInt32(DatabaseHelper.NullSafeLong(totalsReader["NUMISOLATE"]));
                                            modAnalysisRoutines.s_thisOrganismPatientCount = Convert.ToInt32(DatabaseHelper.NullSafeLong(totalsReader["NUMPATIENT"]));

                                            // BacTrack copies the organism's totals row straight
                                            // into the summary table when the organism first
                                            // appears in the sorted rows.
                                            if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                                            {
                                                // The insert command is static. It is built on first
                                                // use with this connection and the summary field
                                                // list, then reused with its parameters reset, so it
                                                // stays bound to the connection it was first built
                                                // on.
                                                if (s_resistanceProfileSummaryInsertCmd == null)
                                                    s_resistanceProfileSummaryInsertCmd = SQLite_Database.CreateInsertCommand(connection, modAnalysisRoutines.ProfileSummaryTableName, modAnalysisRoutines.ProfileSummaryFields, ref s_resistanceProfileSummaryParameters);
                                                else
                                                    modAnalysisRoutines.ResetAllParameters(s_resistanceProfileSummaryInsertCmd);

                                                // Text, code and description fields are copied as
                                                // they are in the totals row; the two counts come
                                                // from the values just stored.
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@ORGANISMS", s_resistanceProfileSummaryParameters, totalsReader["ORGANISMS"]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.Profile, s_resistanceProfileSummaryParameters, totalsReader[CommonFields.ResistanceProfiles.Profile]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.ProfileLong, s_resistanceProfileSummaryParameters, totalsReader[CommonFields.ResistanceProfiles.ProfileLong]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.ResistanceClasses, s_resistanceProfileSummaryParameters, totalsReader[CommonFields.ResistanceProfiles.ResistanceClasses]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@CODE1", s_resistanceProfileSummaryParameters, totalsReader["CODE1"]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@CODE2", s_resistanceProfileSummaryParameters, totalsReader["CODE2"]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@DESCRIPT1", s_resistanceProfileSummaryParameters, totalsReader["DESCRIPT1"]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@DESCRIPT2", s_resistanceProfileSummaryParameters, totalsReader["DESCRIPT2"]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.MDR, s_resistanceProfileSummaryParameters, totalsReader[CommonFields.ResistanceProfiles.MDR]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.XDR, s_resistanceProfileSummaryParameters, totalsReader[CommonFields.ResistanceProfiles.XDR]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.PDR, s_resistanceProfileSummaryParameters, totalsReader[CommonFields.ResistanceProfiles.PDR]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.NumberOfClassesTested, s_resistanceProfileSummaryParameters, totalsReader[CommonFields.ResistanceProfiles.NumberOfClassesTested]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible, s_resistanceProfileSummaryParameters, totalsReader[CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@NUMISOLATE", s_resistanceProfileSummaryParameters, modAnalysisRoutines.s_thisOrganismRecordCount);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@PERC_ISOL", s_resistanceProfileSummaryParameters, totalsReader["PERC_ISOL"]);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@NUMPATIENT", s_resistanceProfileSummaryParameters, modAnalysisRoutines.s_thisOrganismPatientCount);
                                                modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@PERC_PAT", s_resistanceProfileSummaryParameters, totalsReader["PERC_PAT"]);
                                                // Copies all 201 columns, COLUMN0 to COLUMN200, so
                                                // the totals table must contain every one of them,
                                                // or the reader lookup throws.
                                                for (column = 0; column <= 200; column++)
                                                {
                                                    string colName = string.Format("COLUMN{0}", column);
                                                    string paramName = string.Concat("@", colName);

                                                    modAnalysisRoutines.AddParameterByName(s_resistanceProfileSummaryInsertCmd, paramName, s_resistanceProfileSummaryParameters, totalsReader[colName]);
                                                }

                                                s_resistanceProfileSummaryInsertCmd.ExecuteNonQuery();
                                            }
                                        }
                                    }
                                }
                            }
                            // Every row counts as one isolate of the current group.
                            numIsolatesLine++;
                            outputRow = false;

                            // A new patient means a change of patient ID or of either row field,
                            // or any blank patient ID. Because rows sort by patient last, a
                            // repeated ID inside a group is the same patient.
                            if ((tablePatientId ?? "") != (lastPatientId ?? "") || string.IsNullOrWhiteSpace(tablePatientId) || (tableField1CodeValue ?? "") != (lastField1 ?? "") || (tableField2CodeValue ?? "") != (lastField2 ?? ""))
                                outputRow = true;

                            if (outputRow)
                            {
                                // The switch reads Globals.Analysis.ProfileSummaryRowVariable1,
                                // not the shifted module variable. Settings 4 and 5 add no
                                // patients, and while numPatientsLine is 0 the top-column labels
                                // are blank.
                                switch (Globals.Analysis.ProfileSummaryRowVariable1)
                                {
                                    case 0:
                                    case 1:
                                    case 2:
                                    case 3:
                                        numPatientsLine += 1;
                                        break;
                                    case 4:
                                    case 5:
                                        break;
                                }
                                // Fresh flags so that each column can be counted once for this
                                // patient.
                                columnChecked = new bool[201];
                            }

                            // Isolate count per column, incremented for every row.
                            rowCountByColumn[howMany] += 1;
                            // Patient count per column. A new patient counts in this column at
                            // once; a repeat isolate counts only if the column was not yet counted
                            // for that patient. Example: one patient with two isolates in column 3
                            // and one in column 5 gives rowCountByColumn values of 2 and 1, and
                            // rowCountByOrganism values of 1 and 1.
                            if (outputRow || (columnChecked[howMany] == false && (tablePatientId ?? "") == (lastPatientId ?? "") && (tableField1CodeValue ?? "") == (lastField1 ?? "") && (tableField2CodeValue ?? "") == (lastField2 ?? "")))
                            {
                                rowCountByOrganism[howMany] += 1;
                                columnChecked[howMany] = true;
                            }

                            // Top columns are ranked only for text column variables whose field
                            // name does not contain the date type text. Otherwise topColumn1 to
                            // topColumn3 keep their current values.
                            if ((modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryColumnVariable].dbType ?? "") == (FieldTypes.Text ?? "") && Strings.InStr(modAnalysisRoutines.m1_AnalysisLabDataFields[modAnalysisRoutines.m1_AnalysisSummaryColumnVariable].dbName, FieldTypes.Date_, CompareMethod.Binary) == 0)
                            {
                                // Index 0 is left null. Entries 1 to 200 join the zero-padded
                                // count and the heading, so a text sort orders them by count;
                                // "0000012" sorts before "0000100".
                                string[] arrColumnTotals = new string[201];
                                int columnUpperBound = Information.UBound(arrColumnTotals, 1);
                                for (column = 1; column <= columnUpperBound; column++)
                                {
                                    // Format: [7 digits Count][Header Text]
                                    if (Globals.s_analysisOptions.ProfileSummaryByIsolate == false)
                                    {
                                        // Counts patients or isolates per column, following
                                        // ProfileSummaryByIsolate.
                                        arrColumnTotals[column] = rowCountByOrganism[column].ToString("0000000") + modAnalysisRoutines.m1_SummaryColumnHeadings[column];
                                    }
                                    else
                                    {
                                        arrColumnTotals[column] = rowCountByColumn[column].ToString("0000000") + modAnalysisRoutines.m1_SummaryColumnHeadings[column];
                                    }
                                }
                                arrColumnTotals = modDatabaseTools.SortOneBasedStringArray(arrColumnTotals);

                                topColumn1 = string.Empty;
                                topColumn2 = string.Empty;
                                topColumn3 = string.Empty;

                                // While the array is still 201 entries long, ranks 198 to 200 are
                                // examined. The guard keeps the start at 1 for shorter arrays.
                                lowestRank = Information.UBound(arrColumnTotals, 1) - 2;
                                highestRank = Information.UBound(arrColumnTotals, 1);
                                if (lowestRank < 1)
                                    lowestRank = 1;

                                // The three highest counts sit at the end of the sorted array
                                for (column = lowestRank; column <= highestRank; column++)
                                {
                                    // The count is read back from the first 7 characters and the
                                    // heading from the 8th character on.
                                    thisCount = (int)Math.Round(Conversion.Val(Strings.Left(arrColumnTotals[column], 7)));
                                    string columnText = Strings.Mid(arrColumnTotals[column], 8);
                                    string columnWithPercentage;

                                    // The percentage is counted isolates or patients over the
                                    // group's isolates or patients, whichever is counted. For example, 3 over 4 patients shows as 75%. With
                                    // no patients, the label is blank.
                                    if (numPatientsLine != 0)
                                        columnWithPercentage = columnText + " (" + ((double)thisCount / (Globals.s_analysisOptions.ProfileSummaryByIsolate ? numIsolatesLine : numPatientsLine)).ToString("P0") + ")";
                                    else
                                        columnWithPercentage = string.Empty;

                                    // Columns with a zero count are never named, so a group spread
                                    // over only one or two columns leaves the remaining top slots
                                    // empty.
                                    if (thisCount != 0)
                                    {
                                        // The last entry holds the largest count, followed by the
                                        // two before it.
                                        if (column == highestRank)
                                            topColumn1 = columnWithPercentage;
                                        else if (column == highestRank - 1)
                                            topColumn2 = columnWithPercentage;
                                        else if (column == highestRank - 2)
                                            topColumn3 = columnWithPercentage;
                                    }
                                }
                            }

                            // Remembers this row as the previous row for the next comparison.
                            // These values are what the next group break summarizes.
                            lastPatientId = tablePatientId;
                            lastResistanceProfile = profile;
                            lastResistanceProfileLongFormat = profileLongFormat;
                            lastResistanceClasses = resistanceClasses;
                            lastProfileValue = tableProfileValue;
                            lastProfileDescription = tableResistanceProfileLongFormat;
                            lastField1 = tableField1CodeValue;
                            lastField2 = tableField2CodeValue;
                            lastField1Description = tableField1Description;
                            lastField2Description = tableField2Description;
                            numResistantLast = resistanceCount;
                            numMissingLast = missingCount;
                            numNonsusceptibleLast = resistanceClassesNonsusceptibleCount;
                            // Set last, after all comparisons with the previous organism in this
                            // pass.
                            previousRowsOrganism = organism;

                            // Cancelling leaves the loop, but the group gathered so far is still
                            // summarized after it.
                            if (Globals.CancelAnalysis)
                                break;
                            cursorRow++;
                            // Progress is shown every 100 rows up to 900, then every 1000 rows:
                            // 100, 200, ..., 900, 1000, 2000.
                            if ((cursorRow < 1000 && cursorRow % 100 == 0) || (cursorRow >= 1000 && cursorRow % 1000 == 0))
                                modAnalysisRoutines.PrintAnalysisRunningTotals(true, cursorRow);
                        }
                    }
                }
                // Flushes the final group. It also runs when no rows were read, with
                // previousRowsOrganism still empty.
                SummarizeResistanceProfile(connection, previousRowsOrganism, lastProfileValue, lastField1, lastField2, lastProfileDescription, lastField1Description, lastField2Description, lastResistanceClasses, numMDR, numXDR, numPDR, numMissingLast, numNonsusceptibleLast, numResistantLast, numIsolatesLine, numPatientsLine, topColumn1, topColumn2, topColumn3, rowCountByOrganism, rowCountByColumn);

                // Undoes the row-variable shift from the start, under the same study condition.
                if (Globals.Analysis.Study != AnalysisStudyTypes.ResistanceProfiles)
                {
                    modAnalysisRoutines.m1_AnalysisSummaryRowVariable1 = oldRowVariable1;
                    modAnalysisRoutines.m1_AnalysisSummaryRowVariable2 = oldRowVariable2;
                    modAnalysisRoutines.m1_AnalysisSummaryRowVariable3 = oldRowVariable3;
                }
            }

            /// <summary>
            /// Writes one TOTAL row for the given organism from s_thisOrganismRecordCount and
            /// s_thisOrganismPatientCount, which ResistanceProfileSummary loads from the totals
            /// table, and from the global per-column arrays. Those values must belong to the same
            /// organism.
            /// </summary>
            public static void ResistanceProfileOrgTotals(SQLiteConnection connection, string previousRowsOrganism)
            {
                // The insert command is built on first use and reused by later calls.
                if (s_resistanceProfileOrgTotalsInsertCmd == null)
                    GenerateResisistanceProfileOrgTotalsInsertCommand(connection);

                modAnalysisRoutines.AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@ORGANISMS", s_resistanceProfileOrgTotalsParameters, previousRowsOrganism);
                // Profile and long profile both hold the literal TOTAL, which marks the row.
                modAnalysisRoutines.AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@" + CommonFields.ResistanceProfiles.Profile, s_resistanceProfileOrgTotalsParameters, "TOTAL");
                modAnalysisRoutines.AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@" + CommonFields.ResistanceProfiles.ProfileLong, s_resistanceProfileOrgTotalsParameters, "TOTAL");
                modAnalysisRoutines.AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@NUMISOLATE", s_resistanceProfileOrgTotalsParameters, modAnalysisRoutines.s_thisOrganismRecordCount);
                // Percentages are fixed at 100 because this row covers the whole organism.
                modAnalysisRoutines.AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@PERC_ISOL", s_resistanceProfileOrgTotalsParameters, 100);
                modAnalysisRoutines.AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@NUMPATIENT", s_resistanceProfileOrgTotalsParameters, modAnalysisRoutines.s_thisOrganismPatientCount);
                modAnalysisRoutines.AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, "@PERC_PAT", s_resistanceProfileOrgTotalsParameters, 100);
                // Columns 0 to 200 take patient or isolate counts from the global arrays,
                // following ProfileSummaryByIsolate as the top-column ranking does.
                for (int column = 0; column <= 200; column++)
                {
                    if (Globals.s_analysisOptions.ProfileSummaryByIsolate == false)
                        modAnalysisRoutines.AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, string.Format("@COLUMN{0}", column), s_resistanceProfileOrgTotalsParameters, Globals.s_numPatientsByColumn[column]);
                    else
                        modAnalysisRoutines.AddParameterByName(s_resistanceProfileOrgTotalsInsertCmd, string.Format("@COLUMN{0}", column), s_resistanceProfileOrgTotalsParameters, Globals.s_numIsolatesByColumn[column]);
                }

                s_resistanceProfileOrgTotalsInsertCmd.ExecuteNonQuery();
            }
        }
    }
}
