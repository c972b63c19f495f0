/*
 * Writes, computes and applies expert-rule alerts for an antibiotic analysis. ExpertRuleSummary
 * inserts one row per triggered rule into the alerts summary table, with per-laboratory counts in
 * LAB_n columns. GetApplicableExpertRules tests every rule against one record, returning their
 * indices and a single merged rule. GetExpertInterpretation then walks those indices to decide
 * whether a drug's raw result is reported as "R". DefineAbxInterpretationRules builds five
 * built-in rules whose negative AbxChangeInterpretation codes (-1 to -4) are decoded in
 * GetExpertInterpretation. Throughout, arrays and lists are treated as 1-based: slot 0 is created
 * but never read.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {

        internal partial class ExpertRules
        {
            /// <summary>
            /// Inserts one summary row per expert rule that fired at least once, using
            /// s_expertRuleCount for the total and s_expertRuleByLaboratoryCount for the
            /// per-laboratory split. One prepared command is reused inside one transaction.
            /// </summary>
            public static void ExpertRuleSummary(SQLiteConnection connection)
            {
                // Build INSERT statement and parameter list
                List<string> insertColumns = new List<string>(14)
                {
                    CommonFields.AnalysisOutput.MacroName.ToUpperInvariant(),
                    "ALERT_NUM",
                    "ALERT_ORG",
                    "ALERT_TEXT",
                    "ALERT_TOT",
                    "PRIORITY",
                    "QUAL_CONT",
                    "IMP_SPECIE",
                    "IMP_RESIST",
                    "SAVE_ISOL",
                    "SEND_REF",
                    "INF_CONT",
                    "RX_COMMENT",
                    "OTHER_AL"
                };
                // Adds a LAB_n column for each laboratory slot from 1 up, skipping slot 0; with
                // four entries in s_laboratorCodesFound this yields LAB_1, LAB_2 and LAB_3. That
                // is the same range the inner loop below fills, since UBound of a one-dimensional
                // array is Count - 1.
                for (int i = 1, loopTo = s_laboratorCodesFound.Count() - 1; i <= loopTo; i++)
                    insertColumns.Add(string.Format("LAB_{0}", i));
                // Column names are bracketed so names that clash with SQL keywords still parse;
                // the parameter list keeps the same order, so column k is bound to parameter k.
                string fieldList = string.Join(", ", insertColumns.Select(f => string.Format("[{0}]", f)));
                string paramList = string.Join(", ", insertColumns.Select(f => string.Format("@{0}", f)));

                // Build a lookup: parameter name -> index into insertColumns
                var paramIndex = new Dictionary<string, int>();
                // Keys are whatever ToParameterName returns for each column. The lookups below use
                // literal keys such as "@ALERT_NUM" and "@LAB_1", so the two must agree; an
                // unmatched key throws KeyNotFoundException at the first insert.
                for (int i = 0, loopTo = insertColumns.Count - 1; i <= loopTo; i++) paramIndex.Add(insertColumns[i].ToParameterName(), i);

                // The table name is formatted into the SQL text because identifiers cannot be
                // bound as parameters; only the values go through parameters.
                using (var command = new SQLiteCommand(string.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", s_isolateAlertsSummaryTableName, fieldList, paramList), connection))
                {
                    // Parameters are added in the same order as insertColumns, so the index stored
                    // in paramIndex is also the parameter's position in command.Parameters.
                    for (int i = 0, loopTo1 = insertColumns.Count - 1; i <= loopTo1; i++) command.Parameters.Add(new SQLiteParameter(insertColumns[i].ToParameterName()));
                    // The statement is compiled once and reused for every row. Values persist
                    // between executions, so every parameter has to be reassigned on each row, or
                    // it would carry the previous rule's value.
                    command.Prepare();

                    // All rows are committed together. If an insert throws, the transaction is
                    // disposed without Commit and the partial summary is rolled back.
                    using (var transaction = connection.BeginTransaction())
                    {
                        // Rule numbers start at 1; slot 0 of s_expertRulesAlertCombined is not
                        // written out. The loop index is stored as ALERT_NUM, so the row points
                        // back to the rule's slot.
                        for (int i = 1, loopTo2 = Information.UBound(Globals.s_expertRulesAlertCombined, 1); i <= loopTo2; i++)
                        {
                            ref ExpertRule rule = ref Globals.s_expertRulesAlertCombined[i];
                            // Rules that never fired produce no row, so the summary table lists
                            // only triggered alerts.
                            if (s_expertRuleCount[i] > 0)
                            {
                                command.Parameters[paramIndex["@MACRONAME"]].Value = CALNEVIO.Globals.Analysis.MacroName;
                                command.Parameters[paramIndex["@ALERT_NUM"]].Value = i;
                                command.Parameters[paramIndex["@ALERT_ORG"]].Value = DynamicTranslator.Organism(rule.OrganismNames);
                                // Reads the same array element that rule refers to.
                                command.Parameters[paramIndex["@ALERT_TEXT"]].Value = CALNEVIO.Globals.s_expertRulesAlertCombined[i].RuleDescriptionDisplay;
                                command.Parameters[paramIndex["@ALERT_TOT"]].Value = s_expertRuleCount[i];
                                command.Parameters[paramIndex["@PRIORITY"]].Value = rule.RulePriority.DisplayText;
                                command.Parameters[paramIndex["@QUAL_CONT"]].Value = rule.QualityControlAlert;
                                command.Parameters[paramIndex["@IMP_SPECIE"]].Value = rule.ImportantSpecies;
                                command.Parameters[paramIndex["@IMP_RESIST"]].Value = rule.ImportantAbxResistance;
                                command.Parameters[paramIndex["@SAVE_ISOL"]].Value = rule.SaveIsolate;
                                command.Parameters[paramIndex["@SEND_REF"]].Value = rule.SendToReferenceLaboratory;
                                command.Parameters[paramIndex["@INF_CONT"]].Value = rule.InfectionControlAlert;
                                command.Parameters[paramIndex["@RX_COMMENT"]].Value = rule.TherapyComment;
                                command.Parameters[paramIndex["@OTHER_AL"]].Value = rule.OtherAlert;
                                // Runs over the same 1..UBound range used to build the LAB_n
                                // columns, so each LAB parameter gets a value on every row.
                                for (int j = 1, loopTo3 = Information.UBound(s_laboratorCodesFound, 1); j <= loopTo3; j++)
                                {
                                    // A zero count is stored as NULL rather than 0, leaving
                                    // laboratories without hits blank. For example, counts {3, 0}
                                    // for laboratories 1 and 2 write LAB_1 = 3 and LAB_2 = NULL.
                                    if (s_expertRuleByLaboratoryCount[i, j] > 0)
                                        command.Parameters[paramIndex[string.Format("@LAB_{0}", j)]].Value = s_expertRuleByLaboratoryCount[i, j];
                                    else
                                        command.Parameters[paramIndex[string.Format("@LAB_{0}", j)]].Value = DBNull.Value;
                                }
                                command.ExecuteNonQuery();
                            }
                        }

                        // Commit follows the whole loop, so a summary with no triggered rules
                        // still commits an empty transaction.
                        transaction.Commit();
                    }
                }
            }

            /// <summary>
            /// Returns the reported interpretation for drug TheDrugNumber: "R" if any enabled
            /// applicable rule targets that drug, otherwise the unchanged raw interpretation.
            /// TheApplicableExpertRules is expected in the form GetApplicableExpertRules produces,
            /// with slot 0 unused.
            /// </summary>
            public static string GetExpertInterpretation(ExpertRule[] TheExpertRules, int[] TheApplicableExpertRules, Drug[] TheDrugs, CurrentDrug[] TheCurrentDrugs, int TheDrugNumber)
            {
                string ReturnValue = TheCurrentDrugs[TheDrugNumber].TestInterpretationRaw;
                // With no raw result there is nothing to override, so no rule is examined and the
                // empty string is returned.
                if (string.IsNullOrEmpty(ReturnValue))
                    return string.Empty;
                // Starts at 1 because slot 0 of the applicable-rules array is a placeholder; each
                // remaining entry is an index into TheExpertRules.
                for (int i = 1, loopTo = TheApplicableExpertRules.Count() - 1; i <= loopTo; i++)
                {
                    ref ExpertRule expertRule = ref TheExpertRules[TheApplicableExpertRules[i]];
                    // A disabled rule may still be in the applicable list, but it never changes an
                    // interpretation.
                    if (expertRule.RuleEnabled)
                    {
                        // Slot 0 of AbxChangeInterpretation is skipped;
                        // DefineAbxInterpretationRules writes its code into slot 1.
                        for (int j = 1, loopTo1 = expertRule.AbxChangeInterpretation.Count() - 1; j <= loopTo1; j++)
                        {
                            int AbxChangeInterpretation = expertRule.AbxChangeInterpretation[j];
                            switch (AbxChangeInterpretation)
                            {
                                // Code -1 comes from the MRS rule and applies to any drug that
                                // IsMRSABetaLactam accepts for its code and class.
                                case -1:
                                    {
                                        if (modConfigurationRoutines.IsMRSABetaLactam(TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber].DrugCode, TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber].DrugClass))
                                        {
                                            // The first match ends the whole search, so the order
                                            // of rules and codes only decides which match stops
                                            // the loop, not the result.
                                            return "R";
                                        }

                                        break;
                                    }

                                // Code -2 is shared by ESBL-CONFIRMED and ESBL-AMPC-PROBABLE, so
                                // both rules affect the same set of drugs.
                                case -2:
                                    {
                                        if (modConfigurationRoutines.IsEsblAntibiotic(TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber].DrugClass, TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber].DrugSubClass, TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber].DrugCode))
                                        {
                                            return "R";
                                        }

                                        break;
                                    }

                                // Code -3 comes from the BLNAR-HFLU rule; the drug is tested by
                                // its code alone.
                                case -3:
                                    {
                                        if (modConfigurationRoutines.IsBlnarAntibiotic(TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber].DrugCode))
                                        {
                                            return "R";
                                        }

                                        break;
                                    }

                                // Code -4 comes from the inducible clindamycin rule; the drug is
                                // tested by its class alone.
                                case -4:
                                    {
                                        if (modConfigurationRoutines.IsMLSAntibiotic(TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber].DrugClass))
                                        {
                                            return "R";
                                        }

                                        break;
                                    }

                                default:
                                    {
                                        // A positive code names one drug number: a code of 7 sets
                                        // "R" only when the current drug's DrugNumber is 7. Zero
                                        // and negative codes other than -1 to -4 also land here
                                        // and fail the > 0 test, so they change nothing.
                                        if (AbxChangeInterpretation > 0 && AbxChangeInterpretation == TheCurrentDrugs[TheDrugNumber].DrugNumber && !string.IsNullOrEmpty(TheCurrentDrugs[TheDrugNumber].TestInterpretationRaw))
                                        {
                                            return "R";
                                        }

                                        break;
                                    }
                            }
                        }
                    }
                }

                // No rule matched, so the raw interpretation is returned as is.
                return ReturnValue;
            }

            // Obtains the rules that apply to the result - returns array of indeces of expert rules in the ExpertRules array
            public static void GetApplicableExpertRules(ref string TheCalnevioSection, ref ExpertRule[] TheExpertRules, ref int[] TheApplicableExpertRules, ref ExpertRule TheApplicableExpertRulesMerged, ref bool IfPrintFromScreen, ref DataField[] TheDataFields, ref DataFieldOtherInfo[] TheDataFieldsOtherInfo, IDataReader inputReader, Dictionary<string, object> recordValues, Organism TheOrganism, ref int TheOrganismDrugPanel, ref Drug[] TheDrugs, ref CurrentDrug[] TheCurrentDrugs, ref bool IfRetrieveImplicatedAntibiotics, ref bool[] TheImplicatedAntibiotics)
            {
                // The merged rule starts at Low priority; each applying rule can only raise the
                // priority or turn flags on, never lower them.
                var mergedRule = default(ExpertRule);
                mergedRule.Initialize();
                mergedRule.RulePriority = ExpertRule.RulePriorities.Low;
                // Slot 0 is a placeholder, so callers read applicable rule indices from 1; if no
                // rule applies, the result has only that slot.
                int[] ApplicableRules = new int[1];
                // A new all-false array with one flag per drug slot, slot 0 included, replaces
                // whatever the caller passed in. The same array goes by ref into every rule check,
                // so marks made for earlier rules stay in it.
                TheImplicatedAntibiotics = new bool[(Information.UBound(TheDrugs, 1) + 1)];
                for (int i = 1, loopTo = Information.UBound(TheExpertRules, 1); i <= loopTo; i++)
                {
                    // Every rule from index 1 is tested in turn; i is passed by ref to
                    // IfExpertRuleApplies.
                    if (IfExpertRuleApplies(ref TheCalnevioSection, ref IfPrintFromScreen, ref TheExpertRules, ref i, ref TheDataFields, ref TheDataFieldsOtherInfo, inputReader, recordValues, TheOrganism, ref TheOrganismDrugPanel, ref TheDrugs, ref TheCurrentDrugs, IfRetrieveImplicatedAntibiotics, ref TheImplicatedAntibiotics))
                    {
                        // Grows the array by one for each match and stores the rule index at the
                        // end; if rules 2 and 5 apply, the result is {0, 2, 5}.
                        Array.Resize(ref ApplicableRules, Information.UBound(ApplicableRules, 1) + 1 + 1);
                        ApplicableRules[Information.UBound(ApplicableRules, 1)] = i;
                        ref ExpertRule testRule = ref TheExpertRules[i];

                        // Update merged rule from rules that do apply
                        if (testRule.RulePriority.Value > mergedRule.RulePriority.Value)
                            mergedRule.RulePriority = testRule.RulePriority;
                        // Each flag is an OR across applying rules: once any rule sets it, later
                        // rules cannot clear it.
                        if (testRule.QualityControlAlert)
                            mergedRule.QualityControlAlert = true;
                        if (testRule.ImportantSpecies)
                            mergedRule.ImportantSpecies = true;
                        if (testRule.ImportantAbxResistance)
                            mergedRule.ImportantAbxResistance = true;
                        if (testRule.SaveIsolate)
                            mergedRule.SaveIsolate = true;
                        if (testRule.SendToReferenceLaboratory)
                            mergedRule.SendToReferenceLaboratory = true;
                        if (testRule.InfectionControlAlert)
                            mergedRule.InfectionControlAlert = true;
                        if (testRule.TherapyComment)
                            mergedRule.TherapyComment = true;
                        if (testRule.OtherAlert)
                            mergedRule.OtherAlert = true;
                    }
                }

                // Create merged rule from rules that do apply
                for (int j = 3; j >= 1; j -= 1)
                {
                    // The outer loop runs priority values 3, 2, 1, so text from higher priorities
                    // comes first. Rules A (priority 1, "X") and B (priority 3, "Y") give "Y, X".
                    for (int i = 1, loopTo1 = Information.UBound(ApplicableRules, 1); i <= loopTo1; i++)
                    {
                        ref ExpertRule testRule = ref TheExpertRules[ApplicableRules[i]];
                        // Rules whose priority Value is outside 1..3 still affect the flags and
                        // priority above, but add no text here.
                        if (testRule.RulePriority.Value == j)
                        {
                            // The separator is added only after text already exists, so the first
                            // rule with text gets no leading ", ". Each of the three strings is
                            // joined independently.
                            if (!string.IsNullOrEmpty(mergedRule.RuleDescriptionDisplay))
                                mergedRule.RuleDescriptionDisplay += ", ";
                            mergedRule.RuleDescriptionDisplay += testRule.RuleDescriptionDisplay;
                            if (!string.IsNullOrEmpty(mergedRule.RuleDescriptionEnglish))
                                mergedRule.RuleDescriptionEnglish += ", ";
                            mergedRule.RuleDescriptionEnglish += testRule.RuleDescriptionEnglish;
                            // Organism names are joined as they stand; a name shared by several
                            // rules appears once for each.
                            if (!string.IsNullOrEmpty(mergedRule.OrganismNames))
                                mergedRule.OrganismNames += ", ";
                            mergedRule.OrganismNames += testRule.OrganismNames;
                        }
                    }
                }

                // ToArray hands the caller a copy, detached from the working array.
                TheApplicableExpertRules = ApplicableRules.ToArray();
                TheApplicableExpertRulesMerged = mergedRule;
            }

            /// <summary>
            /// Builds the five built-in rules in slots 1 to 5 of a new six-slot TheExpertRules,
            /// each carrying one AbxChangeInterpretation code for GetExpertInterpretation.
            /// TheAbxInterpretationRulesEnabled and
            /// s_expertRuleModifyAbxInterpretationInsufficientInfo are indexed 1 to 5, so each
            /// needs at least six elements.
            /// </summary>
            public static void DefineAbxInterpretationRules(ref ExpertRule[] TheExpertRules, ref bool[] TheAbxInterpretationRulesEnabled)
            {
                // These locals are declared outside the rule loop and passed by ref to helpers, so
                // any value a helper leaves in them carries into the next rule.
                string CurrentOrganismName = string.Empty;
                string CurrentOrganism = string.Empty;
                string CurrentCriteria;
                string CurrentCriteriaValue = string.Empty;
                bool ExcludeIsolate = false;
                // This flag is never changed in this method, so each of the five entries written
                // below is set to true.
                bool ExpertRuleModifyAbxInterpretationInsufficientInfoCurrentRule = false;
                int JjCount = 0;
                // Six slots so rules can be stored at 1 to 5; slot 0 stays a default ExpertRule.
                TheExpertRules = new ExpertRule[6];
                for (int rule = 1; rule <= 5; rule++)
                {
                    var currentRule = default(ExpertRule);
                    currentRule.Initialize();
                    string currentRuleName = string.Empty;
                    // The position in the loop picks the rule name; the switch below then
                    // configures the rule by that name.
                    switch (rule)
                    {
                        case 1:
                            {
                                currentRuleName = "MRS";
                                break;
                            }

                        case 2:
                            {
                                currentRuleName = "ESBL-CONFIRMED";
                                break;
                            }

                        case 3:
                            {
                                currentRuleName = "ESBL-AMPC-PROBABLE";
                                break;
                            }

                        case 4:
                            {
                                currentRuleName = "BLNAR-HFLU";
                                break;
                            }

                        case 5:
                            {
                                // Rule 5 gets organisms and criteria below only if this field
                                // name, upper-cased, equals "INDUC_CLI". Otherwise it keeps only
                                // its name and enabled flag.
                                currentRuleName = CommonFields.Microbiology.InducibleClindamycinResistance;
                                break;
                            }
                    }

                    // The enabled setting is looked up by rule position, so the caller's flags
                    // must follow the order MRS, ESBL-CONFIRMED, ESBL-AMPC-PROBABLE, BLNAR-HFLU,
                    // inducible clindamycin.
                    currentRule.RuleEnabled = TheAbxInterpretationRulesEnabled[rule];
                    currentRule.RuleDescriptionEnglish = currentRuleName;
                    currentRule.RuleDescriptionDisplay = currentRuleName;
                    // Set rule by rule data
                    switch ((currentRuleName.NullSafeUpperInvariant() ?? ""))
                    {
                        // Methicillin-resistant S. aureus
                        case "MRS":
                            {
                                // The organism code, rule organism list and shared locals are
                                // handed to AddOrganismToAnalysisList by ref.
                                CurrentOrganism = "STA";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                // Antibiotic code and result condition are passed by ref to
                                // CheckExpertRuleAntibioticCriteria, with JjCount shared across
                                // every call in this method.
                                CurrentCriteria = "OXA";
                                CurrentCriteriaValue = "=R";
                                CheckExpertRuleAntibioticCriteria(ref currentRule, ref CurrentCriteria, ref CurrentCriteriaValue, ref JjCount, false);
                                CurrentCriteria = "FOX";
                                CurrentCriteriaValue = "=R";
                                CheckExpertRuleAntibioticCriteria(ref currentRule, ref CurrentCriteria, ref CurrentCriteriaValue, ref JjCount, false);
                                // Criteria restarts here as a one-slot array with slot 0 unused,
                                // and each matching lab field is appended after it.
                                currentRule.Criteria = new Criteria[1];
                                for (int LabField = 1, loopTo = Information.UBound(Globals.s_labDataFields, 1); LabField <= loopTo; LabField++)
                                {
                                    // Every lab field whose name is one of these resistance-marker
                                    // fields becomes its own criterion, so several can be added.
                                    switch (Globals.s_labDataFields[LabField].dbName ?? "")
                                    {
                                        case var case1 when case1 == (CommonFields.Microbiology.MRSA ?? ""):
                                        case var case2 when case2 == (CommonFields.Microbiology.MrsaScreeningTest ?? ""):
                                        case "OXA_SCREEN":
                                        case var case3 when case3 == (CommonFields.Microbiology.MecA_PCR ?? ""):
                                        case var case4 when case4 == (CommonFields.Microbiology.MecC_PCR ?? ""):
                                        case "PBP2A_AGGL":
                                        case "PCR_MECA":
                                        case "MECA":
                                        case "EARSS_PBP2":
                                            {
                                                Array.Resize(ref currentRule.Criteria, Information.UBound(currentRule.Criteria, 1) + 1 + 1);
                                                currentRule.Criteria[Information.UBound(currentRule.Criteria, 1)].VariableFieldNumber = LabField;
                                                // TextValues is a tab-delimited list of accepted
                                                // results, wrapped in tabs at both ends; here only
                                                // "+" is accepted.
                                                currentRule.Criteria[Information.UBound(currentRule.Criteria, 1)].TextValues = "\t+\t";
                                                break;
                                            }
                                    }
                                }

                                // With the OR operator, any one of the criteria is enough for the
                                // rule to apply.
                                currentRule.UseOrOperator = true;
                                // Two slots so the code sits at index 1, where
                                // GetExpertInterpretation starts reading.
                                currentRule.AbxChangeInterpretation = new int[2];
                                currentRule.AbxChangeInterpretation[Information.UBound(currentRule.AbxChangeInterpretation, 1)] = -1;
                                break;
                            }
                        case "ESBL-CONFIRMED":
                            {
                                // The same four organism codes are used by ESBL-AMPC-PROBABLE
                                // below.
                                CurrentOrganism = "eco";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "kpn";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "kox";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "pmi";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                for (int LabField = 1, loopTo1 = Information.UBound(Globals.s_labDataFields, 1); LabField <= loopTo1; LabField++)
                                {
                                    // Only the first lab field with the ESBL name is used, because
                                    // the loop breaks on it.
                                    if ((Globals.s_labDataFields[LabField].dbName ?? "") == (CommonFields.Microbiology.ESBL ?? ""))
                                    {
                                        // A fresh two-slot array holds the single criterion at
                                        // index 1. If no field matches, Criteria keeps whatever
                                        // Initialize set.
                                        currentRule.Criteria = new Criteria[2];
                                        currentRule.Criteria[1].VariableFieldNumber = LabField;
                                        currentRule.Criteria[1].TextValues = "\t+\t";
                                        break;
                                    }
                                }

                                currentRule.UseOrOperator = true;
                                currentRule.AbxChangeInterpretation = new int[2];
                                // The same code is used by ESBL-AMPC-PROBABLE, so both ESBL rules
                                // change the same drugs.
                                currentRule.AbxChangeInterpretation[Information.UBound(currentRule.AbxChangeInterpretation, 1)] = -2;
                                break;
                            }
                        case "ESBL-AMPC-PROBABLE":
                            {
                                CurrentOrganism = "eco";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "kpn";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "kox";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "pmi";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                // Resistance to any one of these four antibiotics can satisfy the
                                // rule, since the OR operator is set after them.
                                CurrentCriteria = "CRO";
                                CurrentCriteriaValue = "=R";
                                CheckExpertRuleAntibioticCriteria(ref currentRule, ref CurrentCriteria, ref CurrentCriteriaValue, ref JjCount, false);
                                CurrentCriteria = "CTX";
                                CurrentCriteriaValue = "=R";
                                CheckExpertRuleAntibioticCriteria(ref currentRule, ref CurrentCriteria, ref CurrentCriteriaValue, ref JjCount, false);
                                CurrentCriteria = "CAZ";
                                CurrentCriteriaValue = "=R";
                                CheckExpertRuleAntibioticCriteria(ref currentRule, ref CurrentCriteria, ref CurrentCriteriaValue, ref JjCount, false);
                                CurrentCriteria = "CPD";
                                CurrentCriteriaValue = "=R";
                                CheckExpertRuleAntibioticCriteria(ref currentRule, ref CurrentCriteria, ref CurrentCriteriaValue, ref JjCount, false);
                                currentRule.UseOrOperator = true;
                                currentRule.AbxChangeInterpretation = new int[2];
                                currentRule.AbxChangeInterpretation[Information.UBound(currentRule.AbxChangeInterpretation, 1)] = -2;
                                break;
                            }
                        case "BLNAR-HFLU":
                            {
                                // Four organism codes are handed over one after another through
                                // the shared CurrentOrganism local.
                                CurrentOrganism = "hin";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "hib";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "hxb";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "hxt";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                // Only the first lab field with the beta-lactamase name becomes a
                                // criterion, because the loop breaks on it.
                                for (int LabField = 1, loopTo2 = Information.UBound(Globals.s_labDataFields, 1); LabField <= loopTo2; LabField++)
                                {
                                    if ((Globals.s_labDataFields[LabField].dbName ?? "") == (CommonFields.Microbiology.BetaLactamase ?? ""))
                                    {
                                        Array.Resize(ref currentRule.Criteria, Information.UBound(currentRule.Criteria, 1) + 1 + 1);
                                        // The accepted value "-" goes into both TextValues
                                        // (tab-wrapped) and the display texts, so a negative
                                        // result is what this criterion tests for.
                                        CurrentCriteriaValue = "-";
                                        ref Criteria bl = ref currentRule.Criteria[Information.UBound(currentRule.Criteria, 1)];
                                        bl.VariableFieldNumber = LabField;
                                        // ExcludeIsolate is copied from the shared local as the
                                        // helper calls above last left it.
                                        bl.ExcludeIsolate = ExcludeIsolate;
                                        bl.TextValues = "\t" + CurrentCriteriaValue + "\t";
                                        bl.DisplayText = CurrentCriteriaValue;
                                        bl.DisplayTextEnglish = bl.DisplayText;
                                        break;
                                    }
                                }

                                // Unlike the other rules, UseOrOperator is not set here, so this
                                // rule keeps the operator Initialize gave it.
                                CurrentCriteria = "AMP";
                                CurrentCriteriaValue = "=NS";
                                CheckExpertRuleAntibioticCriteria(ref currentRule, ref CurrentCriteria, ref CurrentCriteriaValue, ref JjCount, false);
                                CurrentCriteria = "AMX";
                                CurrentCriteriaValue = "=NS";
                                CheckExpertRuleAntibioticCriteria(ref currentRule, ref CurrentCriteria, ref CurrentCriteriaValue, ref JjCount, false);
                                currentRule.AbxChangeInterpretation = new int[2];
                                // Code -3 makes GetExpertInterpretation test drugs with
                                // IsBlnarAntibiotic.
                                currentRule.AbxChangeInterpretation[Information.UBound(currentRule.AbxChangeInterpretation, 1)] = -3;
                                break;
                            }
                        case "INDUC_CLI":
                            {
                                // Two organism codes are added; the OR operator is set before the
                                // criteria loop but still applies to all of them.
                                CurrentOrganism = "STA";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                CurrentOrganism = "STR";
                                AddOrganismToAnalysisList(ref currentRule.Organisms, ref CurrentOrganism, ref CurrentOrganismName, ref ExcludeIsolate);
                                currentRule.UseOrOperator = true;
                                // Every lab field with one of these names becomes a criterion, so
                                // several may be appended.
                                for (int LabField = 1, loopTo3 = Information.UBound(Globals.s_labDataFields, 1); LabField <= loopTo3; LabField++)
                                {
                                    switch (Globals.s_labDataFields[LabField].dbName ?? "")
                                    {
                                        case var case9 when case9 == (CommonFields.Microbiology.InducibleClindamycinResistance ?? ""):
                                        case "MLS_DTEST":
                                        case "DTEST_ERY":
                                        case "X_MLS":
                                        case "X_MLS_IND":
                                            {
                                                Array.Resize(ref currentRule.Criteria, Information.UBound(currentRule.Criteria, 1) + 1 + 1);
                                                ref Criteria c_k = ref currentRule.Criteria[Information.UBound(currentRule.Criteria, 1)];
                                                c_k.VariableFieldNumber = LabField;
                                                c_k.ExcludeIsolate = ExcludeIsolate;
                                                // Accepts either "+" or "p"; the display text lists
                                                // the same two values joined by a comma.
                                                c_k.TextValues = "\t+\tp\t";
                                                c_k.DisplayText = "+,p";
                                                c_k.DisplayTextEnglish = c_k.DisplayText;
                                                break;
                                            }
                                    }
                                }

                                currentRule.AbxChangeInterpretation = new int[2];
                                // Code -4 makes GetExpertInterpretation test drugs with
                                // IsMLSAntibiotic.
                                currentRule.AbxChangeInterpretation[Information.UBound(currentRule.AbxChangeInterpretation, 1)] = -4;
                                break;
                            }
                    }

                    // The finished rule is copied into its slot; any rule name that matched no
                    // case is stored with only its name and enabled flag set.
                    TheExpertRules[rule] = currentRule;
                    Globals.s_expertRuleModifyAbxInterpretationInsufficientInfo[rule] = !ExpertRuleModifyAbxInterpretationInsufficientInfoCurrentRule;
                }
            }

            /// <summary>
            /// Returns the rule set names found in s_expertRulesTable; an empty table gives an
            /// empty list.
            /// </summary>
            public static List<string> RetreiveAvailableExpertRulesetNames()
            {
                var returnValue = new List<string>();
                // The view covers every row of the rules table, with no filter.
                using (var expertRuleSets = new DataView(Globals.s_expertRulesTable))
                {
                    // ToTable with distinct set to true keeps one row per rule set name, so
                    // duplicates across rules appear once.
                    using (DataTable rulesetValues = expertRuleSets.ToTable(true, CodeLookup.ExpertRuleColumns.RuleSet.ColumnName))
                    {
                        rulesetValues.DefaultView.Sort = string.Format("[{0}] ASC", CodeLookup.ExpertRuleColumns.RuleSet.ColumnName);
                        // Each distinct value is converted to a string with the Visual Basic
                        // conversion helper before it is added.
                        foreach (DataRow currentRow in rulesetValues.Rows)
                            returnValue.Add(Conversions.ToString(currentRow[CodeLookup.ExpertRuleColumns.RuleSet.ColumnName]));
                    }
                }

                return returnValue;
            }
        }
    }
}
