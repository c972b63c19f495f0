/*
 * Builds the resistance-profile listing for an analysis. It picks the profile drug panel and, when
 * test methods are combined, replaces drugs with their proxy drugs. It gives each primary drug a
 * one-letter code and creates the listing and organism-totals tables in the session SQLite
 * database. ResistanceProfileListing then runs once per input record: it reads that record's drug
 * results from shared Globals arrays, counts classes tested and nonsusceptible, and inserts one
 * row through an insert command cached in a static field. SetupProfileListingAndSummaryTables must
 * run first, because it fills the m1_ProfileDrugs arrays and the table and field names the
 * per-record routine reads. InitializeResistanceProfileSummary resets per-organism counters,
 * Dispose drops the cached commands so they are rebuilt, and the small lookup helpers pass an
 * organism's type or code through CodeLookup.FindSpecies and keep the value it hands back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data.SQLite;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        // Lookup for TypeString attribute - ORGTYPE
        private static string LookupOrganismType(ref di item)
        {
            // The value is copied into a local because FindSpecies takes it by ref; only item.i is
            // read from the item.
            string argthissp = Globals.s_analysisOrganisms[item.i].TypeString;
            string argtable = "ORGTYPE";
            string prt = TorroTec.CodeLookup.FindSpecies(ref argthissp, ref argtable, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            // FindSpecies may change the value passed by ref, so it is written back into the
            // shared organism entry before the lookup result is returned.
            Globals.s_analysisOrganisms[item.i].TypeString = argthissp;
            return prt;
        }

        // Lookup for Code attribute - GROUP
        private static string LookupGroup(ref di item)
        {
            string argthissp = Globals.s_analysisOrganisms[item.i].Code;
            string argtable = "GROUP";
            // Same pattern as LookupOrganismType, but on the organism's Code with the GROUP table.
            string prt = TorroTec.CodeLookup.FindSpecies(ref argthissp, ref argtable, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[item.i].Code = argthissp;
            return prt;
        }

        // Lookup for Code attribute - SUB_GROUP
        private static string LookupSubGroup(ref di item)
        {
            string argthissp = Globals.s_analysisOrganisms[item.i].Code;
            string argtable = "SUB_GROUP";
            // Same pattern on Code, with the SUB_GROUP table; the possibly changed code is stored
            // back before returning.
            string prt = TorroTec.CodeLookup.FindSpecies(ref argthissp, ref argtable, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[item.i].Code = argthissp;
            return prt;
        }

        // Lookup for Code attribute - SPECIES
        private static string LookupSpecies(ref di item)
        {
            string argthissp = Globals.s_analysisOrganisms[item.i].Code;
            string argtable = "SPECIES";
            // Same pattern on Code, with the SPECIES table.
            string prt = TorroTec.CodeLookup.FindSpecies(ref argthissp, ref argtable, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[item.i].Code = argthissp;
            return prt;
        }

        // Lookup for Code attribute - COMMON_COMMENSAL
        private static string LookupCommonCommensal(ref di item)
        {
            string argthissp = Globals.s_analysisOrganisms[item.i].Code;
            string argtable = "COMMON_COMMENSAL";
            // Same pattern on Code, with the COMMON_COMMENSAL table.
            string prt = TorroTec.CodeLookup.FindSpecies(ref argthissp, ref argtable, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[item.i].Code = argthissp;
            return prt;
        }

        // Lookup for Code attribute - GENUS
        private static string LookupGenus(ref di item)
        {
            string argthissp = Globals.s_analysisOrganisms[item.i].Code;
            string argtable = "GENUS";
            // Same pattern on Code, with the GENUS table.
            string prt = TorroTec.CodeLookup.FindSpecies(ref argthissp, ref argtable, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            Globals.s_analysisOrganisms[item.i].Code = argthissp;
            return prt;
        }

        internal partial class ResistanceProfileRoutines
        {
            /// <summary>
            /// Insert command for the listing table. The first ResistanceProfileListing call builds
            /// it and every later record reuses it, so it stays bound to the connection and table
            /// name it was built with until Dispose clears it.
            /// </summary>
            private static SQLiteCommand s_resistanceProfileListingInsertCmd = null;
            private static Dictionary<string, int> s_resistanceProfileListingParameters = null;

            /// <summary>
            /// Cached insert command and parameter map for the summary table, paired like the
            /// listing ones and released by Dispose.
            /// </summary>
            private static SQLiteCommand s_resistanceProfileSummaryInsertCmd = null;
            private static Dictionary<string, int> s_resistanceProfileSummaryParameters = null;

            /// <summary>
            /// Cached insert command and parameter map for the organism-totals table, also released
            /// by Dispose.
            /// </summary>
            private static SQLiteCommand s_resistanceProfileOrgTotalsInsertCmd = null;
            private static Dictionary<string, int> s_resistanceProfileOrgTotalsParameters = null;

            public static void Dispose()
            {
                // Disposing and nulling each command makes the next ?? in ResistanceProfileListing
                // build a fresh one, which is needed whenever the output table name or connection
                // changes. The parameter map is cleared with it because it describes that
                // command's columns.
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


            /********************
             * ProfileListing   *
             * ProfileSummary   *
             * ProfileOrgTotals *
             ********************/
            public static void SetupProfileListingAndSummaryTables()
            {
                // Captures the cluster detection method chosen in the options at the time the
                // tables are set up.
                m1_AnalysisClusterAlgorithm = Globals.s_analysisClusterDetectionOptions.AnalysisMethod;

                // 1) Initialize resistance profile variables.
                m1_SummaryColumnHeadings = new string[201];
                // All per-column arrays get 201 slots, indexes 0 to 200, and are recreated on
                // every setup so counts from an earlier organism or file iteration do not carry
                // over.
                Globals.s_numIsolatesByColumn = new int[201];
                Globals.s_numPatientsByColumn = new int[201];
                s_patientColumnFlag = new bool[201];

                // Only profile and cluster-alert studies pick a profile group here. For any other
                // study s_currentProfileNumber keeps the value it already has, and Setup below
                // indexes the profile tables with it.
                if (Globals.Analysis.Study == AnalysisStudyTypes.ResistanceProfiles)
                {
                    // 3) For ProfileLists, determine users numeric selection of which profile group to use.
                    if (Globals.Analysis.ProfileSelectionNumber == 0)
                    {
                        // The user has not previously selected a profile group
                        string panel = string.Empty;
                        // A saved selection of 0 means no group was chosen, so GetPanel supplies
                        // the group number through s_currentProfileNumber; the panel name it
                        // returns is not used further here.
                        TorroTec.modDatabaseTools.GetPanel(ref Globals.s_currentProfileNumber, ref m1_CurrentAnalysisOrg, ref panel);
                        // We now know the profile group number and panel name.
                    }
                    else
                    {
                        // 4) The user has previously selected a profile group.
                        Globals.s_currentProfileNumber = Globals.Analysis.ProfileSelectionNumber;
                    }
                }
                else if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                {
                    // 3) For Cluster Alerts, determine user's numeric selection of which profile group to use.
                    if (Globals.Analysis.ClusterAlertsProfileSelectionNumber == 0)
                    {
                        // The user has not previously selected a profile group
                        string panel = string.Empty;
                        // Same as the profile-study branch, but keyed on the cluster-alert
                        // selection number.
                        TorroTec.modDatabaseTools.GetPanel(ref Globals.s_currentProfileNumber, ref m1_CurrentAnalysisOrg, ref panel);
                        // We now know the profile group number and panel name.
                    }
                    else
                    {
                        // 4) The user has previously selected a profile group.
                        Globals.s_currentProfileNumber = Globals.Analysis.ClusterAlertsProfileSelectionNumber;
                    }
                }

                // Translate profile drugs as necessary.
                Setup(ref m1_ProfileDrugsTotalCurrent, ref m1_ProfileDrugsPrimaryCurrent);

                // LINQ ToArray gives the Globals fields arrays of their own, separate from the m1_
                // arrays that Setup filled through its ref parameters.
                Globals.s_profileDrugsUsedInDatabasePrimary = m1_ProfileDrugsPrimaryCurrent.ToArray();
                Globals.s_profileDrugsUsedInDatabaseTotal = m1_ProfileDrugsTotalCurrent.ToArray();

                // 5) Construct the profiles output table
                string assignIt = "ProfileListing";
                // AdjustOutputRecordsetName derives the real table name from the base name plus
                // the file and organism iteration counters.
                ProfileListingTableName = AdjustOutputRecordsetName(ref assignIt, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);

                int ignoreColumnStart = 0, ignoreColumnEnd = 0;
                string spacer = string.Empty;
                DateTime ignoreFirstDate = DateTime.MinValue;
                DateTime ignoreLastDate = DateTime.MinValue;
                // DefineOutputDataFields fills m1_OutputFileFields and the summary headings for
                // this table from the lab data fields and the total profile drug list. The column
                // range, spacer and date values it returns by ref are ignored.
                modReports.DefineOutputDataFields(ref ProfileListingTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings,
                                                    ref ignoreColumnStart, ref m1_ProfileDrugsTotalCurrent, ref ignoreColumnEnd, ref spacer, ref ignoreFirstDate, ref ignoreLastDate, true);

                // Creates the listing table in the session SQLite file with the field list just
                // defined.
                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, ProfileListingTableName, m1_OutputFileFields);
                
                // The listing's field list is saved now because the org-totals step below
                // overwrites m1_OutputFileFields; ResistanceProfileListing builds its insert
                // command from ProfileListingFields.
                ProfileListingFields = RemoveRowIndexField(m1_OutputFileFields);


                // 6)  Construct the profiles organism totals table
                string assignIt2 = "ProfileOrgTotals";
                // The org-totals table is named and defined the same way, reusing the shared field
                // and heading arrays.
                s_profileOrgTotalsTableName = AdjustOutputRecordsetName(ref assignIt2, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);

                int ignoreColumnStart2 = 0, ignoreColumnEnd2 = 0;
                string spacer2 = string.Empty;
                DateTime ignoreFirstDate2 = DateTime.MinValue;
                DateTime ignoreLastDate2 = DateTime.MinValue;
                modReports.DefineOutputDataFields(ref s_profileOrgTotalsTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings,
                                                    ref ignoreColumnStart2, ref m1_ProfileDrugsTotalCurrent, ref ignoreColumnEnd2, ref spacer2, ref ignoreFirstDate2, ref ignoreLastDate2, true);

                // Creates the org-totals table from the field list just rebuilt for it.
                SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, s_profileOrgTotalsTableName, m1_OutputFileFields);
            }

            /// <summary>
            /// Builds the total and primary drug lists for the current profile group, both 1-based
            /// with slot 0 unused, then gives each primary drug a profile letter. In both modes the
            /// primary list is a prefix of the total list, and the letter loops rely on this when
            /// they index the total list with primary positions.
            /// </summary>
            public static void Setup(ref int[] TheProfileDrugsTotalCurrent, ref int[] TheProfileDrugsPrimaryCurrent)
            {
                int i, j;
                bool foundFlag, letterFound, stopFlag;
                int cnt;
                bool Found;
                int code;
                string p;

                // Without CombineTestMethods the lists are copied straight from s_profileDrugs.
                // With it, drugs sharing a DrugCode with one already kept are dropped, and each
                // kept drug is replaced by the lab drug whose proxy list names it.
                if (!Globals.s_analysisOptions.CombineTestMethods)
                {
                    // Both arrays are sized count + 1 because index 0 is left unused.
                    TheProfileDrugsTotalCurrent = new int[Globals.s_numProfileDrugsTotal[Globals.s_currentProfileNumber] + 1];
                    TheProfileDrugsPrimaryCurrent = new int[Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber] + 1];
                    for (i = 1; i <= Globals.s_numProfileDrugsTotal[Globals.s_currentProfileNumber]; i++)
                    {
                        TheProfileDrugsTotalCurrent[i] = Globals.s_profileDrugs[Globals.s_currentProfileNumber, i];
                        // Primary drugs are the first s_numProfileDrugsPrimary entries of the
                        // profile group, so the primary list mirrors the start of the total list.
                        if (i <= Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber])
                        {
                            TheProfileDrugsPrimaryCurrent[i] = Globals.s_profileDrugs[Globals.s_currentProfileNumber, i];
                        }
                    }
                }
                else
                {
                    // The lists start with only the unused slot 0 and grow one slot for each kept
                    // drug.
                    TheProfileDrugsTotalCurrent = new int[1];
                    TheProfileDrugsPrimaryCurrent = new int[1];
                    for (i = 1; i <= Globals.s_numProfileDrugsTotal[Globals.s_currentProfileNumber]; i++)
                    {
                        Found = false;
                        // Looks for a profile drug whose DrugCode already appears among the
                        // entries kept so far; such a drug is not added again.
                        for (j = 1; j <= Information.UBound(TheProfileDrugsTotalCurrent, 1); j++)
                        {
                            if ((s_analysisLabDrugs[Globals.s_profileDrugs[Globals.s_currentProfileNumber, i]].DrugCode ?? "") == (s_analysisLabDrugs[TheProfileDrugsTotalCurrent[j]].DrugCode ?? ""))
                            {
                                Found = true;
                                break;
                            }
                        }

                        if (!Found)
                        {
                            // Grows the total list by one slot: UBound + 1 + 1 is the new length,
                            // so a list with UBound 2 (length 3) becomes length 4.
                            Array.Resize(ref TheProfileDrugsTotalCurrent, Information.UBound(TheProfileDrugsTotalCurrent, 1) + 1 + 1);

                            // code stays 0 if no lab drug lists this profile drug as a proxy, and
                            // the stored entry then points at slot 0.
                            code = 0;
                            for (j = 1; j <= Information.UBound(s_analysisLabDrugs, 1); j++)
                            {
                                // Proxy numbers are matched as zero-padded four-digit numbers
                                // followed by ^, so profile drug 7 is searched for as "0007^". The
                                // first lab drug whose ProxyDrugNumbers contains it wins.
                                if (Strings.InStr(s_analysisLabDrugs[j].ProxyDrugNumbers, Strings.Right("0000" + Globals.s_profileDrugs[Globals.s_currentProfileNumber, i].ToString(), 4) + "^", CompareMethod.Binary) > 0)
                                {
                                    code = j;
                                    break;
                                }
                            }

                            TheProfileDrugsTotalCurrent[Information.UBound(TheProfileDrugsTotalCurrent, 1)] = code;

                            // A kept drug joins the primary list only while i is within the
                            // primary count. Because i rises, all primary entries are appended
                            // before any non-primary one.
                            if (i <= Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber])
                            {
                                Array.Resize(ref TheProfileDrugsPrimaryCurrent, Information.UBound(TheProfileDrugsPrimaryCurrent, 1) + 1 + 1);
                                TheProfileDrugsPrimaryCurrent[Information.UBound(TheProfileDrugsPrimaryCurrent, 1)] = code;
                            }
                        }
                    }
                }

                // Assign DrugProfileLetter
                for (i = 1; i <= Information.UBound(TheProfileDrugsPrimaryCurrent, 1); i++)
                {
                    // First pass, on a ref local so assignments change the array entry itself.
                    // Each primary drug takes the first character of its name unless an earlier
                    // drug in the list already holds that character; in that case its letter is
                    // cleared for the second pass. With Ampicillin then Amikacin, the first gets
                    // "A" and the second is left empty.
                    ref var drug = ref s_analysisLabDrugs[TheProfileDrugsTotalCurrent[i]];

                    // Strings.Left keeps the character's case as written; only letters chosen in
                    // the second pass are upper-cased.
                    p = Strings.Left(drug.DrugName, 1);
                    foundFlag = false;
                    for (j = 1; j <= i - 1; j++)
                    {
                        if ((p ?? "") == (s_analysisLabDrugs[TheProfileDrugsTotalCurrent[j]].DrugProfileLetter ?? ""))
                        {
                            foundFlag = true;
                            break;
                        }
                    }

                    if (!foundFlag)
                    {
                        drug.DrugProfileLetter = p;
                        // The same letter is stored in Globals.s_labDrugs at the same index,
                        // keeping both drug tables in step.
                        Globals.s_labDrugs[TheProfileDrugsTotalCurrent[i]].DrugProfileLetter = p;
                    }
                    else
                    {
                        drug.DrugProfileLetter = string.Empty;
                        Globals.s_labDrugs[TheProfileDrugsTotalCurrent[i]].DrugProfileLetter = string.Empty;
                    }
                }

                // Fill in remaining assignments
                for (i = 1; i <= Information.UBound(TheProfileDrugsPrimaryCurrent, 1); i++)
                {
                    // Second pass: only drugs left without a letter are reworked here.
                    ref var drug = ref s_analysisLabDrugs[TheProfileDrugsTotalCurrent[i]];
                    if (string.IsNullOrEmpty(drug.DrugProfileLetter))
                    {
                        p = string.Empty;
                        letterFound = false;
                        // Starts at position 2 because the first character was already tried in
                        // the first pass.
                        for (j = 2; j <= Strings.Len(drug.DrugName); j++)
                        {
                            p = String_Ext.NullSafeUpperInvariant(Strings.Mid(drug.DrugName, j, 1));
                            stopFlag = false;
                            // "(" ends the scan, and space, slash and vowels are skipped. Any
                            // other character is taken if no other primary drug (cnt != i) already
                            // uses it. For Amikacin with "A" taken, "M" is tried first and kept if
                            // no other drug holds it.
                            switch (p ?? "")
                            {
                                case "(":
                                    {
                                        stopFlag = true;
                                        break;
                                    }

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
                                        // foundFlag is reused here to mean that the candidate
                                        // letter is already taken.
                                        foundFlag = false;
                                        for (cnt = 1; cnt <= Information.UBound(TheProfileDrugsPrimaryCurrent, 1); cnt++)
                                        {
                                            if ((p ?? "") == (s_analysisLabDrugs[TheProfileDrugsTotalCurrent[cnt]].DrugProfileLetter ?? "") && (i != cnt))
                                            {
                                                foundFlag = true;
                                                break;
                                            }
                                        }

                                        if (!foundFlag)
                                        {
                                            letterFound = true;
                                            stopFlag = true;
                                        }

                                        break;
                                    }
                            }

                            if (stopFlag)
                            {
                                break;
                            }
                        }

                        // If the scan found nothing free or reached "(" first, the drug falls back
                        // to the first character of its name, the same one an earlier drug already
                        // holds.
                        if (letterFound)
                        {
                            drug.DrugProfileLetter = p;
                        }
                        else
                        {
                            drug.DrugProfileLetter = Strings.Left(drug.DrugName, 1);
                        }

                        Globals.s_labDrugs[TheProfileDrugsTotalCurrent[i]].DrugProfileLetter = drug.DrugProfileLetter; // Store for internal use later in program.
                    }
                }
            }
            /// <summary>
            /// Resets the per-organism summary state through its ref parameters: counts go to zero,
            /// column arrays are recreated with 201 slots, and the previous patient, profile, code
            /// and description keys are emptied. The previous resistant, missing and class counts
            /// are seeded from the current record's values instead of zero.
            /// </summary>
            public static void InitializeResistanceProfileSummary(ref int l_NIsolatesByProfileByOrganism, ref int l_NPatientsByProfileByOrganism, ref int[] l_NumPatientsByProfileByColumn, ref int[] l_NumIsolatesByProfileByColumn, ref bool[] l_PatientColumnFlag, ref string l_PreviousPatientID, ref string l_PreviousProfile, ref string l_PreviousCode1, ref string l_PreviousCode2, ref string l_PreviousCode3, ref string l_PreviousDescription1, ref string l_PreviousDescription2, ref string l_PreviousDescription3, ref int l_PreviousNumResistant, ref int l_PreviousNumMissing, ref int l_PreviousNumClassesTested, ref int l_PreviousNumClassesNonsusceptible, int l_CurrentNumResistant, int l_CurrentNumMissing, int l_CurrentNumClassesTested, int l_CurrentNumClassesNonsusceptible)
            {
                // Initialize all the counters for this organism
                l_NIsolatesByProfileByOrganism = 0;
                l_NPatientsByProfileByOrganism = 0;

                l_NumPatientsByProfileByColumn = new int[201];
                l_PatientColumnFlag = new bool[201];
                l_NumIsolatesByProfileByColumn = new int[201];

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
            }

            /// <summary>
            /// Writes one listing row for the current input record. Drug results come from
            /// Globals.s_analysisCurrentLabDrugs, which must already hold this record's values, and
            /// inputReader supplies the non-drug lab fields by column position. The record is
            /// dropped before any counting or writing if too many profile antibiotics are missing.
            /// </summary>
            public static void ResistanceProfileListing(SQLiteConnection connection, SQLiteDataReader inputReader, bool newPatient, TorroTec.Organism currentRecordOrg)
            {
                int i, cntrTested, cntrMissing, code, numClassesTested, iClassesNonsusceptible;
                // mdr, xdr and pdr are filled by reference from MdrXdrPdrECDC below.
                string mdr = string.Empty;
                string xdr = string.Empty;
                string pdr = string.Empty;
                string profile = string.Empty;
                string longProfile = string.Empty;
                string profileClassesString = string.Empty;
                string classString = string.Empty;

                cntrTested = 0;
                cntrMissing = 0;

                numClassesTested = 0;
                iClassesNonsusceptible = 0;
                // At most one class can be added per primary drug, so sizing both arrays to the
                // primary count plus the unused slot 0 keeps them from overflowing.
                string[] profileClasses = new string[Information.UBound(m1_ProfileDrugsPrimaryCurrent, 1) + 1];
                string[] classesNonsusceptible = new string[Information.UBound(m1_ProfileDrugsPrimaryCurrent, 1) + 1];

                for (int loopTo = Information.UBound(m1_ProfileDrugsTotalCurrent, 1), ct = 1; ct <= loopTo; ct++)
                {
                    code = m1_ProfileDrugsTotalCurrent[ct];
                    ref var currentDrug = ref Globals.s_analysisCurrentLabDrugs[code];
                    // Every total-list drug is visited, but only those within the primary prefix
                    // add to the profile, counts and classes. The rest appear only as result
                    // columns further down.
                    if (ct <= Information.UBound(m1_ProfileDrugsPrimaryCurrent, 1))
                    {
                        // Test Results and Profile Class part of profile for just the primary members.

                        // Interpretation Raw
                        string testResult;
                        // The interpretation read here follows UseExpertInterpretations and drives
                        // both the tested-class count and the profile codes.
                        if (!Globals.s_analysisOptions.UseExpertInterpretations)
                        {
                            testResult = currentDrug.TestInterpretationRaw;
                        }
                        else
                        {
                            // Interpretation Expert
                            testResult = currentDrug.TestInterpretationExpert;
                        }

                        // Empty, "?" and "-" results do not count as tested; any other result
                        // marks the drug's class as tested.
                        switch (testResult ?? "")
                        {
                            case "":
                            case "?":
                            case "-":
                                {
                                    break;
                                }

                            default:
                                {
                                    string dpc = s_analysisLabDrugs[code].DrugProfileClass;
                                    // classString works as a ^-separated set of raw class codes,
                                    // so each class is counted once however many of its drugs were
                                    // tested.
                                    if (Strings.InStr(classString, "^" + dpc, CompareMethod.Binary) == 0)
                                    {
                                        numClassesTested += 1;
                                        // BacTrack studies keep the raw class code; other studies
                                        // store the translated antibiotic class name.
                                        if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                                            profileClasses[numClassesTested] = dpc;
                                        else
                                            profileClasses[numClassesTested] = TorroTec.DynamicTranslator.Antibiotic(dpc);
                                        classString += "^" + dpc;
                                    }

                                    break;
                                }
                        }

                        // Show R or S; strip off ? and . for display purposes; blank if neither
                        var profileInfo = GetProfileString(code, testResult, ref cntrTested, ref cntrMissing);
                        // GetProfileString advances cntrTested and cntrMissing by reference, and
                        // those totals are later written as NumberResistant and NumberMissing.
                        // Each drug adds its short code to profile with no separator, and its long
                        // code plus a space to longProfile.
                        profile += profileInfo.ShortProfileCode;

                        longProfile += profileInfo.LongProfileCode + " ";

                        // A non-empty ProfileClass counts as a nonsusceptible class;
                        // profileClassesString dedupes it by raw code, just as classString does
                        // for tested classes.
                        if (!string.IsNullOrEmpty(profileInfo.ProfileClass))
                        {
                            if (Strings.InStr(profileClassesString, "^" + profileInfo.ProfileClass, CompareMethod.Binary) == 0)
                            {
                                iClassesNonsusceptible += 1;
                                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                                    classesNonsusceptible[iClassesNonsusceptible] = profileInfo.ProfileClass;
                                else
                                    classesNonsusceptible[iClassesNonsusceptible] = TorroTec.DynamicTranslator.Antibiotic(profileInfo.ProfileClass);
                                profileClassesString += "^" + profileInfo.ProfileClass;
                            }
                        }
                    }
                }
                // Removes the trailing space left after the last long code.
                longProfile = longProfile.Trim();

                if (numClassesTested > 0)
                {
                    // Trims the array to the classes found, sorts it, and rebuilds classString as
                    // a comma-separated list of the sorted names, so classes stored as B then A
                    // become "A, B". With no tested classes, classString stays empty.
                    Array.Resize(ref profileClasses, numClassesTested + 1);
                    profileClasses = TorroTec.modDatabaseTools.SortOneBasedStringArray(profileClasses);
                    classString = string.Empty;
                    for (int loopTo1 = Information.UBound(profileClasses, 1), j = 1; j <= loopTo1; j++)
                    {
                        classString += profileClasses[j];
                        if (j != Information.UBound(profileClasses, 1))
                            classString += ", ";
                    }
                }

                if (iClassesNonsusceptible > 0)
                {
                    // Same trimming and sorting for nonsusceptible classes. The sorted list
                    // replaces the ^ set and is written as ResistanceClasses.
                    Array.Resize(ref classesNonsusceptible, iClassesNonsusceptible + 1);
                    classesNonsusceptible = TorroTec.modDatabaseTools.SortOneBasedStringArray(classesNonsusceptible);
                    profileClassesString = string.Empty;
                    for (int loopTo1 = Information.UBound(classesNonsusceptible, 1), j = 1; j <= loopTo1; j++)
                    {
                        profileClassesString += classesNonsusceptible[j];
                        if (j != Information.UBound(classesNonsusceptible, 1))
                            profileClassesString += ", ";
                    }
                }

                // Evaluate for MDR/XDR/PDR condition
                MDR_XDR_PDR.MdrXdrPdrECDC(currentRecordOrg, ref mdr, ref xdr, ref pdr);

                // When the omit option is on, a record with at least ProfilesOmitNumMissingAbx
                // missing drugs is skipped: with a threshold of 2, a record missing 2 or more is
                // neither counted nor written. The check runs after the MDR evaluation, so that
                // call happens for skipped records too.
                if (Globals.s_analysisOptions.ProfilesOmitWithMissingAbx)
                {
                    if (cntrMissing >= Globals.s_analysisOptions.ProfilesOmitNumMissingAbx)
                    {
                        // Abort - don't output
                        return;
                    }
                }

                // Record and patient counts rise only for rows actually written, and the patient
                // count only when the caller flags a new patient.
                s_thisOrganismRecordCount += 1;

                if (newPatient)
                    s_thisOrganismPatientCount += 1;

                #region Write record to profile output file

                // The command is built on first use from the saved listing field list and reused
                // after that. On later calls the connection argument and ProfileListingTableName
                // are not used until Dispose clears it.
                s_resistanceProfileListingInsertCmd = s_resistanceProfileListingInsertCmd ?? TorroTec.SQLite_Database.CreateInsertCommand(connection, ProfileListingTableName, ProfileListingFields, ref s_resistanceProfileListingParameters);

                //  1. Write out each lab data row as a record.
                for (int ix = 1, loopTo3 = Globals.s_numLabDataFieldsWithoutAbx; ix <= loopTo3; ix++)
                {
                    // Parameter names come from the reader's own column names for positions 1 to
                    // s_numLabDataFieldsWithoutAbx, so those reader columns must carry the same
                    // names as the listing table's columns. Position 0 is skipped.
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{inputReader.GetName(ix)}", s_resistanceProfileListingParameters, inputReader[ix]);
                }

                // 1.5 Add HospitalDay if needed
                if ((Globals.s_labDataFields[m1_AnalysisSummaryColumnVariable].dbName ?? "") == (CommonFields.Location.DateOfAdmission ?? ""))
                {
                    // HospitalDay is supplied only when the summary column variable is the
                    // admission date field.
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.Specimen.HospitalDay}", s_resistanceProfileListingParameters, inputReader[CommonFields.Specimen.HospitalDay] );
                }

                // 2. Write out each drug test result
                for (int loopTo4 = Information.UBound(m1_ProfileDrugsTotalCurrent, 1), j = 1; j <= loopTo4; j++)
                {
                    ref var drug = ref Globals.s_analysisCurrentLabDrugs[m1_ProfileDrugsTotalCurrent[j]];

                    // Handle only columns present in output
                    string columnNameToLookFor = $"@{Globals.s_labDrugs[drug.DrugNumber].DrugCodeComplete}";
                    // A drug whose complete code has no matching parameter has no column in this
                    // table and is skipped.
                    if (s_resistanceProfileListingParameters.ContainsKey(columnNameToLookFor))
                    {

                        // With combined test methods, the column gets the expert or raw
                        // interpretation, following UseExpertInterpretations.
                        if (Globals.s_analysisOptions.CombineTestMethods)
                        {
                            if (Globals.s_analysisOptions.UseExpertInterpretations)
                            {
                                AddParameterByName(s_resistanceProfileListingInsertCmd, columnNameToLookFor, s_resistanceProfileListingParameters, drug.TestInterpretationExpert);
                            }
                            else
                            {
                                AddParameterByName(s_resistanceProfileListingInsertCmd, columnNameToLookFor, s_resistanceProfileListingParameters, drug.TestInterpretationRaw);
                            }
                        }
                        else
                        {
                            // List-print test drug by drug, using expert system preferences when directed.
                            AddParameterByName(s_resistanceProfileListingInsertCmd, columnNameToLookFor, s_resistanceProfileListingParameters, drug.TestInterpretationExpert);
                            // The expert interpretation is passed first; the branches below pass a
                            // value again for the same column, either the expert interpretation or
                            // the recorded TestResultString.
                            if (Globals.s_analysisOptions.UseExpertInterpretations)
                            {
                                // A result string that is already one of the listed interpretation
                                // codes gets the expert interpretation. Any other result string is
                                // listed as recorded unless LineListTestInterpretations asks for
                                // the interpretation.
                                switch (drug.TestResultString)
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
                                            AddParameterByName(s_resistanceProfileListingInsertCmd, columnNameToLookFor, s_resistanceProfileListingParameters, drug.TestInterpretationExpert);
                                            break;
                                        }

                                    default:
                                        {
                                            if (!Globals.s_analysisOptions.LineListTestInterpretations)
                                            {
                                                AddParameterByName(s_resistanceProfileListingInsertCmd, columnNameToLookFor, s_resistanceProfileListingParameters, drug.TestResultString);
                                            }
                                            else
                                            {
                                                AddParameterByName(s_resistanceProfileListingInsertCmd, columnNameToLookFor, s_resistanceProfileListingParameters, drug.TestInterpretationExpert);
                                            }

                                            break;
                                        }
                                }
                            }
                            else
                            {
                                // Without expert interpretations, the recorded result string is
                                // listed.
                                AddParameterByName(s_resistanceProfileListingInsertCmd, columnNameToLookFor, s_resistanceProfileListingParameters, drug.TestResultString);
                            }
                        }
                    }
                }

                // 3. Write out the summary plus other datapoints.
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberResistant}", s_resistanceProfileListingParameters, cntrTested);
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberMissing}", s_resistanceProfileListingParameters, cntrMissing);
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberOfClassesTested}", s_resistanceProfileListingParameters, numClassesTested);
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible}", s_resistanceProfileListingParameters, iClassesNonsusceptible);
                    // profile and longProfile are the strings built from the primary drugs above,
                    // and mdr, xdr and pdr come from MdrXdrPdrECDC.
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.Profile}", s_resistanceProfileListingParameters, profile);
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.ProfileLong}", s_resistanceProfileListingParameters, longProfile);
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.MDR}", s_resistanceProfileListingParameters, mdr);
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.XDR}", s_resistanceProfileListingParameters, xdr);
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.PDR}", s_resistanceProfileListingParameters, pdr);
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.ResistanceProfiles.ResistanceClasses}", s_resistanceProfileListingParameters, profileClassesString);
                    // Unlike the other parameter names, the macro-name key is upper-cased before
                    // the lookup.
                    AddParameterByName(s_resistanceProfileListingInsertCmd, $"@{CommonFields.AnalysisOutput.MacroName.ToUpperInvariant()}", s_resistanceProfileListingParameters, Globals.Analysis.MacroName);

                    // Runs the insert for this record with the values just supplied.
                    s_resistanceProfileListingInsertCmd.ExecuteNonQuery();

                // Progress is reported every 100 records below 1000 and every 1000 after that. &
                // binds tighter than |, so records 300 and 2000 trigger a report while 1500 does
                // not.
                if (s_thisOrganismRecordCount < 1000L & s_thisOrganismRecordCount % 100L == 0L | s_thisOrganismRecordCount >= 1000L & s_thisOrganismRecordCount % 1000L == 0L)
                {
                    PrintAnalysisRunningTotals(true, s_thisOrganismRecordCount, m1_CurrentAnalysisOrg.Name);
                }

                #endregion
            }

        }
    }
}
