/*
 * Builds five fixed expert rules that, for named organism groups, test laboratory result fields
 * and drug results and then force selected drug interpretations to "R". It also picks the rules
 * that apply to one isolate, merges them, and writes a table of alert counts per rule and per
 * laboratory. DefineAbxInterpretationRules fills a 1-based rule array, with slot 0 unused, and
 * gives each rule a negative drug-change code. GetApplicableExpertRules asks IfExpertRuleApplies
 * about every rule and returns the matching indexes plus one merged rule, and
 * GetExpertInterpretation reads those indexes to turn a drug's raw result into "R".
 * ExpertRuleSummary reads counts kept in shared static arrays of modAnalysisRoutines, and
 * RetreiveAvailableExpertRulesetNames lists the distinct rule set names in the global rule table.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data;
using System.Data.SQLite;
using TorroTec;
using static TorroTec.CommonFields;
using DataColumnNames = TorroTec.CodeLookup.ExpertRuleColumns;


namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines    
    {

        #region Expert Rule Analysis

        internal partial class ExpertRules
        {
            
            #region Expert Summary
            
            //Save Expert Rule Summary to database
            public static void ExpertRuleSummary(SQLiteConnection connection)
            {
                // The column order set here drives the INSERT column list, the parameter list and
                // the name-to-index lookup, so all three stay aligned by position.
                List<string> tableColumns = new List<string>();

                tableColumns.Add(CommonFields.AnalysisOutput.MacroName.ToUpperInvariant());
                tableColumns.Add("ALERT_NUM");
                tableColumns.Add("ALERT_ORG");
                tableColumns.Add("ALERT_TEXT");
                tableColumns.Add("ALERT_TOT");
                tableColumns.Add("PRIORITY");
                tableColumns.Add("QUAL_CONT");
                tableColumns.Add("IMP_SPECIE");
                tableColumns.Add("IMP_RESIST");
                tableColumns.Add("SAVE_ISOL");
                tableColumns.Add("SEND_REF");
                tableColumns.Add("INF_CONT");
                tableColumns.Add("RX_COMMENT");
                tableColumns.Add("OTHER_AL");
                // One LAB_n column is added per laboratory code from index 1 on; slot 0 of
                // s_laboratorCodesFound is skipped, so three entries give LAB_1 and LAB_2.
                for (int i = 1; i <= (modAnalysisRoutines.s_laboratorCodesFound.Count() - 1); i++)
                {
                    tableColumns.Add(string.Format("LAB_{0}", i));
                }

                // Both lists come from the same tableColumns, so the nth bracketed column is
                // always paired with the nth "@" parameter.
                string sql_TableColumns = string.Join(", ", tableColumns.Select(f => string.Format("[{0}]", f)));
                string sql_ParameterNames = string.Join(", ", tableColumns.Select(f => string.Format("@{0}", f)));

                // Maps each parameter name to its position in the Parameters collection. The
                // lookups below use fixed "@" keys, so they must equal what ToParameterName yields
                // for these columns, or the dictionary throws KeyNotFoundException.
                Dictionary<string, int> parameterLookup = new Dictionary<string, int>();
                for (int i = 0; i <= tableColumns.Count - 1; i++)
                {
                    parameterLookup.Add(tableColumns[i].ToParameterName(), i);
                }

                string sql_InsertIsolateSummaryRow = string.Format
                (
                    "INSERT INTO [{0}] ({1}) VALUES ({2})",
                    modAnalysisRoutines.s_isolateAlertsSummaryTableName,
                    sql_TableColumns,
                    sql_ParameterNames
                );
                // The command is built and prepared once; only parameter values change from row to
                // row, which keeps the per-rule loop cheap.
                using (SQLiteCommand cmdInsertIsolateSummaryRow = new SQLiteCommand(sql_InsertIsolateSummaryRow, connection))
                {
                    for (int i = 0; i <= tableColumns.Count - 1; i++)
                    {
                        cmdInsertIsolateSummaryRow.Parameters.Add(new SQLiteParameter(tableColumns[i].ToParameterName()));
                    }
                    cmdInsertIsolateSummaryRow.Prepare();
                    // All rows go in under one transaction. If any insert throws, the using block
                    // disposes the transaction without Commit, so no partial summary is left
                    // behind.
                    using (SQLiteTransaction transaction = connection.BeginTransaction())
                    {
                        // Walks the combined alert rules from index 1; slot 0 is unused.
                        // s_expertRuleCount and s_expertRuleByLaboratoryCount must be indexed by
                        // the same rule numbers as s_expertRulesAlertCombined.
                        for (int i = 1; i <= Information.UBound(Globals.s_expertRulesAlertCombined, 1); i++)
                        {
                            ExpertRule expertRule = Globals.s_expertRulesAlertCombined[i];
                            // Rules that never fired get no row at all, so ALERT_NUM values in the
                            // table can have gaps.
                            if (modAnalysisRoutines.s_expertRuleCount[i] > 0)
                            {
                                var param = cmdInsertIsolateSummaryRow.Parameters;
                                param[parameterLookup["@MACRONAME"]].Value = Globals.Analysis.MacroName;
                                param[parameterLookup["@ALERT_NUM"]].Value = i;
                                param[parameterLookup["@ALERT_ORG"]].Value = DynamicTranslator.Organism(expertRule.OrganismNames);
                                param[parameterLookup["@ALERT_TEXT"]].Value = Globals.s_expertRulesAlertCombined[i].RuleDescriptionDisplay;
                                param[parameterLookup["@ALERT_TOT"]].Value = modAnalysisRoutines.s_expertRuleCount[i];
                                param[parameterLookup["@PRIORITY"]].Value = expertRule.RulePriority.DisplayText;
                                param[parameterLookup["@QUAL_CONT"]].Value = expertRule.QualityControlAlert;
                                param[parameterLookup["@IMP_SPECIE"]].Value = expertRule.ImportantSpecies;
                                param[parameterLookup["@IMP_RESIST"]].Value = expertRule.ImportantAbxResistance;
                                param[parameterLookup["@SAVE_ISOL"]].Value = expertRule.SaveIsolate;
                                param[parameterLookup["@SEND_REF"]].Value = expertRule.SendToReferenceLaboratory;
                                param[parameterLookup["@INF_CONT"]].Value = expertRule.InfectionControlAlert;
                                param[parameterLookup["@RX_COMMENT"]].Value = expertRule.TherapyComment;
                                param[parameterLookup["@OTHER_AL"]].Value = expertRule.OtherAlert;
                                // Sets every LAB_n parameter on every row, so no value from the
                                // previous row is left behind. Example: rule 3 with lab counts 5
                                // and 0 stores LAB_1 = 5 and LAB_2 = NULL.
                                for (int j = 1; j <= Information.UBound(modAnalysisRoutines.s_laboratorCodesFound, 1); j++)
                                {
                                    // A zero count is written as NULL rather than 0, so
                                    // laboratories without alerts for this rule show as empty
                                    // cells.
                                    if (modAnalysisRoutines.s_expertRuleByLaboratoryCount[i,j] > 0)
                                    {
                                        param[parameterLookup[string.Format("@LAB_{0}", j)]].Value
                                            = modAnalysisRoutines.s_expertRuleByLaboratoryCount[i, j];
                                    }
                                    else
                                    {
                                        param[parameterLookup[string.Format("@LAB_{0}", j)]].Value
                                            = DBNull.Value;
                                    }
                                }
                                // One row per fired rule, using the parameter values set just
                                // above.
                                cmdInsertIsolateSummaryRow.ExecuteNonQuery();
                            }
                        }
                        // Commit happens only after every fired rule has been inserted.
                        transaction.Commit();
                    }
                }
            }
            #endregion

            #region General Routines
            
            //Determine the antibiotic interpretation based on an expert rule
            public static string GetExpertInterpretation(ExpertRule[] TheExpertRules, int[] TheApplicableExpertRules, Drug[] TheDrugs, CurrentDrug[] TheCurrentDrugs, int TheDrugNumber)
            {
                string GetExpertInterpretationRet = default;
                // The raw test result is the default answer; the method only ever replaces it with
                // "R".
                GetExpertInterpretationRet = TheCurrentDrugs[TheDrugNumber].TestInterpretationRaw;
                // With no raw result there is nothing to override, so an untested drug stays blank
                // even when a rule applies.
                if (string.IsNullOrEmpty(GetExpertInterpretationRet))
                {
                    return string.Empty;
                }
                // Visits only the rules chosen by GetApplicableExpertRules, starting at index 1
                // because slot 0 of that array is unused.
                for (int i = 1, loopTo = Information.UBound(TheApplicableExpertRules, 1); i <= loopTo; i++)
                {
                    var r = TheExpertRules[TheApplicableExpertRules[i]];
                    // A disabled rule still counts as applicable elsewhere, but it never changes a
                    // drug result here.
                    if (r.RuleEnabled)
                    {
                        // Each entry of AbxChangeInterpretation is either a negative code naming a
                        // drug group test or a positive drug number. The first entry that matches
                        // returns "R" at once, so later rules are not checked.
                        for (int j = 1, loopTo1 = Information.UBound(r.AbxChangeInterpretation, 1); j <= loopTo1; j++)
                        {
                            switch (r.AbxChangeInterpretation[j])
                            {
                                // Code -1 is set by the MRS rule; it makes the drug "R" when
                                // IsMRSABetaLactam accepts its code and class.
                                case -1:
                                    {
                                        string drugCode = TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber].DrugCode;
                                        string drugClass = TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber].DrugClass;
                                        if (modConfigurationRoutines.IsMRSABetaLactam(drugCode, drugClass))
                                        {
                                            return "R";
                                        }
                                        break;
                                    }

                                // Code -2 is shared by both ESBL rules; the drug becomes "R" when
                                // IsEsblAntibiotic accepts its class, subclass and code.
                                case -2:
                                    {
                                        // The drug is reached through
                                        // TheCurrentDrugs[TheDrugNumber].DrugNumber, so
                                        // TheCurrentDrugs positions and TheDrugs indexes are two
                                        // separate numberings.
                                        ref var drug = ref TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber];
                                        {
                                            var drugClass = drug.DrugClass;
                                            var drugSubClass = drug.DrugSubClass;
                                            var drugCode = drug.DrugCode;

                                            if (modConfigurationRoutines.IsEsblAntibiotic(drugClass, drugSubClass, drugCode))
                                            {
                                                return "R";
                                            }
                                        }
                                        break;
                                    }
                                // Code -3 is set by the BLNAR-HFLU rule and tests only the drug
                                // code.
                                case -3:
                                    {
                                        ref var drug = ref TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber];
                                        {
                                            var drugCode = drug.DrugCode;

                                            if (modConfigurationRoutines.IsBlnarAntibiotic(drugCode))
                                            {
                                                return "R";
                                            }
                                        }
                                        break;
                                    }
                                // Code -4 is set by the fifth rule and tests only the drug class.
                                case -4:
                                    {
                                        ref var drug = ref TheDrugs[TheCurrentDrugs[TheDrugNumber].DrugNumber];
                                        {
                                            var drugClass = drug.DrugClass;

                                            if (modConfigurationRoutines.IsMLSAntibiotic(drugClass))
                                            {
                                                return "R";
                                            }
                                        }
                                        break;
                                    }
                                // Any other value is taken as a drug number: the rule changes
                                // exactly that drug. Example: an entry of 12 turns the result "S"
                                // into "R" only when this current drug maps to drug 12.
                                default:
                                    {
                                        if (r.AbxChangeInterpretation[j] == TheCurrentDrugs[TheDrugNumber].DrugNumber & StringType.StrCmp(TheCurrentDrugs[TheDrugNumber].TestInterpretationRaw, string.Empty, false) != 0)
                                        {
                                            return "R";
                                        }

                                        break;
                                    }
                            }
                        }
                    }
                }
                // Reached when no applicable, enabled rule covered this drug; the raw
                // interpretation is returned unchanged.
                return GetExpertInterpretationRet;
            }
            
            //Get applicable expert rules
            public static void GetApplicableExpertRules(ref string TheCalnevioSection, ref ExpertRule[] TheExpertRules, ref int[] TheApplicableExpertRules, ref ExpertRule TheApplicableExpertRulesMerged, ref bool IfPrintFromScreen, ref DataField[] TheDataFields, ref DataFieldOtherInfo[] TheDataFieldsOtherInfo, IDataReader inputReader, Dictionary<string, object> recordValues, Organism TheOrganism,
                                                ref int TheOrganismDrugPanel, ref Drug[] TheDrugs, ref CurrentDrug[] TheCurrentDrugs, ref bool IfRetrieveImplicatedAntibiotics, ref bool[] TheImplicatedAntibiotics)
            {
                // The merged rule gathers every applying rule into one: highest priority, OR of
                // all alert flags, and joined texts.
                ExpertRule applicableExpertRulesMerged = default;
                applicableExpertRulesMerged.Initialize();
                // Priority starts at Low, so an isolate that no rule fits still reports Low, and a
                // rule can only raise it.
                applicableExpertRulesMerged.RulePriority = ExpertRule.RulePriorities.Low;
                // Slot 0 stays unused; applying rule indexes are appended from index 1 on,
                // matching the 1-based loops of the callers.
                int[] applicableExpertRules = new int[1];

                
                // A fresh array sized to TheDrugs is made for each call, so flags from an earlier
                // isolate never carry over into this one.
                TheImplicatedAntibiotics = new bool[Information.UBound(TheDrugs, 1) + 1];
                for (int i = 1, loopTo = Information.UBound(TheExpertRules, 1); i <= loopTo; i++)
                {
                    // Every rule from 1 up is tested in order, so applicableExpertRules holds
                    // indexes in ascending rule order.
                    if (IfExpertRuleApplies(ref TheCalnevioSection, ref IfPrintFromScreen, ref TheExpertRules, ref i, ref TheDataFields, ref TheDataFieldsOtherInfo, inputReader, recordValues, TheOrganism, ref TheOrganismDrugPanel, ref TheDrugs, ref TheCurrentDrugs, IfRetrieveImplicatedAntibiotics, ref TheImplicatedAntibiotics))
                    {
                        // Grows the array by one and stores the rule index in the new last slot.
                        // Example: rules 2 and 4 apply, giving {0, 2, 4}.
                        Array.Resize(ref applicableExpertRules, Information.UBound(applicableExpertRules, 1) + 1 + 1);
                        applicableExpertRules[Information.UBound(applicableExpertRules, 1)] = i;

                        // calculate merged rule for item
                        ref ExpertRule r = ref TheExpertRules[i];
                        // retain highest priority
                        if (r.RulePriority.Value > applicableExpertRulesMerged.RulePriority.Value)
                        {
                            // The whole priority value is copied, not just its number, so
                            // DisplayText follows the winning rule.
                            applicableExpertRulesMerged.RulePriority = r.RulePriority;
                        }

                        // true wins all
                        if (r.QualityControlAlert)
                        {
                            // Each flag below is OR-ed: it becomes true if any applying rule sets
                            // it and is never turned back to false.
                            applicableExpertRulesMerged.QualityControlAlert = true;
                        }
                        if (r.ImportantSpecies)
                        {
                            applicableExpertRulesMerged.ImportantSpecies = true;
                        }
                        if (r.ImportantAbxResistance)
                        {
                            applicableExpertRulesMerged.ImportantAbxResistance = true;
                        }
                        if (r.SaveIsolate)
                        {
                            applicableExpertRulesMerged.SaveIsolate = true;
                        }
                        if (r.SendToReferenceLaboratory)
                        {
                            applicableExpertRulesMerged.SendToReferenceLaboratory = true;
                        }
                        if (r.InfectionControlAlert)
                        {
                            applicableExpertRulesMerged.InfectionControlAlert = true;
                        }
                        if (r.TherapyComment)
                        {
                            applicableExpertRulesMerged.TherapyComment = true;
                        }
                        if (r.OtherAlert)
                        {
                            applicableExpertRulesMerged.OtherAlert = true;
                        }
                    }
                }
                // Priority values 3, 2, 1 are walked from highest to lowest, so texts of
                // higher-priority rules come first. Example: rule 2 at priority 1 and rule 4 at
                // priority 3 give "text4, text2". A rule whose priority value is outside 1 to 3
                // adds no text.
                for (int i = 3, loopTo1 = 1; i >= loopTo1; i += -1)
                {
                    for (int j = 1, loopTo2 = Information.UBound(applicableExpertRules, 1); j <= loopTo2; j++)
                    {
                        ref ExpertRule r = ref TheExpertRules[applicableExpertRules[j]];
                        if (r.RulePriority.Value == i)
                        {
                            // A separator is added only once something is already there, so the
                            // joined text never starts with ", ".
                            if (!string.IsNullOrEmpty(applicableExpertRulesMerged.RuleDescriptionDisplay))
                            {
                                applicableExpertRulesMerged.RuleDescriptionDisplay += ", ";
                            }
                            applicableExpertRulesMerged.RuleDescriptionDisplay += r.RuleDescriptionDisplay;

                            if (!string.IsNullOrEmpty(applicableExpertRulesMerged.RuleDescriptionEnglish))
                            {
                                applicableExpertRulesMerged.RuleDescriptionEnglish += ", ";
                            }
                            applicableExpertRulesMerged.RuleDescriptionEnglish += r.RuleDescriptionEnglish;

                            if (!string.IsNullOrEmpty(applicableExpertRulesMerged.OrganismNames))
                            {
                                applicableExpertRulesMerged.OrganismNames += ", ";
                            }
                            applicableExpertRulesMerged.OrganismNames += r.OrganismNames;
                        }
                    }
                }

                // The results reach the caller only here, after both passes; on a throw the
                // caller's arrays and merged rule keep their old values.
                TheApplicableExpertRules = applicableExpertRules.ToArray();
                TheApplicableExpertRulesMerged = applicableExpertRulesMerged;
            }

            // define each abx interpretation rule
            public static void DefineAbxInterpretationRules(ref ExpertRule[] TheExpertRules, ref bool[] TheAbxInterpretationRulesEnabled)
            {
                // These working values are declared once and reused for all five rules, so each
                // rule's section sets drugCode and drugCriteria afresh before every call.
                string organismList = string.Empty, drugCode = string.Empty, drugCriteria = string.Empty;
                bool ifExcludeIsolate = false, ifESBLTests = false;
                int numDistinctAbx = 0;


                TheExpertRules = new ExpertRule[5 + 1];
                for (int i = 1; i <= 5; i++)
                {
                    var r = new ExpertRule();
                    r.Initialize();

                    string ruleOptionName = string.Empty;
                    // The rule number fixes its name, and the name then picks the setup branch
                    // below, so rule order here sets each rule's index for the other methods.
                    switch (i)
                    {
                        case 1:
                            {
                                ruleOptionName = "MRS";
                                break;
                            }

                        case 2:
                            {
                                ruleOptionName = "ESBL-CONFIRMED";
                                break;
                            }

                        case 3:
                            {
                                ruleOptionName = "ESBL-AMPC-PROBABLE";
                                break;
                            }

                        case 4:
                            {
                                ruleOptionName = "BLNAR-HFLU";
                                break;
                            }

                        case 5:
                            {
                                ruleOptionName = Microbiology.InducibleClindamycinResistance;
                                break;
                            }
                    }
                    // Enabling comes from the caller's flags; a disabled rule is still fully
                    // built, so the rule array always has the same shape.
                    r.RuleEnabled = TheAbxInterpretationRulesEnabled[i];
                    r.RuleDescriptionEnglish = ruleOptionName;
                    r.RuleDescriptionDisplay = ruleOptionName;

                    // Matching is on the upper-cased name. The fifth rule's name comes from a
                    // constant, so its setup runs only when that constant matches the "INDUC_CLI"
                    // label.
                    switch (ruleOptionName.NullSafeUpperInvariant())
                    {
                        case "MRS":
                            {
                                string organism = "STA";
                                bool excludeOrganism = false;
                                // Adds the organism group "STA" to the rule, as an include rather
                                // than an exclude.
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);

                                // Each call adds one drug condition to the rule: here OXA or FOX
                                // tested as "=R".
                                drugCode = "OXA";
                                drugCriteria = "=R";
                                CheckExpertRuleAntibioticCriteria(ref r, ref drugCode, ref drugCriteria, ref numDistinctAbx, false);
                                drugCode = "FOX";
                                drugCriteria = "=R";
                                CheckExpertRuleAntibioticCriteria(ref r, ref drugCode, ref drugCriteria, ref numDistinctAbx, false);

                                // Starts a new criteria array with only the unused slot 0;
                                // result-field conditions are appended below.
                                r.Criteria = new Criteria[1];

                                // Searches all laboratory data fields by database name and adds
                                // one criterion for each field in the list, so a dataset with none
                                // of them gets no field criteria for this rule.
                                for (int j = 1; j <= Information.UBound(Globals.s_labDataFields, 1); j++)
                                {
                                    string fieldName = Globals.s_labDataFields[j].dbName ?? string.Empty;
                                    if (fieldName == Microbiology.MRSA
                                        || fieldName == Microbiology.MrsaScreeningTest
                                        || fieldName == "OXA_SCREEN"
                                        || fieldName == Microbiology.MecA_PCR
                                        || fieldName == Microbiology.MecC_PCR
                                        || fieldName == "PBP2A_AGGL"
                                        || fieldName == "PCR_MECA"
                                        || fieldName == "MECA"
                                        || fieldName == "EARSS_PBP2")
                                    {
                                        Array.Resize(ref r.Criteria, Information.UBound(r.Criteria, 1) + 1 + 1);
                                        r.Criteria[Information.UBound(r.Criteria, 1)].VariableFieldNumber = j;
                                        // TextValues is a tab-delimited list of accepted values,
                                        // here just "+", wrapped in tabs on both sides.
                                        r.Criteria[Information.UBound(r.Criteria, 1)].TextValues = "\t+\t";
                                    }
                                }
                                // Conditions are joined with OR, so any single positive field or
                                // drug condition is enough for the rule to fit.
                                r.UseOrOperator = true;
                                // A two-slot array: slot 0 unused and slot 1 holding the code that
                                // GetExpertInterpretation reads.
                                r.AbxChangeInterpretation = new int[1 + 1];
                                r.AbxChangeInterpretation[r.AbxChangeInterpretation.Length - 1] = -1;
                                break;
                            }

                        case "ESBL-CONFIRMED":
                            {
                                // esbl confirmed
                                string organism = "eco";
                                bool excludeOrganism = false;
                                // The same four organism groups are used by both ESBL rules.
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "kpn";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "kox";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "pmi";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);

                                // Only the first field named ESBL is used; the loop stops there
                                // and that field becomes criterion 1 in a fresh two-slot array.
                                for (int j = 1; j <= Information.UBound(Globals.s_labDataFields, 1); j++)
                                {
                                    string fieldName = Globals.s_labDataFields[j].dbName ?? string.Empty;
                                    if (fieldName == Microbiology.ESBL)
                                    {
                                        // Assigning a new array drops any criteria the rule held
                                        // before.
                                        r.Criteria = new Criteria[2];
                                        r.Criteria[1].VariableFieldNumber = j;
                                        r.Criteria[1].TextValues = "\t+\t";
                                        break;
                                    }
                                }
                                r.UseOrOperator = true;
                                r.AbxChangeInterpretation = new int[1 + 1];
                                r.AbxChangeInterpretation[r.AbxChangeInterpretation.Length - 1] = -2;
                                break;
                            }

                        case "ESBL-AMPC-PROBABLE":
                            {
                                // esbl probable
                                string organism = "eco";
                                bool excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "kpn";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "kox";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "pmi";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);

                                // Four drug conditions, each "=R"; under OR any one of them is
                                // enough.
                                drugCode = "CRO";
                                drugCriteria = "=R";
                                CheckExpertRuleAntibioticCriteria(ref r, ref drugCode, ref drugCriteria, ref numDistinctAbx, false);
                                drugCode = "CTX";
                                drugCriteria = "=R";
                                CheckExpertRuleAntibioticCriteria(ref r, ref drugCode, ref drugCriteria, ref numDistinctAbx, false);
                                drugCode = "CAZ";
                                drugCriteria = "=R";
                                CheckExpertRuleAntibioticCriteria(ref r, ref drugCode, ref drugCriteria, ref numDistinctAbx, false);
                                drugCode = "CPD";
                                drugCriteria = "=R";
                                CheckExpertRuleAntibioticCriteria(ref r, ref drugCode, ref drugCriteria, ref numDistinctAbx, false);
                                // Both ESBL rules share code -2, so either one sends drugs
                                // accepted by IsEsblAntibiotic to "R".
                                r.UseOrOperator = true;
                                r.AbxChangeInterpretation = new int[1 + 1];
                                r.AbxChangeInterpretation[r.AbxChangeInterpretation.Length - 1] = -2;
                                break;
                            }

                        case "BLNAR-HFLU":
                            {
                                // blnar-hflu
                                string organism = "hin";
                                bool excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "hib";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "hxb";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "hxt";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);

                                // Adds a single criterion for the first beta-lactamase field
                                // found, accepting only "-".
                                for (int j = 1; j <= Information.UBound(Globals.s_labDataFields, 1); j++)
                                {
                                    string fieldName = Globals.s_labDataFields[j].dbName ?? string.Empty;
                                    if (fieldName == Microbiology.BetaLactamase)
                                    {
                                        // The criterion is appended after any that exist and then
                                        // filled through a ref, so the change lands in the array
                                        // element itself.
                                        Array.Resize(ref r.Criteria, Information.UBound(r.Criteria, 1) + 1 + 1);
                                        var p = "-";
                                        ref Criteria c = ref r.Criteria[r.Criteria.Length - 1];
                                        c.VariableFieldNumber = j;
                                        c.ExcludeIsolate = ifExcludeIsolate;
                                        c.TextValues = "\t" + p + "\t";
                                        c.DisplayText = p;
                                        c.DisplayTextEnglish = c.DisplayText;
                                        break;
                                    }
                                }
                                // The ampicillin and amoxicillin conditions test "=NS". Unlike the
                                // other rules, UseOrOperator is not set to true here.
                                drugCode = "AMP";
                                drugCriteria = "=NS";
                                CheckExpertRuleAntibioticCriteria(ref r, ref drugCode, ref drugCriteria, ref numDistinctAbx, false);
                                drugCode = "AMX";
                                drugCriteria = "=NS";
                                CheckExpertRuleAntibioticCriteria(ref r, ref drugCode, ref drugCriteria, ref numDistinctAbx, false);
                                // Code -3 makes GetExpertInterpretation send drugs accepted by
                                // IsBlnarAntibiotic to "R".
                                r.AbxChangeInterpretation = new int[1 + 1];
                                r.AbxChangeInterpretation[r.AbxChangeInterpretation.Length - 1] = -3;
                                break;
                            }

                        // Adds the organism groups "STA" and "STR" and joins all conditions with
                        // OR.
                        case "INDUC_CLI":
                            {
                                string organism = "STA";
                                bool excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                organism = "STR";
                                excludeOrganism = false;
                                modAnalysisRoutines.AddOrganismToAnalysisList(ref r.Organisms, ref organism, ref organismList, ref excludeOrganism);
                                r.UseOrOperator = true;

                                // Adds one criterion for each field whose database name is in the
                                // list, so several matching fields give several criteria.
                                for (int j = 1; j <= Information.UBound(Globals.s_labDataFields, 1); j++)
                                {
                                    string fieldName = Globals.s_labDataFields[j].dbName ?? string.Empty;
                                    if (fieldName == Microbiology.InducibleClindamycinResistance
                                        || fieldName == "MLS_DTEST"
                                        || fieldName == "DTEST_ERY"
                                        || fieldName == "X_MLS"
                                        || fieldName == "X_MLS_IND")
                                    {
                                        Array.Resize(ref r.Criteria, Information.UBound(r.Criteria, 1) + 1 + 1);
                                        {
                                            ref Criteria c = ref r.Criteria[r.Criteria.Length - 1];
                                            c.VariableFieldNumber = j;
                                            c.ExcludeIsolate = ifExcludeIsolate;
                                            // Accepts either "+" or "p" as a positive value;
                                            // DisplayText shows the same two values separated by a
                                            // comma.
                                            c.TextValues = "\t+\tp\t";
                                            c.DisplayText = "+,p";
                                            c.DisplayTextEnglish = c.DisplayText;
                                        }
                                    }
                                }
                                // Code -4 makes GetExpertInterpretation send drugs accepted by
                                // IsMLSAntibiotic to "R".
                                r.AbxChangeInterpretation = new int[1 + 1];
                                r.AbxChangeInterpretation[r.AbxChangeInterpretation.Length - 1] = -4;
                                break;
                            }
                    }
                    // The rule is built in the local r and becomes part of TheExpertRules only
                    // through this assignment.
                    TheExpertRules[i] = r;
                    Globals.s_expertRuleModifyAbxInterpretationInsufficientInfo[i] = !ifESBLTests;
                }
            }

            //Retreive available rule sets from global config
            public static List<string> RetreiveAvailableExpertRulesetNames()
            {
                // An empty rule table gives an empty list, not null.
                List<string> outputList = new List<string>();

                // The view and the table made from it are temporary copies and are disposed after
                // the names are read.
                using (DataView view = new DataView(Globals.s_expertRulesTable))
                {
                    // Passing true to ToTable keeps only distinct rows of the single RuleSet
                    // column, so each rule set name appears once.
                    using (DataTable table = view.ToTable
                    (
                        true,
                        DataColumnNames.RuleSet.ColumnName
                    ))
                    {
                        // Sorting is on the new table's default view; the foreach below reads that
                        // view, so names come out in ascending order.
                        table.DefaultView.Sort = string.Format
                        (
                            "[{0}] ASC",
                            DataColumnNames.RuleSet.ColumnName
                        );
                        // Each value is converted with Conversions.ToString before it is added, so
                        // the list holds strings whatever the column's type.
                        foreach (DataRowView row in table.DefaultView)
                        {
                            outputList.Add
                            (
                                Conversions.ToString
                                (
                                    row
                                    [
                                        DataColumnNames.RuleSet.ColumnName
                                    ]
                                )
                            );
                        }
                    }
                }

                return outputList;
            }

            #endregion

        }
        #endregion

    }
}
