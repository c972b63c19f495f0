/*
 * Reads distinct resistance profiles from a results table, writes one summary row per organism and
 * profile through a reused prepared insert command, and decides MDR, XDR and PDR labels for a
 * single isolate from its current lab drug results. SummarizeResistanceProfile relies on
 * partial-class state for the current organism's record, patient and iteration counts. It builds
 * its insert command on first use, so the connection passed on that first call stays bound to it.
 * The organism-totals insert is built separately with 208 column parameters. MdrXdrPdrECDC matches
 * the organism to a category list, drops excepted categories and drug codes, then counts tested,
 * nonsusceptible and resistant categories from Globals.s_analysisCurrentLabDrugs to pick the
 * labels.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using AMRIE.Library;
using TorroTec;
using TorroTec.TorroTec_Resources;
using InterpretationCodes = AMRIE.Library.Constants.InterpretationCodes;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        #region SummyRoutines

        /// <summary>
        /// Groups profile listing, per-organism profile summary output and MDR/XDR/PDR
        /// classification; all state is static, so cached commands are shared by every caller in
        /// the process.
        /// </summary>
        internal partial class ResistanceProfileRoutines
        {
            #region FieldsVariables

            /// <summary>
            /// Insert command for the profile summary table, created on the first
            /// SummarizeResistanceProfile call that gets past its count guard and reused
            /// afterwards; its parameters are refilled on every call.
            /// </summary>
            private static SQLiteCommand s_resistanceProfileSummaryInsertCmd;

            /// <summary>
            /// Parameter-name map returned by SQLite_Database.CreateInsertCommand alongside the
            /// summary command; AddParameterByName receives it with each value.
            /// </summary>
            private static Dictionary<string, int> s_resistanceProfileSummaryParameters;

            /// <summary>
            /// Prepared insert for the organism-totals table, built by
            /// GenerateResisistanceProfileOrgTotalsInsertCommand, with one parameter per column in
            /// the order the columns are listed.
            /// </summary>
            private static SQLiteCommand s_resistanceProfileOrgTotalsInsertCmd;

            /// <summary>
            /// Maps each org-totals parameter name to its position in both the column list and the
            /// command's Parameters collection, e.g. the first name to 0 and the COLUMN0 parameter
            /// to 7.
            /// </summary>
            private static Dictionary<string, int> s_resistanceProfileOrgTotalsParameters;

            #endregion FieldsVariables

            #region ResistanceProfileSummaryRoutines

            /// <summary>
            /// Returns a map from each distinct non-blank profile code in tableName to its long
            /// description. The table name is placed inside brackets in the SQL text, not bound as
            /// a parameter. A profile stored with several descriptions yields several DISTINCT
            /// rows; only the first row read for that code is kept, and the query orders by profile
            /// alone, so which description wins among them is not fixed by the SQL.
            /// </summary>
            public static Dictionary<string, string> GenerateProfileDescriptionDictionary(SQLiteConnection connection, string tableName)
            {
                Dictionary<string, string> profileDescriptions = new Dictionary<string, string>();
                string sql = $"SELECT DISTINCT [{CommonFields.ResistanceProfiles.Profile}], [{CommonFields.ResistanceProfiles.ProfileLong}] FROM [{tableName}] ORDER BY [{CommonFields.ResistanceProfiles.Profile}]";
                using (var cmd = new SQLiteCommand(sql, connection))
                {
                    using (var reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // NullSafeString turns database nulls into strings before the blank
                            // check below.
                            string profile = DatabaseHelper.NullSafeString(reader[CommonFields.ResistanceProfiles.Profile]);
                            string desc = DatabaseHelper.NullSafeString(reader[CommonFields.ResistanceProfiles.ProfileLong]);
                            // Blank or whitespace codes are skipped, and ContainsKey stops Add
                            // from throwing on a repeated code.
                            if (!String.IsNullOrWhiteSpace(profile) && !profileDescriptions.ContainsKey(profile))
                            {
                                profileDescriptions.Add(profile, desc);
                            }
                        }
                    }
                }
                return profileDescriptions;
            }

            /// <summary>
            /// Writes one summary row for one profile of one organism. The first code/description
            /// pair goes to the Profile and ProfileLong columns, the second and third to
            /// CODE1/DESCRIPT1 and CODE2/DESCRIPT2. Whichever column array is used must hold at
            /// least 201 entries, since indexes 0 to 200 are read from it.
            /// </summary>
            private static void SummarizeResistanceProfile(
            SQLiteConnection connection,
            string previousOrg,
            string previousCode1,
            string previousCode2,
            string previousCode3,
            string previousDescription1,
            string previousDescription2,
            string previousDescription3,
            string previousProfileClass,
            long numMDR,
            long numXDR,
            long numPDR,
            int previousNumMissing,
            int previousNumClassesNonsusceptible,
            int previousNumResistant,
            int nIsolatesByProfileByOrganism,
            int nPatientsByProfileByOrganism,
            string mostCommonCodes1,
            string mostCommonCodes2,
            string mostCommonCodes3,
            int[] numPatientsByProfileByColumn,
            int[] numIsolatesByProfileByColumn)
            {
                // Skips the row when the current organism has no records or no patients; the
                // patient check also keeps the patient percentage below from dividing by zero.
                if (s_thisOrganismRecordCount == 0 || s_thisOrganismPatientCount == 0)
                {
                    return;
                }

                // The command is built once, against the connection of the first call, and reused
                // for every later row.
                if (s_resistanceProfileSummaryInsertCmd == null)
                {
                    s_resistanceProfileSummaryInsertCmd = SQLite_Database.CreateInsertCommand(
                        connection, ProfileSummaryTableName, ProfileSummaryFields, ref s_resistanceProfileSummaryParameters);
                }

                // The macro-name parameter is upper-cased, while the profile-field names below are
                // prefixed with "@" and used as they stand.
                string macroNameParameter = "@" + CommonFields.AnalysisOutput.MacroName.ToUpperInvariant();
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, macroNameParameter, s_resistanceProfileSummaryParameters, Globals.Analysis.MacroName);
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@ORGANISMS", s_resistanceProfileSummaryParameters, previousOrg);
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.Profile, s_resistanceProfileSummaryParameters, previousCode1);
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.ProfileLong, s_resistanceProfileSummaryParameters, previousDescription1);
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@CODE1", s_resistanceProfileSummaryParameters, previousCode2);
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@CODE2", s_resistanceProfileSummaryParameters, previousCode3);
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@DESCRIPT1", s_resistanceProfileSummaryParameters, previousDescription2);
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@DESCRIPT2", s_resistanceProfileSummaryParameters, previousDescription3);

                // Class text, MDR/XDR/PDR counts and the missing, nonsusceptible-class and
                // resistant counts are bound only when the first row variable is 0.
                if (Globals.Analysis.ProfileSummaryRowVariable1 == 0)
                {
                    // Row variable may be 0, 1, 2 or 3 -- if it's not 0, whatever variables corresponding to these will be included in the query by default
                    AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.ResistanceClasses, s_resistanceProfileSummaryParameters, previousProfileClass);
                    AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.MDR, s_resistanceProfileSummaryParameters, numMDR);
                    AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.XDR, s_resistanceProfileSummaryParameters, numXDR);
                    AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.PDR, s_resistanceProfileSummaryParameters, numPDR);
                    AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.NumberMissing, s_resistanceProfileSummaryParameters, previousNumMissing);
                    AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.NumberOfClassesNonsusceptible, s_resistanceProfileSummaryParameters, previousNumClassesNonsusceptible);
                    AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@" + CommonFields.ResistanceProfiles.NumberResistant, s_resistanceProfileSummaryParameters, previousNumResistant);
                }

                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@NUMISOLATE", s_resistanceProfileSummaryParameters, nIsolatesByProfileByOrganism);
                // Isolate percentage uses s_iterationCountOrgSelection as its base and is rounded
                // to one decimal, e.g. 7 isolates of 40 gives 7 * 100 / 40 = 17.5.
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@PERC_ISOL", s_resistanceProfileSummaryParameters, Math.Round((double) nIsolatesByProfileByOrganism * 100 / (double) s_iterationCountOrgSelection, 1));

                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@NUMPATIENT", s_resistanceProfileSummaryParameters, nPatientsByProfileByOrganism);
                // Patient percentage uses the organism's patient count as its base, e.g. 3 of 9
                // patients gives 33.33, stored as 33.3.
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@PERC_PAT", s_resistanceProfileSummaryParameters, Math.Round((double) nPatientsByProfileByOrganism * 100 / (double) s_thisOrganismPatientCount, 1));

                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@FIRST", s_resistanceProfileSummaryParameters, mostCommonCodes1);
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@SECOND", s_resistanceProfileSummaryParameters, mostCommonCodes2);
                AddParameterByName(s_resistanceProfileSummaryInsertCmd, "@THIRD", s_resistanceProfileSummaryParameters, mostCommonCodes3);

                // Fills COLUMN0 to COLUMN200, 201 parameters, from isolate counts or from patient
                // counts depending on ProfileSummaryByIsolate.
                for (int j = 0; j <= 200; j++) {
                    string parameter = $"@COLUMN{j}";

                    if ( Globals.s_analysisOptions.ProfileSummaryByIsolate ) {
                        // A zero count is written as DBNull, so the cell is stored as NULL rather
                        // than 0.
                        if (numIsolatesByProfileByColumn[j] != 0) {
                            AddParameterByName(s_resistanceProfileSummaryInsertCmd, parameter, s_resistanceProfileSummaryParameters, numIsolatesByProfileByColumn[j]);
                        }
                        else {
                            AddParameterByName(s_resistanceProfileSummaryInsertCmd, parameter, s_resistanceProfileSummaryParameters, DBNull.Value);
                        }
                    }
                    else {
                        // Same rule for patient counts: zero becomes NULL.
                        if (numPatientsByProfileByColumn[j] != 0) {
                            AddParameterByName(s_resistanceProfileSummaryInsertCmd, parameter, s_resistanceProfileSummaryParameters, numPatientsByProfileByColumn[j]);
                        }
                        else {
                            AddParameterByName(s_resistanceProfileSummaryInsertCmd, parameter, s_resistanceProfileSummaryParameters, DBNull.Value);
                        }
                    }
                }
                // Every parameter has been refilled for this row before the shared command runs,
                // giving one insert per call.
                s_resistanceProfileSummaryInsertCmd.ExecuteNonQuery();
            }

            #endregion ResistanceProfileSummaryRoutines

            #region ResistanceProfileSummaryOrganismTotalsRoutines

            /// <summary>
            /// Builds and prepares the org-totals insert from seven fixed columns plus COLUMN0 to
            /// COLUMN200, 208 columns in all, each bound to a parameter whose name comes from
            /// ToParameterName. Calling it again replaces both the command and the name map.
            /// </summary>
            private static void GenerateResisistanceProfileOrgTotalsInsertCommand(SQLiteConnection connection)
            {
                List<string> columnNames = new List<string>();
                columnNames.Add("ORGANISMS");
                columnNames.Add(CommonFields.ResistanceProfiles.Profile);
                columnNames.Add(CommonFields.ResistanceProfiles.ProfileLong);
                columnNames.Add("NUMISOLATE");
                columnNames.Add("PERC_ISOL");
                columnNames.Add("NUMPATIENT");
                columnNames.Add("PERC_PAT");
                // Add the per-column count fields
                for (int i = 0; i <= 200; i++) {
                    columnNames.Add(string.Format("COLUMN{0}", i));
                }

                // Column names are bracketed in the SQL; the parameter list keeps the same order,
                // so the Nth value matches the Nth column.
                string fieldList = string.Join(", ", columnNames.Select(f => $"[{f}]"));
                List<string> parameterNames = columnNames.Select(f => f.ToParameterName()).ToList();
                string paramList = string.Join(", ", parameterNames);

                s_resistanceProfileOrgTotalsParameters = new Dictionary<string, int>();

                string sql = $"INSERT INTO [{s_profileOrgTotalsTableName}] ({fieldList}) VALUES ({paramList})";
                s_resistanceProfileOrgTotalsInsertCmd = new SQLiteCommand(sql, connection);
                for (int i = 0; i <= columnNames.Count - 1; i++) {
                    // Records each parameter's position so values can later be set by name.
                    s_resistanceProfileOrgTotalsParameters.Add(parameterNames[i], i);
                    s_resistanceProfileOrgTotalsInsertCmd.Parameters.Add(new SQLiteParameter(parameterNames[i]));
                }
                // Prepared once here; later inserts only change parameter values.
                s_resistanceProfileOrgTotalsInsertCmd.Prepare();
            }
            #endregion ResistanceProfileSummaryOrganismTotalsRoutines

            #region Resistance Profile MDR-XDR-PDR

            /// <summary>
            /// Classifies one isolate as MDR, XDR or PDR by counting antimicrobial categories, each
            /// a set of drug codes, from the organism's definition list against the current lab
            /// drug results.
            /// </summary>
            public class MDR_XDR_PDR
            {
                #region Properties

                /// <summary>
                /// Organism codes produced by expanding the code ECO, built once by the static
                /// constructor and only read afterwards.
                /// </summary>
                private static readonly HashSet<string> s_ecoOrganisms;

                #endregion Properties

                #region Methods

                /// <summary>
                /// Runs once before the class is first used; if ExpandOrganisms throws here, the
                /// runtime raises a TypeInitializationException and the type stays unusable for the
                /// rest of the process.
                /// </summary>
                static MDR_XDR_PDR()
                {
                    HashSet<string> ecoOrganisms = new HashSet<string>();
                    Organism[] organisms = new Organism[2];
                    organisms[1] = new Organism() { Code = "ECO" };
                    foreach (string orgCode in ExpandOrganisms(organisms)) {
                        ecoOrganisms.Add(orgCode);
                    }
                    s_ecoOrganisms = ecoOrganisms;
                }

                /// <summary>
                /// This is based on the guidelines sourced here https://ecdc.europa.eu/en/publications-data/invasive-carbapenem-resistant-enterobacteriaceae-surveillance-europe
                /// </summary>
                public static void MdrXdrPdrECDC(Organism org, ref string mdr, ref string xdr, ref string pdr) {
                    // presumptiveMrsa is set only for code "sau" and turns on the OXA/FOX check
                    // below; hasDone holds that check's result.
                    bool presumptiveMrsa = false;
                    bool hasDone = false;

                    // All three outputs start empty, so an organism that matches no branch below
                    // returns with empty strings.
                    mdr = string.Empty;
                    xdr = string.Empty;
                    pdr = string.Empty;

                    List<HashSet<string>> requiredCategories = null;
                    var exceptionsForOrganism = default(Dictionary<string,HashSet<string>>);

                    // Branch order matters: "sau" and "pae" are tested by code, then genus ENT,
                    // then kpn, kox or the ECO set, then genus AC-, and group EBC last, so an
                    // organism that is also in EBC keeps the list chosen by an earlier branch.
                    if (org.Code == "sau") {
                        requiredCategories = ResistanceDefinitions.StaphylococcusAureus;
                        presumptiveMrsa = true;
                    }
                    else if (org.Code == "pae") {
                        requiredCategories = ResistanceDefinitions.PseudomonasAeruginosa;
                    }
                    else if (org.GenusCode == "ENT") {
                        requiredCategories = ResistanceDefinitions.EnterococcusSpp;
                        exceptionsForOrganism = ResistanceDefinitions.EnterococcusSpp_Exceptions;
                    }
                    else if (org.Code == "kpn" || org.Code == "kox" || s_ecoOrganisms.Contains(org.Code)) {
                        requiredCategories = ResistanceDefinitions.ECO_kpn_kox;
                        exceptionsForOrganism = ResistanceDefinitions.Enterobacteriaceae_Exceptions;
                    }
                    else if (org.GenusCode == "AC-") {
                        requiredCategories = ResistanceDefinitions.AcinetobacterSpp;
                    }
                    else if (org.Groups.Contains("EBC")) {
                        requiredCategories = ResistanceDefinitions.Enterobacteriaceae;
                        exceptionsForOrganism = ResistanceDefinitions.Enterobacteriaceae_Exceptions;
                    }

                    if (requiredCategories != null) {
                        // A category is excepted when every drug code in it is listed in the
                        // exception set for the organism code or for its genus code; excepted
                        // categories are left out of every count below. An empty category
                        // satisfies All and is therefore also excepted.
                        List<HashSet<string>> exceptionCategories = default(List<HashSet<string>>);
                        if (exceptionsForOrganism != null) {
                            exceptionCategories = requiredCategories.Where(category => category.All(categoryDrug => (exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(categoryDrug)) || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(categoryDrug)))).ToList();
                        }
                        else {
                            exceptionCategories = new List<HashSet<string>>();
                        }

                        // Non-excepted categories in which at least one drug, not itself excepted
                        // and found among the current lab drugs after the first entry, has an
                        // interpretation other than empty or the question mark. Expert or raw
                        // interpretations are read depending on UseExpertInterpretations. It is a
                        // deferred query, evaluated again at each Count() below.
                        var respectedCategories = requiredCategories.Except(exceptionCategories).Where(cat => cat.Any(categoryDrugCode => Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => {
                            if (exceptionsForOrganism != null) {
                                if ((exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))
                                        || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode)))
                                {
                                    return false;
                                }
                            }
                            return true;
                        }).Where(labDrug => s_analysisLabDrugs[labDrug.DrugNumber].DrugCode == categoryDrugCode)
                        .Any(labDrug => (Globals.s_analysisOptions.UseExpertInterpretations && !string.IsNullOrEmpty(labDrug.TestInterpretationExpert) && labDrug.TestInterpretationExpert != InterpretationCodes.QuestionMark) || (!Globals.s_analysisOptions.UseExpertInterpretations && !string.IsNullOrEmpty(labDrug.TestInterpretationRaw) && labDrug.TestInterpretationRaw != InterpretationCodes.QuestionMark)))); // E.O. Where Func

                        // Resistant and nonsusceptible codes, with or without the question-mark
                        // suffix, mark a category as nonsusceptible.
                        HashSet<string> nonSusceptibleInterpretationCodes = new HashSet<string>()
                        {
                            InterpretationCodes.Resistant, InterpretationCodes.Resistant + InterpretationCodes.QuestionMark,
                            InterpretationCodes.NonSusceptible, InterpretationCodes.NonSusceptible + InterpretationCodes.QuestionMark
                        };
                        // Except is deferred, so this sequence reads
                        // nonSusceptibleInterpretationCodes when it is enumerated, which happens
                        // after the intermediate and dose-dependent codes may have been added
                        // below; those codes are then excluded as well.
                        var resistanceCodesToExclude = InterpretationCodes.SingleInterpretationCodes.Except(nonSusceptibleInterpretationCodes);

                        // When ProfileIntWithSusc is off, intermediate and
                        // susceptible-dose-dependent results, with or without the question mark,
                        // also mark a category as nonsusceptible.
                        if (!Globals.s_analysisOptions.ProfileIntWithSusc)
                        {
                            nonSusceptibleInterpretationCodes.Add(InterpretationCodes.Intermediate);
                            nonSusceptibleInterpretationCodes.Add(InterpretationCodes.Intermediate + InterpretationCodes.QuestionMark);
                            nonSusceptibleInterpretationCodes.Add(InterpretationCodes.SusceptibleDoseDependent);
                            nonSusceptibleInterpretationCodes.Add(InterpretationCodes.SusceptibleDoseDependent + InterpretationCodes.QuestionMark);
                        }

                        // Categories in which any eligible tested drug has an interpretation in
                        // nonSusceptibleInterpretationCodes; this count drives the MDR and XDR
                        // thresholds.
                        var categoriesWithResistance = requiredCategories.Except(exceptionCategories).Where(cat => cat.Any(categoryDrugCode => Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => {
                            if (exceptionsForOrganism != null) {
                                if ((exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))
                                    || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode)))
                                {
                                    return false;
                                }
                            }
                            return true;
                        }).Where(labDrug => s_analysisLabDrugs[labDrug.DrugNumber].DrugCode == categoryDrugCode)
                        .Any(labDrug => ((Globals.s_analysisOptions.UseExpertInterpretations && nonSusceptibleInterpretationCodes.Contains(labDrug.TestInterpretationExpert))
                                                || (!Globals.s_analysisOptions.UseExpertInterpretations && nonSusceptibleInterpretationCodes.Contains(labDrug.TestInterpretationRaw)))))); // E.O. Where Func

                        // Categories in which any eligible drug has exactly the resistant code, so
                        // the question-mark variant does not count; this count decides true PDR.
                        var categoriesWfullResistance = requiredCategories.Except(exceptionCategories).Where(cat => cat.Any(categoryDrugCode => Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => {
                            if (exceptionsForOrganism != null) {
                                if ((exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))
                                    || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode)))
                                {
                                    return false;
                                }
                            }
                            return true;
                        }).Where(labDrug => s_analysisLabDrugs[labDrug.DrugNumber].DrugCode == categoryDrugCode)
                        .Any(labDrug => ((Globals.s_analysisOptions.UseExpertInterpretations && InterpretationCodes.Resistant == labDrug.TestInterpretationExpert)
                                                || (!Globals.s_analysisOptions.UseExpertInterpretations && InterpretationCodes.Resistant == labDrug.TestInterpretationRaw)))));

                        // Categories in which any eligible drug has a single interpretation code
                        // outside the nonsusceptible set; this count decides possible PDR.
                        var catWithNoResistanceTesting = requiredCategories.Except(exceptionCategories).Where(cat => cat.Any(categoryDrugCode => Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => {
                            if (exceptionsForOrganism != null) {
                                if ((exceptionsForOrganism.ContainsKey(org.Code) && exceptionsForOrganism[org.Code].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))
                                    || (exceptionsForOrganism.ContainsKey(org.GenusCode) && exceptionsForOrganism[org.GenusCode].Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode)))
                                {
                                    return false;
                                }
                            }
                            return true;
                        }).Where(labDrug => s_analysisLabDrugs[labDrug.DrugNumber].DrugCode == categoryDrugCode)
                        .Any(labDrug => ((Globals.s_analysisOptions.UseExpertInterpretations && resistanceCodesToExclude.Contains(labDrug.TestInterpretationExpert))
                                                || (!Globals.s_analysisOptions.UseExpertInterpretations && resistanceCodesToExclude.Contains(labDrug.TestInterpretationRaw)))))); // E.O. Where Func


                        // For "sau", hasDone becomes true when an OXA or FOX result is
                        // nonsusceptible (presumptive MRSA), and that alone is enough for the MDR
                        // label below.
                        if (presumptiveMrsa) {
                            hasDone = Globals.s_analysisCurrentLabDrugs.Skip(1).Where(labDrug => new string[] { "OXA", "FOX" }.Contains(s_analysisLabDrugs[labDrug.DrugNumber].DrugCode))
                                                                               .Any(labDrug => nonSusceptibleInterpretationCodes.Contains(Globals.s_analysisOptions.UseExpertInterpretations ? labDrug.TestInterpretationExpert : labDrug.TestInterpretationRaw));
                        }

                        // Holds the number of categories that are not excepted, e.g. 17 required
                        // with 2 excepted gives 15.
                        int numberOfExceptedCategories = requiredCategories.Count - exceptionCategories.Count;

                        // At least three tested categories are needed before any label is given;
                        // fewer leads to the insufficient-data branch.
                        if (respectedCategories.Count() >= 3) {
                            // Three nonsusceptible categories, or a hasDone OXA/FOX result, give
                            // MDR; XDR and PDR are looked at only when at least three categories
                            // are nonsusceptible, otherwise they stay empty.
                            if ((categoriesWithResistance.Count() >= 3) || hasDone) {
                                mdr = CommonFields.ResistanceProfiles.MDR;

                                if (categoriesWithResistance.Count() >= 3) {
                                    // True XDR
                                    if (respectedCategories.Count() == numberOfExceptedCategories) {
                                        // Reached when every non-excepted category was tested;
                                        // with 15 such categories, at least 15 - 2 = 13
                                        // nonsusceptible ones give true XDR.
                                        if (categoriesWithResistance.Count() >= numberOfExceptedCategories - 2) {
                                            xdr = Resources.TrueXDR;

                                            // True PDR
                                            if (categoriesWfullResistance.Count() == numberOfExceptedCategories) {
                                                // True PDR needs an exact resistant result in every
                                                // non-excepted category, 15 of 15 in that example.
                                                pdr = CommonFields.ResistanceProfiles.PDR;
                                            }
                                        }
                                    }
                                    // Possible XDR
                                    else {
                                        // When some categories are untested, the threshold uses
                                        // the tested count instead, e.g. 10 tested and 8
                                        // nonsusceptible passes 8 >= 10 - 2.
                                        if (categoriesWithResistance.Count() >= respectedCategories.Count() - 2) {
                                            xdr = Resources.PossibleXdr;

                                            // Possible PDR
                                            if (catWithNoResistanceTesting.Count() == 0) {
                                                // Possible PDR is given when no tested category
                                                // holds a code outside the nonsusceptible set.
                                                pdr = Resources.PossiblePdr;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // Insufficient Data
                        else {
                            // If only presumption of MRSA, show MDR resutl but XDR and PDR would've been insufficient as we need atelast 3 categories for both.
                            if (hasDone) {
                                mdr = CommonFields.ResistanceProfiles.MDR;
                                xdr = Resources.InsufficientData;
                                pdr = Resources.InsufficientData;
                            }
                            // All categories are insufficient
                            else {
                                // Reached whenever fewer than three categories were tested and
                                // hasDone is false, e.g. two tested categories that are both
                                // nonsusceptible still give insufficient data for all three
                                // labels.
                                mdr = Resources.InsufficientData;
                                xdr = Resources.InsufficientData;
                                pdr = Resources.InsufficientData;
                            }
                        }
                    }
                }
                #endregion Methods

                /// <summary>
                /// Holds, per organism group, a list of categories where each category is a set of
                /// drug codes, plus exception maps from organism or genus code to drug codes that
                /// are left out. A category counts once any one of its drugs qualifies.
                /// </summary>
                private class ResistanceDefinitions
                {
                    /// <summary>
                    /// The antimicrobial categories of the ECDC definitions (Magiorakos et al. 2012), by the
                    /// program's antibiotic codes, and the intrinsic resistances left out of them.
                    /// </summary>
                    static ResistanceDefinitions()
                    {
                        StaphylococcusAureus = [["GEN"], ["RIF"], ["CPT", "BPR"], ["OXA", "FOX"], ["CIP", "MFX"], ["SXT"], ["FUS"], ["VAN", "TEC", "TLV"], ["TGC"], ["CLI"], ["DAP"], ["ERY"], ["LNZ"], ["CHL"], ["FOS"], ["QDA"], ["TCY", "DOX", "MNO"]];
                        EnterococcusSpp = [["GEH"], ["STH"], ["IPM", "MEM", "DOR"], ["CIP", "LVX", "MFX"], ["VAN", "TEC"], ["TGC"], ["DAP"], ["LNZ"], ["AMP"], ["QDA"], ["DOX", "MNO"]];
                        EnterococcusSpp_Exceptions = new Dictionary<string, HashSet<string>> { ["efa"] = ["QDA"] };
                        Enterobacteriaceae = [["GEN", "TOB", "AMK", "NET"], ["CPT"], ["TZP", "TCC"], ["ETP", "IPM", "MEM", "DOR"], ["CZO", "CXM"], ["CTX", "CRO", "CAZ", "FEP"], ["FOX", "CTT"], ["CIP"], ["SXT"], ["TGC"], ["ATM"], ["AMP"], ["AMC", "SAM"], ["CHL"], ["FOS"], ["COL", "POL"], ["TCY", "DOX", "MNO"]];
                        ECO_kpn_kox = Enterobacteriaceae;
                        Enterobacteriaceae_Exceptions = new Dictionary<string, HashSet<string>> { ["kpn"] = ["AMP", "TCC"], ["kox"] = ["AMP", "TCC"], ["pmi"] = ["COL", "POL", "TCY", "DOX", "MNO", "TGC"] };
                        PseudomonasAeruginosa = [["GEN", "TOB", "AMK", "NET"], ["IPM", "MEM", "DOR"], ["CAZ", "FEP"], ["CIP", "LVX"], ["TZP", "TCC"], ["ATM"], ["FOS"], ["COL", "POL"]];
                        AcinetobacterSpp = [["GEN", "TOB", "AMK", "NET"], ["IPM", "MEM", "DOR"], ["CIP", "LVX"], ["TZP", "TCC"], ["CTX", "CRO", "CAZ", "FEP"], ["SXT"], ["SAM"], ["COL", "POL"], ["TCY", "DOX", "MNO"]];
                    }

                    #region Antimicrobial Subslasses

                    /// <summary>
                    /// Drug-code sets named for single-drug or single-class subcategories; they are
                    /// private, so only ResistanceDefinitions can read them.
                    /// </summary>
                    private static readonly HashSet<string> s_ebcAminoglycosides;

                    private static readonly HashSet<string> s_ebcCefazolin;

                    private static readonly HashSet<string> s_ebcCefuroxime;

                    private static readonly HashSet<string> s_ebcCephamycins;

                    private static readonly HashSet<string> s_ebcTigecycline;

                    private static readonly HashSet<string> s_ebcAmpicillin;

                    private static readonly HashSet<string> s_ebcAmoxicillinClavulanicAcid;

                    private static readonly HashSet<string> s_ebcAmpicillinSulbactam;

                    private static readonly HashSet<string> s_ebcColistin;

                    private static readonly HashSet<string> s_ebcTetracyclines;

                    #endregion Antimicrobial Subslasses

                    #region StaphylococcusAureus

                    /// <summary>
                    /// Category list used for organism code "sau".
                    /// </summary>
                    public static List<HashSet<string>> StaphylococcusAureus { get; private set; }

                    #endregion StaphylococcusAureus

                    #region EnterococcusSpp

                    /// <summary>
                    /// Used for genus ENT, together with EnterococcusSpp_Exceptions.
                    /// </summary>
                    public static List<HashSet<string>> EnterococcusSpp { get; private set; }

                    /// <summary>
                    /// Keys are organism or genus codes and values are the drug codes ignored for
                    /// that key, both when deciding excepted categories and when reading lab
                    /// results.
                    /// </summary>
                    public static Dictionary<string,HashSet<string>> EnterococcusSpp_Exceptions { get; private set; }

                    #endregion EnterococcusSpp

                    #region Enterbacteriaceae

                    /// <summary>
                    /// Used for organisms in group EBC that no earlier branch matched.
                    /// </summary>
                    public static List<HashSet<string>> Enterobacteriaceae { get; private set; }

                    #endregion Enterbacteriaceae

                    #region ECO_kpn_kox

                    /// <summary>
                    /// Used for kpn, kox and the codes expanded from ECO.
                    /// </summary>
                    public static List<HashSet<string>> ECO_kpn_kox { get; private set; }

                    /// <summary>
                    /// Exception map shared by ECO_kpn_kox and Enterobacteriaceae, checked under
                    /// both the organism code and the genus code.
                    /// </summary>
                    public static Dictionary<string, HashSet<string>> Enterobacteriaceae_Exceptions { get; private set; }

                    #endregion ECO_kpn_kox
                    #region PseudomonasAeruginosa

                    /// <summary>
                    /// Used for organism code "pae".
                    /// </summary>
                    public static List<HashSet<string>> PseudomonasAeruginosa { get; private set; }

                    #endregion PseudomonasAeruginosa

                    #region AcinetobacterSpp

                    /// <summary>
                    /// Used for genus AC-.
                    /// </summary>
                    public static List<HashSet<string>> AcinetobacterSpp { get; private set; }

                    #endregion AcinetobacterSpp
                }
                #endregion Resistance Profile MDR-XDR-PDR
            }
        }
    }

    #endregion SummyRoutines
}
