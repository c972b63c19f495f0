/*
 * Prepares and fills the resistance-profile output of an analysis run.
 * SetupProfileListingAndSummaryTables first picks the current profile. It then calls Setup to
 * build 1-based arrays of the profile's total and primary drugs and give each primary drug a
 * profile letter. Last, it creates the ProfileListing and ProfileOrgTotals tables in the session
 * SQLite file. ResistanceProfileListing is then called once per input record: it works out profile
 * codes, class lists and MDR/XDR/PDR values and inserts one row through a cached command, built on
 * first use from the table name and fields that setup saved. Dispose drops the cached insert
 * commands so that the next run builds them again, and the FindSpecies helpers look up an organism
 * row by one column of the organisms table.
 */
using System;
using System.Data.Common;
using System.Linq;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Data.SQLite;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;


namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        #region FindSpeciesHelpers
        // Each helper looks up the organism of the given row by one column of the
        // organisms table, writes the normalized code back into the row and
        // returns the lookup result.

        private static string FindSpeciesOrgType(ref cx_AnalysisOrganisms cx)
        {
            // Unlike the other helpers, this one passes the row's TypeString, not its Code, to the
            // lookup; only cx.i is read from cx. The value is copied to a local because
            // FindSpecies takes it by ref and may rewrite it, and the rewritten value is stored
            // back into the row after the call.
            var organismCode = Globals.s_analysisOrganisms[cx.i].TypeString;
            var lookupColumn = "ORGTYPE";
            string result = CodeLookup.FindSpecies(ref organismCode, ref lookupColumn, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[cx.i].TypeString = organismCode;
            return result;
        }

        /// <summary>
        /// Looks up the row's Code in the GROUP column, using the same copy, call and write-back
        /// pattern as FindSpeciesOrgType.
        /// </summary>
        private static string FindSpeciesGroup(ref cx_AnalysisOrganisms cx)
        {
            var organismCode = Globals.s_analysisOrganisms[cx.i].Code;
            var lookupColumn = "GROUP";
            string result = CodeLookup.FindSpecies(ref organismCode, ref lookupColumn, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[cx.i].Code = organismCode;
            return result;
        }

        /// <summary>
        /// Looks up the row's Code in the SUB_GROUP column; the normalized code replaces the row's
        /// Code even when the caller only uses the returned string.
        /// </summary>
        private static string FindSpeciesSubGroup(ref cx_AnalysisOrganisms cx)
        {
            var organismCode = Globals.s_analysisOrganisms[cx.i].Code;
            var lookupColumn = "SUB_GROUP";
            string result = CodeLookup.FindSpecies(ref organismCode, ref lookupColumn, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[cx.i].Code = organismCode;
            return result;
        }

        /// <summary>
        /// Looks up the row's Code in the SPECIES column, with the same write-back of the
        /// normalized code into the shared organisms array.
        /// </summary>
        private static string FindSpeciesSpecies(ref cx_AnalysisOrganisms cx)
        {
            var organismCode = Globals.s_analysisOrganisms[cx.i].Code;
            var lookupColumn = "SPECIES";
            string result = CodeLookup.FindSpecies(ref organismCode, ref lookupColumn, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[cx.i].Code = organismCode;
            return result;
        }

        /// <summary>
        /// Looks up the row's Code in the COMMON_COMMENSAL column, writing the normalized code back
        /// before returning the lookup result.
        /// </summary>
        private static string FindSpeciesCommonCommensal(ref cx_AnalysisOrganisms cx)
        {
            var organismCode = Globals.s_analysisOrganisms[cx.i].Code;
            var lookupColumn = "COMMON_COMMENSAL";
            string result = CodeLookup.FindSpecies(ref organismCode, ref lookupColumn, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[cx.i].Code = organismCode;
            return result;
        }

        /// <summary>
        /// Looks up the row's Code in the GENUS column; like every helper here, it reads and writes
        /// Globals.s_analysisOrganisms at index cx.i.
        /// </summary>
        private static string FindSpeciesGenus(ref cx_AnalysisOrganisms cx)
        {
            var organismCode = Globals.s_analysisOrganisms[cx.i].Code;
            var lookupColumn = "GENUS";
            string result = CodeLookup.FindSpecies(ref organismCode, ref lookupColumn, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[cx.i].Code = organismCode;
            return result;
        }
        #endregion FindSpeciesHelpers

        internal partial class ResistanceProfileRoutines
        {
            /// <summary>
            /// Insert command for the profile listing table; it is created lazily by the first
            /// ResistanceProfileListing call and reused for every later record until Dispose clears
            /// it.
            /// </summary>
            private static SQLiteCommand s_resistanceProfileListingInsertCmd;
            private static Dictionary<string, int> s_resistanceProfileListingParameters;

            // the summary and org-totals commands are declared in modAnalysisRoutines_ResistanceProfiles.cs


            public static void Dispose()
            {
                // Each command is disposed and set to null, and its parameter map is cleared, so
                // that the next listing or summary pass builds a new command against its current
                // connection and table; the null-conditional calls do nothing for commands that
                // were never created.
                s_resistanceProfileListingInsertCmd?.Dispose();
                s_resistanceProfileListingInsertCmd = null;
                s_resistanceProfileListingParameters = null;

                s_resistanceProfileSummaryInsertCmd?.Dispose();
                s_resistanceProfileSummaryInsertCmd = null;
                s_resistanceProfileSummaryParameters = null;

                s_resistanceProfileOrgTotalsInsertCmd?.Dispose();
                s_resistanceProfileOrgTotalsInsertCmd = null;
                s_resistanceProfileOrgTotalsParameters = null;
            }

            public static void SetupProfileListingAndSummaryTables()
            {

                // The cluster algorithm is copied from the cluster detection options before any
                // table is defined, so later analysis steps read the choice made for this run.
                modAnalysisRoutines.m1_AnalysisClusterAlgorithm = Globals.s_analysisClusterDetectionOptions.AnalysisMethod;

                // All four arrays hold 201 entries, indices 0 through 200, so per-column counters
                // can be addressed directly by summary column number.
                modAnalysisRoutines.m1_SummaryColumnHeadings = new string[200 + 1];   // VB Dim x(200) → indices 0..200

                Globals.s_numIsolatesByColumn = new int[200 + 1];
                Globals.s_numPatientsByColumn = new int[200 + 1];

                modAnalysisRoutines.s_patientColumnFlag = new bool[200 + 1];   // mirrors VB’s s_patientColumnFlag(200)


                //--------------------------------
                {
                    // Only the ResistanceProfiles and ClusterAlerts studies choose a profile here;
                    // for any other study s_currentProfileNumber keeps whatever value it already
                    // had when Setup reads it below.
                    if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles)
                    {
                        // Force 'current profile' selection if:
                        // a) User has not selected a profile for the profile-based analysis, or
                        // b) is running a cluster analysis and
                        //     - no profile has been selected for the purpose

                        if (Globals.Analysis.ProfileSelectionNumber == 0)
                        {
                            var t = "";
                            // A selection number of 0 means no profile was chosen, so GetPanel
                            // supplies the profile number and the current analysis organism
                            // through its ref arguments; the third ref argument is a throwaway
                            // local.
                            modDatabaseTools.GetPanel(ref Globals.s_currentProfileNumber, ref modAnalysisRoutines.m1_CurrentAnalysisOrg, ref t);
                        }
                        else
                            Globals.s_currentProfileNumber = Globals.Analysis.ProfileSelectionNumber;
                    }
                    else if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                    {
                        if (Globals.Analysis.ClusterAlertsProfileSelectionNumber == 0)
                        {
                            string z = "";
                            // Same fallback as above, but driven by the cluster-alerts selection
                            // number instead of the profile-analysis one.
                            modDatabaseTools.GetPanel(ref Globals.s_currentProfileNumber, ref modAnalysisRoutines.m1_CurrentAnalysisOrg, ref z);
                        }
                        else
                            Globals.s_currentProfileNumber = Globals.Analysis.ClusterAlertsProfileSelectionNumber;
                    }

                    // Setup must run after s_currentProfileNumber is settled, because it indexes
                    // the profile drug tables by that number.
                    Setup(ref modAnalysisRoutines.m1_ProfileDrugsTotalCurrent, ref modAnalysisRoutines.m1_ProfileDrugsPrimaryCurrent);

                    // ToArray stores copies, so later reassignment of the m1_ arrays does not
                    // change these global arrays.
                    Globals.s_profileDrugsUsedInDatabasePrimary = modAnalysisRoutines.m1_ProfileDrugsPrimaryCurrent.ToArray();
                    Globals.s_profileDrugsUsedInDatabaseTotal = modAnalysisRoutines.m1_ProfileDrugsTotalCurrent.ToArray();

                    string s;

                    // New program (Feb, 2025)
                    s = "ProfileListing";
                    // The base name is adjusted with the analysis-file and organism iteration
                    // numbers, which gives each iteration its own listing table name.
                    modAnalysisRoutines.ProfileListingTableName = modAnalysisRoutines.AdjustOutputRecordsetName(ref s, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);

                    int intNotUsed0 = 0;
                    int intNotUsed1 = 0;
                    string strNotUsed0 = "";
                    var dtNotUsed0 = DateTime.Parse("0001-01-01");
                    var dtNotUsed1 = DateTime.Parse("0001-01-01");
                    // DefineOutputDataFields fills m1_OutputFileFields (and related arrays) for
                    // the listing table, using the current profile drugs as the antibiotic
                    // columns.
                    modReports.DefineOutputDataFields(ref modAnalysisRoutines.ProfileListingTableName, ref modAnalysisRoutines.m1_AnalysisLabDataFields, ref modAnalysisRoutines.m1_OutputFileFields, ref modAnalysisRoutines.m1_OutputFileFieldsOtherInfo, ref modAnalysisRoutines.m1_SummaryColumnHeadings, ref intNotUsed0, ref modAnalysisRoutines.m1_ProfileDrugsTotalCurrent, ref intNotUsed1, ref strNotUsed0, ref dtNotUsed0, ref dtNotUsed1, true);
                    // The table is created in the session SQLite database at TemporaryFilesPath
                    // plus the session file name.
                    SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, modAnalysisRoutines.ProfileListingTableName, modAnalysisRoutines.m1_OutputFileFields);
                    // The listing field list is saved now, with the row index field removed,
                    // because the org-totals definition below overwrites m1_OutputFileFields;
                    // ResistanceProfileListing builds its insert command from this saved list.
                    modAnalysisRoutines.ProfileListingFields = modAnalysisRoutines.RemoveRowIndexField(modAnalysisRoutines.m1_OutputFileFields);

                    // ---------
                    // Org totals detail export
                    // (May, 2025)
                    s = "ProfileOrgTotals";
                    // The org-totals table name is adjusted with the same iteration numbers as the
                    // listing table.
                    modAnalysisRoutines.s_profileOrgTotalsTableName = modAnalysisRoutines.AdjustOutputRecordsetName(ref s, ref modAnalysisRoutines.m1_AnalysisFileIterationNumber, ref modAnalysisRoutines.m1_OrganismIterationNumber);

                    int intNotUsed10 = 0;
                    int intNotUsed11 = 0;
                    string strNotUsed10 = "";
                    var dtNotUsed10 = DateTime.Parse("0001-01-01");
                    var dtNotUsed11 = DateTime.Parse("0001-01-01");
                    // This call reuses and overwrites the shared output field arrays, so
                    // m1_OutputFileFields describes the org-totals table once it returns.
                    modReports.DefineOutputDataFields(ref modAnalysisRoutines.s_profileOrgTotalsTableName, ref modAnalysisRoutines.m1_AnalysisLabDataFields, ref modAnalysisRoutines.m1_OutputFileFields, ref modAnalysisRoutines.m1_OutputFileFieldsOtherInfo, ref modAnalysisRoutines.m1_SummaryColumnHeadings, ref intNotUsed10, ref modAnalysisRoutines.m1_ProfileDrugsTotalCurrent, ref intNotUsed11, ref strNotUsed10, ref dtNotUsed10, ref dtNotUsed11, true);
                    // Unlike the listing table, no field list is kept here; the org-totals table's
                    // fields remain only in m1_OutputFileFields.
                    SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, modAnalysisRoutines.s_profileOrgTotalsTableName, modAnalysisRoutines.m1_OutputFileFields);
                    // ---
                }
            }
            /// <summary>
            /// Builds the 1-based total and primary drug arrays for s_currentProfileNumber, in
            /// which index 0 is unused, and then assigns a DrugProfileLetter to each primary drug.
            /// Primary drugs are always the leading entries of the total array, so both letter
            /// passes index the total array with positions from the primary array.
            /// </summary>
            public static void Setup(ref int[] TheProfileDrugsTotalCurrent, ref int[] TheProfileDrugsPrimaryCurrent)
            {
                int ii, jj;
                bool mm;
                bool nn;
                int SortedCodes;
                bool flagPrimary;
                int rr, ss;
                string letters;
                int i1;

                // Without combined test methods, every profile drug is copied as is; the first
                // s_numProfileDrugsPrimary entries of the profile are its primary drugs.
                if (!Globals.s_analysisOptions.CombineTestMethods)
                {
                    // Arrays are sized count + 1 so that drugs sit at indices 1..count; a profile
                    // with 0 drugs gets single-element arrays and both loops are skipped.
                    TheProfileDrugsTotalCurrent = new int[Globals.s_numProfileDrugsTotal[Globals.s_currentProfileNumber] + 1];
                    TheProfileDrugsPrimaryCurrent = new int[Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber] + 1];

                    int limit = Globals.s_numProfileDrugsTotal[Globals.s_currentProfileNumber];
                    for (ii = 1; ii <= limit; ii++)
                    {
                        TheProfileDrugsTotalCurrent[ii] = Globals.s_profileDrugs[Globals.s_currentProfileNumber, ii];

                        if (ii <= Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber])
                            TheProfileDrugsPrimaryCurrent[ii] = Globals.s_profileDrugs[Globals.s_currentProfileNumber, ii];
                    }
                }
                else
                {
                    {
                        // With combined test methods, both arrays start empty (index 0 only) and
                        // grow by one element for each drug whose DrugCode was not yet seen, so
                        // test-method variants of one drug count once.
                        TheProfileDrugsTotalCurrent = new int[1];
                        TheProfileDrugsPrimaryCurrent = new int[1];

                        int limit = Globals.s_numProfileDrugsTotal[Globals.s_currentProfileNumber];

                        for (ii = 1; ii <= limit; ii++)
                        {
                            mm = false;
                            int ubTotal = Information.UBound(TheProfileDrugsTotalCurrent, 1);
                            // On the first drug ubTotal is 0, so this loop does not run and the
                            // drug is always added.
                            for (jj = 1; jj <= ubTotal; jj++)
                            {
                                // The candidate's DrugCode is compared with the code of each entry
                                // already stored, and the stored entries are the lab-drug indices
                                // chosen below.
                                if ((s_analysisLabDrugs[Globals.s_profileDrugs[Globals.s_currentProfileNumber, ii]].DrugCode ?? "") == (s_analysisLabDrugs[TheProfileDrugsTotalCurrent[jj]].DrugCode ?? ""))
                                {
                                    mm = true;
                                    break;
                                }
                            }

                            if (!mm)
                            {
                                Array.Resize(ref TheProfileDrugsTotalCurrent, Information.UBound(TheProfileDrugsTotalCurrent, 1) + 1 + 1);

                                SortedCodes = 0;
                                int ubLabDrugs = Information.UBound(s_analysisLabDrugs, 1);
                                for (jj = 1; jj <= ubLabDrugs; jj++)
                                {
                                    // The drug number is zero-padded to four digits and followed
                                    // by "^", so drug 7 searches for "0007^" in each lab drug's
                                    // ProxyDrugNumbers; the first lab drug that contains it is
                                    // stored.
                                    if (Strings.InStr(s_analysisLabDrugs[jj].ProxyDrugNumbers, Strings.Right("0000" + Globals.s_profileDrugs[Globals.s_currentProfileNumber, ii].ToString(), 4) + "^") > 0)
                                    {
                                        SortedCodes = jj;
                                        break;
                                    }
                                }

                                // When no lab drug lists the number, SortedCodes stays 0 and index
                                // 0 is stored.
                                TheProfileDrugsTotalCurrent[Information.UBound(TheProfileDrugsTotalCurrent, 1)] = SortedCodes;
                                // A new drug is also appended to the primary array only while ii
                                // is still within the primary count, so the primary entries stay
                                // in step with the first entries of the total array.
                                if (ii <= Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber])
                                {
                                    Array.Resize(ref TheProfileDrugsPrimaryCurrent, Information.UBound(TheProfileDrugsPrimaryCurrent, 1) + 1 + 1);
                                    TheProfileDrugsPrimaryCurrent[Information.UBound(TheProfileDrugsPrimaryCurrent, 1)] = SortedCodes;
                                }
                            }
                        }
                    }
                }


                // First letter pass: each primary drug takes the first character of its DrugName
                // unless an earlier primary drug already holds that letter, in which case its
                // letter is cleared for the second pass.
                int refResizes = Information.UBound(TheProfileDrugsPrimaryCurrent, 1);

                for (ii = 1; ii <= refResizes; ii++)
                {
                    rr = TheProfileDrugsTotalCurrent[ii];
                    // cur is a ref to the array element, so setting cur.DrugProfileLetter changes
                    // s_analysisLabDrugs directly; the matching Globals.s_labDrugs entry is
                    // updated separately.
                    ref var cur = ref s_analysisLabDrugs[rr];
                    letters = Strings.Left(cur.DrugName, 1);

                    nn = false;
                    int decUb = ii - 1;
                    // Only drugs before ii are checked, so the first drug with a given initial
                    // keeps it. For example, with Ampicillin before Amikacin, Ampicillin keeps "A"
                    // and Amikacin gets an empty letter.
                    for (jj = 1; jj <= decUb; jj++)
                    {
                        if ((letters ?? "") == (s_analysisLabDrugs[TheProfileDrugsTotalCurrent[jj]].DrugProfileLetter ?? ""))
                        {
                            nn = true;
                            break;
                        }
                    }

                    if (!nn)
                    {
                        cur.DrugProfileLetter = letters;
                        Globals.s_labDrugs[TheProfileDrugsTotalCurrent[ii]].DrugProfileLetter = letters;
                    }
                    else
                    {
                        cur.DrugProfileLetter = string.Empty;
                        Globals.s_labDrugs[TheProfileDrugsTotalCurrent[ii]].DrugProfileLetter = string.Empty;
                    }
                }

                // Second letter pass: every primary drug left without a letter searches its name
                // from the second character for a letter that no other primary drug holds.
                i1 = Information.UBound(TheProfileDrugsPrimaryCurrent, 1);
                for (ii = 1; ii <= i1; ii++)
                {
                    rr = TheProfileDrugsTotalCurrent[ii];
                    ref var cur = ref s_analysisLabDrugs[rr];
                    if (string.IsNullOrEmpty(cur.DrugProfileLetter))
                    {
                        {
                            letters = string.Empty;
                            nn = false;
                            string drugName = cur.DrugName;
                            int len = Strings.Len(drugName);

                            // Each character is uppercased before testing. For Amikacin, with "A"
                            // taken, the loop passes over "m"? No: "m" is the first character
                            // tested and becomes "M", which is used if no other primary drug holds
                            // "M"; otherwise k, c and so on are tried.
                            for (ss = 2; ss <= len; ss++)
                            {
                                letters = String_Ext.NullSafeUpperInvariant(Strings.Mid(drugName, ss, 1));
                                bool breakOuter = false;

                                switch (letters ?? "")
                                {
                                    // Reaching "(" ends the search with nn still false, so the
                                    // fallback below is used.
                                    case "(":
                                        {
                                            // No profile letter using the 'first unused letter'
                                            breakOuter = true;
                                            break;
                                        }

                                    // Spaces, slashes and vowels are never chosen as profile
                                    // letters; the loop continues with the next character.
                                    case " ":
                                    case "/":
                                    case "A":
                                    case "E":
                                    case "I":
                                    case "O":
                                    case "U":
                                        {
                                            break;
                                        }

                                    default:
                                        {
                                            flagPrimary = false;
                                            int primaryUb = Information.UBound(TheProfileDrugsPrimaryCurrent, 1);
                                            // All primary drugs except the current one are
                                            // checked, including later drugs that already hold a
                                            // letter from the first pass and earlier drugs that
                                            // took one in this pass.
                                            for (jj = 1; jj <= primaryUb; jj++)
                                            {
                                                if ((letters ?? "") == (s_analysisLabDrugs[TheProfileDrugsTotalCurrent[jj]].DrugProfileLetter ?? "") && ii != jj)
                                                {
                                                    flagPrimary = true;
                                                    break;
                                                }
                                            }

                                            if (!flagPrimary)
                                            {
                                                nn = true;
                                                breakOuter = true;
                                            }

                                            break;
                                        }
                                }

                                if (breakOuter)
                                    break;
                            }
                        }

                        // If no usable letter was found, the drug falls back to the first
                        // character of its name, even though another drug already holds that
                        // letter.
                        if (nn)
                        {
                            cur.DrugProfileLetter = letters;
                        }
                        else
                        {
                            cur.DrugProfileLetter = Strings.Left(cur.DrugName, 1);
                        }

                        // The chosen letter is mirrored into Globals.s_labDrugs so that both drug
                        // tables agree.
                        Globals.s_labDrugs[TheProfileDrugsTotalCurrent[ii]].DrugProfileLetter = cur.DrugProfileLetter;
                    }
                }
            }

            /// <summary>
            /// Resets the per-profile counters and the "previous" key strings for a new summary
            /// group. Counters become 0, strings empty and the three column arrays new 201-element
            /// arrays, while the previous class and drug counts are set equal to the current ones
            /// passed in.
            /// </summary>
            public static void InitializeResistanceProfileSummary(ref int l_NIsolatesByProfileByOrganism, ref int l_NPatientsByProfileByOrganism, ref int[] l_NumPatientsByProfileByColumn, ref int[] l_NumIsolatesByProfileByColumn, ref bool[] l_PatientColumnFlag, ref string l_PreviousPatientID, ref string l_PreviousProfile, ref string l_PreviousCode1, ref string l_PreviousCode2, ref string l_PreviousCode3, ref string l_PreviousDescription1, ref string l_PreviousDescription2, ref string l_PreviousDescription3, ref int l_PreviousNumResistant, ref int l_PreviousNumMissing, ref int l_PreviousNumClassesTested, ref int l_PreviousNumClassesNonsusceptible, int l_CurrentNumResistant, int l_CurrentNumMissing, int l_CurrentNumClassesTested, int l_CurrentNumClassesNonsusceptible)
            {
                l_NIsolatesByProfileByOrganism = 0;
                l_NPatientsByProfileByOrganism = 0;
                l_NumPatientsByProfileByColumn = new int[200 + 1];
                l_PatientColumnFlag = new bool[200 + 1];
                l_NumIsolatesByProfileByColumn = new int[200 + 1];
                l_PreviousPatientID = string.Empty;
                l_PreviousProfile = string.Empty;
                l_PreviousCode1 = string.Empty;
                l_PreviousCode2 = string.Empty;
                l_PreviousCode3 = string.Empty;
                l_PreviousDescription1 = string.Empty;
                l_PreviousDescription2 = string.Empty;
                l_PreviousDescription3 = string.Empty;
                l_PreviousNumResistant = l_CurrentNumResistant;
                l_PreviousNumMissing = l_CurrentNumMissing;
                l_PreviousNumClassesTested = l_CurrentNumClassesTested;
                l_PreviousNumClassesNonsusceptible = l_CurrentNumClassesNonsusceptible;
                return;
            }


            // Builds the resistance profile, the long profile, the tested and nonsusceptible
            // classes and the MDR/XDR/PDR classification of the current record, updates the
            // record counters and writes the record to the profile listing table.
            public static void ResistanceProfileListing(SQLiteConnection connection, SQLiteDataReader inputReader, bool newPatient, Organism currentRecordOrg)
            {
                // Counts and class lists are built from primary drug positions only; the remaining
                // total drugs are written as columns but do not change the counts.
                int CountResistant, i, CountUntested, drugNumberAsDrug, CountClassesTested, CountClassesNonsusceptible;

                var mdr = string.Empty;
                var xdr = string.Empty;
                var pdr = string.Empty;
                var profileStudy = string.Empty;
                var profileStudyLong = string.Empty;
                var s_shortProfileCode = string.Empty;
                var testedClassesString = string.Empty;

                CountResistant = 0;
                CountUntested = 0;
                CountClassesTested = 0;
                CountClassesNonsusceptible = 0;
                // The class arrays are 1-based and are sized to the primary array length, so there
                // is room for at most one distinct class per primary drug.
                var profileClasses = new string[m1_ProfileDrugsPrimaryCurrent.Length];
                var resistantClasses = new string[m1_ProfileDrugsPrimaryCurrent.Length];

                // reading labData
                {
                    int drugs = m1_ProfileDrugsTotalCurrent.Length - 1;
                    for (i = 1; i <= drugs; i++)
                    {
                        drugNumberAsDrug = m1_ProfileDrugsTotalCurrent[i];
                        var cur = Globals.s_analysisCurrentLabDrugs[drugNumberAsDrug];

                        // Only the first m1_ProfileDrugsPrimaryCurrent.Length - 1 positions are
                        // primary; later positions are skipped here.
                        if (i <= m1_ProfileDrugsPrimaryCurrent.Length - 1)
                        {
                            // Expert interpretations replace raw ones when the
                            // UseExpertInterpretations option is set.
                            var testResult = !Globals.s_analysisOptions.UseExpertInterpretations
                                ? cur.TestInterpretationRaw
                                : cur.TestInterpretationExpert;

                            switch (testResult ?? "")
                            {
                                // An empty, "?" or "-" result is not counted as tested, but it
                                // still goes to GetProfileString below, which may count it as
                                // untested.
                                case "":
                                case "?":
                                case "-":
                                    {
                                        break;
                                    }

                                default:
                                    {
                                        var _class = s_analysisLabDrugs[drugNumberAsDrug].DrugProfileClass;
                                        // testedClassesString holds "^class" markers, so each
                                        // class is counted and stored once per record. The check
                                        // uses the untranslated class name, even when a translated
                                        // name is stored.
                                        if (Strings.InStr(testedClassesString, "^" + _class) == 0)
                                        {
                                            CountClassesTested++;
                                            // BacTrack keeps the class name as stored; every other
                                            // study stores the name returned by
                                            // DynamicTranslator.Antibiotic.
                                            if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                                                profileClasses[CountClassesTested] = _class;
                                            else
                                                profileClasses[CountClassesTested] = DynamicTranslator.Antibiotic(_class);
                                            testedClassesString += $"^{_class}";
                                        }

                                        break;
                                    }
                            }


                            // GetProfileString adds this drug's short and long profile codes and
                            // updates CountResistant and CountUntested by ref; a non-empty
                            // ProfileClass marks a class for the nonsusceptible list.
                            var profileString = GetProfileString(drugNumberAsDrug, testResult, ref CountResistant, ref CountUntested);
                            s_shortProfileCode += profileString.ShortProfileCode;
                            profileStudyLong += profileString.LongProfileCode + " ";
                            // profileStudy holds "^class" markers during the loop and is only
                            // turned into the readable list after the loop.
                            if (!string.IsNullOrEmpty(profileString.ProfileClass) 
                                && Strings.InStr(profileStudy, "^" + profileString.ProfileClass) == 0)
                            {
                                CountClassesNonsusceptible++;
                                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                                    resistantClasses[CountClassesNonsusceptible] = profileString.ProfileClass;
                                else
                                    resistantClasses[CountClassesNonsusceptible] = DynamicTranslator.Antibiotic(profileString.ProfileClass);

                                profileStudy += $"^{profileString.ProfileClass}";
                            }
                        }
                    }
                }

                // The trailing space left after the last long code is trimmed.
                profileStudyLong = profileStudyLong.Trim();

                if (CountClassesTested > 0)
                {
                    // The array is trimmed to count + 1, so the sorted, joined list holds only the
                    // filled entries. For example, "Penicillins" and "Aminoglycosides" would be
                    // sorted by SortOneBasedStringArray and joined with ", ".
                    Array.Resize(ref profileClasses, CountClassesTested + 1);
                    profileClasses = modDatabaseTools.SortOneBasedStringArray(profileClasses);
                    testedClassesString = string.Empty;
                    int ub = Information.UBound(profileClasses, 1);
                    for (i = 1; i <= ub; i++)
                    {
                        testedClassesString += profileClasses[i];
                        if (i != Information.UBound(profileClasses, 1))
                            testedClassesString += ", ";
                    }
                }

                // profileStudy changes from its "^" marker form to a sorted, comma-separated list
                // of nonsusceptible classes; with no such class it stays empty.
                if (CountClassesNonsusceptible > 0)
                {
                    Array.Resize(ref resistantClasses, CountClassesNonsusceptible + 1);
                    resistantClasses = modDatabaseTools.SortOneBasedStringArray(resistantClasses);

                    profileStudy = string.Empty;
                    int ub = Information.UBound(resistantClasses, 1);
                    for (i = 1; i <= ub; i++)
                    {
                        profileStudy += resistantClasses[i];
                        if (i != Information.UBound(resistantClasses, 1))
                            profileStudy += ", ";
                    }
                }

                // MDR, XDR and PDR are worked out for the record's organism before the omission
                // check, so they are computed even for records that are then skipped.
                ResistanceProfileRoutines.MDR_XDR_PDR.MdrXdrPdrECDC(currentRecordOrg, ref mdr, ref xdr, ref pdr);

                // When the omit option is set and CountUntested reaches ProfilesOmitNumMissingAbx
                // (for example 2 missing against a limit of 2), the record is neither counted nor
                // inserted.
                if (Globals.s_analysisOptions.ProfilesOmitWithMissingAbx && CountUntested >= Globals.s_analysisOptions.ProfilesOmitNumMissingAbx)
                    return;

                // Only records that pass the omission check count toward the organism's record and
                // patient totals; the caller decides whether a record starts a new patient.
                modAnalysisRoutines.s_thisOrganismRecordCount++;

                if (newPatient)
                    modAnalysisRoutines.s_thisOrganismPatientCount++;

                // Insert of the current record into the profile listing table with
                // bound parameters:
                //   INSERT INTO [<tablename>] (field1, ..., fieldN)
                //   VALUES (@field1, ..., @fieldN)
                if (s_resistanceProfileListingInsertCmd == null)
                {
                    // The command is built once, from the listing table name and field list saved
                    // by SetupProfileListingAndSummaryTables, so that setup must run first; later
                    // records reuse the command and only change its parameter values.
                    s_resistanceProfileListingInsertCmd = SQLite_Database.CreateInsertCommand(connection, ProfileListingTableName, ProfileListingFields, ref s_resistanceProfileListingParameters);
                }

                // Lab data fields without antibiotics.
                int ubNoAbx = Globals.s_numLabDataFieldsWithoutAbx;
                // Reader columns 1 through s_numLabDataFieldsWithoutAbx are matched to parameters
                // by their column names; column 0 is not copied.
                for (int k = 1; k <= ubNoAbx; k++)
                {
                    var rawName = inputReader.GetName(k);
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{rawName}", s_resistanceProfileListingParameters, inputReader[k]);
                }

                // Hospital day is written only when the summary column variable is the admission
                // date field.
                if ((Globals.s_labDataFields[m1_AnalysisSummaryColumnVariable].dbName ?? "") == (CommonFields.Location.DateOfAdmission ?? ""))
                {
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.Specimen.HospitalDay}", s_resistanceProfileListingParameters, inputReader[ CommonFields.Specimen.HospitalDay]);
                }

                // Per-antibiotic results. Depending on the analysis options these are
                // TestInterpretationExpert, TestInterpretationRaw or TestResultString.
                {
                    // Every total profile drug is considered, primary or not, but only drugs whose
                    // full code has a parameter in the insert command are written.
                    int ubProfile = m1_ProfileDrugsTotalCurrent.Length - 1;
                    for (i = 1; i <= ubProfile; i++)
                    {

                        CurrentDrug currentProfileDrugsTotal = Globals.s_analysisCurrentLabDrugs[m1_ProfileDrugsTotalCurrent[i]];

                        string colName = $"@{Globals.s_labDrugs[currentProfileDrugsTotal.DrugNumber].DrugCodeComplete}";
                        // Skip drugs that have no column in the output table.
                        if (!s_resistanceProfileListingParameters.ContainsKey(colName))
                        {
                            continue;
                        }

                        // With combined methods, the column gets the expert or the raw
                        // interpretation, depending on the UseExpertInterpretations option.
                        if (Globals.s_analysisOptions.CombineTestMethods)
                        {
                            if (Globals.s_analysisOptions.UseExpertInterpretations)
                                AddParameterByName(s_resistanceProfileListingInsertCmd, colName, s_resistanceProfileListingParameters, currentProfileDrugsTotal.TestInterpretationExpert);
                            else
                                AddParameterByName(s_resistanceProfileListingInsertCmd, colName, s_resistanceProfileListingParameters, currentProfileDrugsTotal.TestInterpretationRaw);
                        }
                        else
                        {
                            // The expert interpretation is set first; each branch below then sets
                            // the same column again.
                            AddParameterByName(s_resistanceProfileListingInsertCmd, colName, s_resistanceProfileListingParameters, currentProfileDrugsTotal.TestInterpretationExpert);

                            if (Globals.s_analysisOptions.UseExpertInterpretations)
                            {
                                // Interpretation category codes, including their "?" variants,
                                // keep the expert interpretation; any other result string is
                                // written as is unless LineListTestInterpretations asks for
                                // interpretations.
                                switch (currentProfileDrugsTotal.TestResultString ?? "")
                                {
                                    case "NS":
                                    case "R?":
                                    case "S?":
                                    case "I?":
                                    case "NS?":
                                    case "SDD":
                                    case "SDD?":
                                    case "?":
                                    case "I":
                                    case "R":
                                    case "S":
                                        {
                                            AddParameterByName(s_resistanceProfileListingInsertCmd, colName, s_resistanceProfileListingParameters, currentProfileDrugsTotal.TestInterpretationExpert);
                                            break;
                                        }

                                    default:
                                        {
                                            if (!Globals.s_analysisOptions.LineListTestInterpretations)
                                                AddParameterByName(s_resistanceProfileListingInsertCmd, colName, s_resistanceProfileListingParameters, currentProfileDrugsTotal.TestResultString);
                                            else
                                                AddParameterByName(s_resistanceProfileListingInsertCmd, colName, s_resistanceProfileListingParameters, currentProfileDrugsTotal.TestInterpretationExpert);
                                            break;
                                        }
                                }
                            }
                            else
                            {
                                // Without expert interpretations, the test result string is
                                // written for this column.
                                AddParameterByName(s_resistanceProfileListingInsertCmd, colName, s_resistanceProfileListingParameters, currentProfileDrugsTotal.TestResultString);
                            }
                        }
                    }
                }

                // Derived classification fields.
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberResistant}", s_resistanceProfileListingParameters, CountResistant);
                // These counts and strings come from the class loop above; ResistanceClasses gets
                // the sorted, comma-separated list of nonsusceptible classes.
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberMissing}", s_resistanceProfileListingParameters, CountUntested);
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberOfClassesTested}", s_resistanceProfileListingParameters, CountClassesTested);
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible}", s_resistanceProfileListingParameters, CountClassesNonsusceptible);
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.Profile}", s_resistanceProfileListingParameters, s_shortProfileCode);
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.ProfileLong}", s_resistanceProfileListingParameters, profileStudyLong);
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.MDR}", s_resistanceProfileListingParameters, mdr);
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.XDR}", s_resistanceProfileListingParameters, xdr);
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.PDR}", s_resistanceProfileListingParameters, pdr);
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.ResistanceClasses}", s_resistanceProfileListingParameters, profileStudy);
                // The macro name parameter is looked up under the upper-case form of the field
                // name.
                AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.AnalysisOutput.MacroName.ToUpperInvariant()}", s_resistanceProfileListingParameters, Globals.Analysis.MacroName);

                // Execute.
                s_resistanceProfileListingInsertCmd.ExecuteNonQuery();

                // PrintAnalysisRunningTotals
                if (modAnalysisRoutines.s_thisOrganismRecordCount < 1000L && modAnalysisRoutines.s_thisOrganismRecordCount % 100L == 0L || modAnalysisRoutines.s_thisOrganismRecordCount >= 1000L && modAnalysisRoutines.s_thisOrganismRecordCount % 1000L == 0L)
                {
                    // Running totals are printed every 100 records below 1000 and every 1000
                    // records from 1000 upward. For example, 300 and 2000 print, while 1500 does
                    // not.
                    modAnalysisRoutines.PrintAnalysisRunningTotals(true, modAnalysisRoutines.s_thisOrganismRecordCount, modAnalysisRoutines.m1_CurrentAnalysisOrg.Name);
                }
            }
        }
    }
} // namespace CALNEVIO
