/*
 * One isolate record that passed the analysis criteria and the one-per-patient rule: its
 * antibiotic results are read (with the expert interpretations when the analysis uses them) and
 * it is counted by the routine of the study: RisIn for %RIS and the susceptibility summaries,
 * ScattIn for the scatterplots, AddIsolateToListing for the isolate listing,
 * ResistanceProfileListing for the resistance profiles, either for the cluster alerts,
 * CountIsolateAlerts for the isolate alerts.
 */
using System;
using System.Data.SQLite;
using System.Linq;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal static void ProcessRecord(SQLiteConnection connection, SQLiteDataReader inputReader, ref ExpertRule[] theExpertRulesThisOrganism, Organism currentRecordOrg,
            bool analysisRequiresInterpretations, bool newPatient)
        {
            if (analysisRequiresInterpretations)
            {
                GetAllAntibioticResults(inputReader, Globals.s_analysisOptions.UseExpertInterpretations, currentRecordOrg);
            }

            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                case AnalysisStudyTypes.MRIS:
                case AnalysisStudyTypes.SusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                    RisAnalysisRoutines.RisIn(inputReader);
                    break;
                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                    ScatterplotAnalysisRoutines.ScattIn(inputReader);
                    break;
                case AnalysisStudyTypes.IsolateListing:
                    IsolateListingRoutines.AddIsolateToListing(connection, inputReader);
                    break;
                case AnalysisStudyTypes.ResistanceProfiles:
                    ResistanceProfileRoutines.ResistanceProfileListing(connection, inputReader, newPatient, currentRecordOrg);
                    break;
                // A cluster study lists its isolates (with their profiles where it needs them), the listing the cluster
                // detection reads; its second pass (FinishClusterAlerts) makes only the summary
                case AnalysisStudyTypes.ClusterAlerts when !m1_AnalyzingPartTwo:
                    if (m1_ClusterAlertsNeedsProfiles)
                        ResistanceProfileRoutines.ResistanceProfileListing(connection, inputReader, newPatient, currentRecordOrg);
                    else
                        IsolateListingRoutines.AddIsolateToListing(connection, inputReader);
                    break;
                case AnalysisStudyTypes.IsolateAlerts:
                    CountIsolateAlerts(inputReader, theExpertRulesThisOrganism, currentRecordOrg);
                    break;
            }
        }

        /// <summary>
        /// Each alert rule of the analysis that applies to the isolate counts it once, at the rule's place in the
        /// combined alert rules, whose counts ExpertRules.ExpertRuleSummary writes as the rows of the alert summary.
        /// </summary>
        static void CountIsolateAlerts(SQLiteDataReader inputReader, ExpertRule[] rules, Organism currentRecordOrg)
        {
            string section = "DATA ANALYSIS";
            int[] applicable = new int[1];
            ExpertRule merged = default;
            bool printFromScreen = false;
            int panel = 0;
            bool[] implicated = null;
            ExpertRules.GetApplicableExpertRules(ref section, ref rules, ref applicable, ref merged, ref printFromScreen, ref Globals.s_labDataFields, ref m1_AnalysisLabDataFieldsOtherInfo,
                inputReader, null, currentRecordOrg, ref panel, ref Globals.s_labDrugs, ref Globals.s_analysisCurrentLabDrugs, ref s_retrieveImplicatedAntibiotics, ref implicated);
            foreach (ExpertRule rule in applicable.Skip(1).Select(n => rules[n]))
                s_expertRuleCount[Array.FindIndex(Globals.s_expertRulesAlertCombined, 1, r => r.RuleSource == rule.RuleSource && r.RuleDescriptionEnglish == rule.RuleDescriptionEnglish && r.OrganismNames == rule.OrganismNames)]++;
        }
    }
}
