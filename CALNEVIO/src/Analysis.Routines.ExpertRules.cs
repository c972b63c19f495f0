/*
 * Converts expert rules between their stored text, a translated display text and a macro file of
 * "Name = value" lines, and checks rules as they are read back in. TranslateExpertRules splits
 * each English rule description on ':', '&', '=' and the 'and'/'or' joiners, and passes each piece
 * through the TorroTec dynamic translator to build RuleDescriptionDisplay. SaveExpertRules writes
 * one block per rule that is not pre-defined, and hands organisms, isolate criteria and abridged
 * drug criteria to the SaveMacroExpertRule helpers. When reading,
 * AdjustExpertAntibioticParameterText splits a line at its comparison sign and
 * CheckExpertRuleAntibioticCriteria adds drug criteria to the rule being built.
 * CheckAndSaveExpertRule then appends that rule only if it passes the checks for its type and file
 * format. Arrays are walked from index 1 to UBound, so slot 0 is never read as a rule, organism or
 * criterion.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Runtime;
using System.Text.RegularExpressions;
using TorroTec;
using DataTable = System.Data.DataTable;
using DateTime = System.DateTime;
using VB = Microsoft.VisualBasic;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        internal partial class ExpertRules
        {
            /// <summary>
            /// Rebuilds RuleDescriptionDisplay for every rule from index 1 and leaves
            /// RuleDescriptionEnglish unchanged. A description such as "Res: A or B = R &amp; C =
            /// S" is split into an optional result before the colon and criteria sets separated by
            /// '&amp;'. Each set is translated, the sets are rejoined with " &amp; ", and "result:
            /// " is put in front when a result was found.
            /// </summary>
            public static void TranslateExpertRules(ref ExpertRule[] TheExpertRules)
            {
                // InStr positions are 1-based, so 0 means the searched text was not found.
                int i, PosColon, NumParse, k, PosEquals, PosOpenParen, PosCloseParen;
                // Antibiotics is reused within a set: it first holds the split around '=', and is
                // then overwritten with the individual antibiotic names.
                string[] Antibiotics = Array.Empty<string>();

                string[] ruleComps = Array.Empty<string>();
                string[] criteriaSets = Array.Empty<string>();


                for (int j = 1, loopTo = VB.Information.UBound(TheExpertRules, 1); j <= loopTo; j++) // skip first record
                {
                    // The method works on a local copy of the English text; the rule itself
                    // changes only when RuleDescriptionDisplay is assigned at the end.
                    string t = TheExpertRules[j].RuleDescriptionEnglish;
                    string ruleResult = string.Empty;
                    PosColon = VB.Strings.InStr(t, ":");

                    // Only a colon marks a result part. Without one, ruleResult stays empty and no
                    // "result: " prefix is added.
                    if (PosColon > 0)
                    {
                        // NumParse is passed by ref to every parse call, so it is reset to 0
                        // before each one.
                        NumParse = 0;
                        TorroTec.Misc.ParseDelimitedLine(t, ":", false, ref NumParse, ref ruleComps);
                        // The text before the colon is taken as the result and passed first
                        // through DynamicTranslator.Organism and then through
                        // DynamicTranslator.ExpertRule.
                        ruleResult = ruleComps[1];
                        ruleResult = TorroTec.DynamicTranslator.ExpertRule(TorroTec.DynamicTranslator.Organism(ruleResult));

                        // Mid is 1-based, so PosColon + 1 starts just after the first colon. For
                        // "Res: X = S", this step and the Trim that follows leave "X = S".
                        t = VB.Strings.Mid(t, PosColon + 1);
                        t = t.Trim();
                    }

                    NumParse = 0;
                    // The remaining criteria are split on '&'. Each set is handled in turn and
                    // appended to sTemp.
                    TorroTec.Misc.ParseDelimitedLine(t, "&", false, ref NumParse, ref criteriaSets);
                    // sAntibiotics is cleared at the start of each "=" criteria set, so only that
                    // set's antibiotic text is appended. Keep this in mind
                    // before changing the order of resets.
                    string sAntibiotics = string.Empty;
                    // sTemp collects the display text of every set in the rule. sAntibiotics holds
                    // only the antibiotic part of the set being processed.
                    string sTemp = string.Empty;

                    var loopTo1 = Microsoft.VisualBasic.Information.UBound(criteriaSets, 1);
                    for (i = 1; i <= loopTo1; i++)
                    {
                        // Sets take one of three forms: an "antibiotics = value" test, an "and"
                        // list that mentions meningitis, or any other text, which is translated as
                        // a whole.
                        PosEquals = Microsoft.VisualBasic.Strings.InStr(criteriaSets[i], "=");

                        if (PosEquals > 0)
                        {
                            NumParse = 0;
                            // Antibiotics[1], the text left of '=', is the antibiotic list. The
                            // right side is taken separately below, using PosEquals.
                            TorroTec.Misc.ParseDelimitedLine(criteriaSets[i], "=", false, ref NumParse, ref Antibiotics);

                            // s is the value after the first '=', for example "R" or "R (name)".
                            string s = Microsoft.VisualBasic.Strings.Mid(criteriaSets[i], PosEquals + 1).Trim();
                            PosOpenParen = Microsoft.VisualBasic.Strings.InStr(s, "(");
                            PosCloseParen = Microsoft.VisualBasic.Strings.InStr(s, ")");
                            // When an opening '(' is followed later by ')', only the text before
                            // '(' is translated and the name inside the brackets is kept
                            // unchanged. Any text after ')' is dropped. For "R (E. coli)",
                            // PosOpenParen is 3 and PosCloseParen is 11, so organismName is Mid(s,
                            // 4, 7) = "E. coli" and s becomes the translated "R" followed by " (E.
                            // coli)".
                            if (PosOpenParen > 0 && PosCloseParen > PosOpenParen)
                            {
                                string organismName = Microsoft.VisualBasic.Strings.Mid(s, PosOpenParen + 1, PosCloseParen - PosOpenParen - 1).Trim();
                                s = TorroTec.DynamicTranslator.ExpertRule(Microsoft.VisualBasic.Strings.Left(s, PosOpenParen - 1).Trim()) + " (" + organismName + ")";
                            }
                            else
                            {
                                s = TorroTec.DynamicTranslator.ExpertRule(s);
                            }

                            string Operator;
                            // The joiner is "or" if the antibiotic list contains " or " anywhere,
                            // and "and" otherwise. A list that mixes both is split only on " or ",
                            // so any " and " pieces stay whole.
                            if (Microsoft.VisualBasic.Strings.InStr(Antibiotics[1], " or ") > 0)
                            {
                                Operator = "or";
                            }
                            else
                            {
                                Operator = "and";
                            }

                            NumParse = 0;
                            // Antibiotics[1] is read as the argument before the call replaces the
                            // array with the separate antibiotic names, so the earlier split
                            // around '=' is lost at this point.
                            TorroTec.Misc.ParseDelimitedLine(Antibiotics[1], " " + Operator + " ", false, ref NumParse, ref Antibiotics);
                            sAntibiotics = string.Empty;
                            int numAntibioticsCriteria2 = Microsoft.VisualBasic.Information.UBound(Antibiotics, 1);
                            var loopTo2 = numAntibioticsCriteria2;
                            // Each name is translated and the names are rejoined with the same
                            // operator, with no joiner after the last one. For example, "A and B"
                            // becomes the translated A, then " and ", then the translated B.
                            for (k = 1; k <= loopTo2; k++)
                            {
                                string atbValue = TorroTec.DynamicTranslator.Antibiotic(Antibiotics[k]);
                                sAntibiotics += atbValue;
                                if (k < Microsoft.VisualBasic.Information.UBound(Antibiotics, 1))
                                {
                                    sAntibiotics += " " + Operator + " ";
                                }
                            }
                            // Appends this set as "antibiotics = value", for example "A or B = R".
                            sTemp = sTemp + sAntibiotics + " = " + s;
                        }
                        else if (Microsoft.VisualBasic.Strings.InStr(criteriaSets[i], " and ") > 0 && Microsoft.VisualBasic.Strings.InStr(1, criteriaSets[i], "meningitis", Microsoft.VisualBasic.CompareMethod.Text) > 0)
                        {
                            sTemp = string.Empty;
                            sAntibiotics = string.Empty;
                            NumParse = 0;
                            TorroTec.Misc.ParseDelimitedLine(criteriaSets[i], " and ", false, ref NumParse, ref Antibiotics);
                            int numAntibioticsCriteria2 = Microsoft.VisualBasic.Information.UBound(Antibiotics, 1);
                            var loopTo3 = numAntibioticsCriteria2;
                            for (k = 1; k <= loopTo3; k++)
                            {
                                string atbValue = TorroTec.DynamicTranslator.Antibiotic(Antibiotics[k]);
                                sAntibiotics += atbValue;
                                if (k < Microsoft.VisualBasic.Information.UBound(Antibiotics, 1))
                                    sAntibiotics += " + ";
                            }
                            sTemp += sAntibiotics;
                        }
                        else
                            sTemp += TorroTec.DynamicTranslator.ExpertRule(criteriaSets[i]);

                        // " & " goes between sets but not after the last one, so three sets get
                        // two joiners.
                        if (i < Microsoft.VisualBasic.Information.UBound(criteriaSets, 1))
                            sTemp = sTemp + " & ";
                    }

                    string displayText = string.Empty;
                    // Without a result the display text is just the criteria text. With a result
                    // it reads "result: criteria".
                    if (!string.IsNullOrEmpty(ruleResult)) displayText = ruleResult + ": ";
                    displayText += sTemp;
                    TheExpertRules[j].RuleDescriptionDisplay = displayText;
                }
            }

            /// <summary>
            /// Writes "text = value" only when the value differs from the default, treating null as
            /// empty, so settings left at their default are not written to the file. When no
            /// default is given, any non-empty value is written and an empty or null value is
            /// skipped.
            /// </summary>
            static void SaveMacroExpertRuleParameter(StreamWriter outputStreamWriter, string theParameterText, string theParameter, string theDefaultParameter = "")
            {
                if ((theParameter ?? "") != (theDefaultParameter ?? ""))
                    outputStreamWriter.WriteLine(string.Format("{0} = {1}", theParameterText, theParameter));
            }

            /// <summary>
            /// For each rule from index 1, writes a blank line followed by its parameters. A rule
            /// whose RuleSource, upper-cased, is "PRE-DEFINED" gets only the blank line. Each rule
            /// block is written in this order: header parameters for the save type, organisms,
            /// isolate criteria and flags, abridged criteria from the first drug criteria set, then
            /// trailing parameters for the save type. theSaveType selects "ALERT RULES" or
            /// "SELECTIVE ANTIBIOTIC REPORTING RULES"; any other value writes only the shared
            /// middle part.
            /// </summary>
            static void SaveExpertRules(StreamWriter outputStream, ExpertRule[] theExpertRules, string theSaveType, Analysis a)
            {
                int j;
                bool excludeQC, excludeScreening, orCriteria;

                for (int i = 1, loopTo = Microsoft.VisualBasic.Information.UBound(theExpertRules, 1); i <= loopTo; i++)
                {
                    outputStream.WriteLine();
                    ref ExpertRule r = ref theExpertRules[i];
                    if (r.RuleSource.NullSafeUpperInvariant() != "PRE-DEFINED")
                    {
                        // The rule's lists are turned into arrays for the helpers, which read them
                        // from index 1.
                        Organism[] organisms = r.Organisms.ToArray();
                        excludeQC = r.ExcludeQC;
                        excludeScreening = r.ExcludeScreening;
                        orCriteria = r.UseOrOperator;

                        Criteria[] criteria = r.Criteria.ToArray();
                        // Only DrugCriteriaSets[1] is written here; this method saves no other
                        // drug criteria sets.
                        Criteria[] drugCriteriaAbridged = r.DrugCriteriaSets[1].DrugCriteriaAbridged.ToArray();
                        // A null save type is treated as empty and matches neither case.
                        switch (theSaveType ?? "")
                        {
                            case "ALERT RULES":
                                {
                                    ref ExpertRule tempRule17 = ref theExpertRules[i];
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule set", tempRule17.RuleSource, string.Empty);
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule short", tempRule17.RuleDescriptionShort, string.Empty);
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule description", tempRule17.RuleDescriptionEnglish, string.Empty);
                                    // "disabled" is written as the inverse of RuleEnabled. An
                                    // enabled rule gives "False", which equals the default, so no
                                    // line is written for it.
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule disabled", (!tempRule17.RuleEnabled).ToString(), false.ToString());
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule priority", tempRule17.RulePriority.Code, false.ToString());
                                    break;
                                }

                            case "SELECTIVE ANTIBIOTIC REPORTING RULES":
                                {
                                    ref ExpertRule tempRule19 = ref theExpertRules[i];
                                    // A panel index of 0 or less means there is no panel and
                                    // nothing is written. A positive index must be valid for
                                    // Globals.s_profileNames.
                                    if (tempRule19.AbxSelectivePanel > 0)
                                        SaveMacroExpertRuleParameter(outputStream, "Antibiotic panel", Globals.s_profileNames[tempRule19.AbxSelectivePanel], string.Empty);
                                    break;
                                }
                        }

                        SaveMacroExpertRuleOrganisms(outputStream, organisms);
                        SaveMacroExpertRuleCriteria(outputStream, a, criteria, excludeQC, excludeScreening, orCriteria);
                        SaveMacroExpertRuleDrugCriteriaAbridged(outputStream, drugCriteriaAbridged);
                        switch (theSaveType ?? "")
                        {
                            case "ALERT RULES":
                                {
                                    ref ExpertRule tempRule23 = ref theExpertRules[i];
                                    // alerts is built as a comma-separated list. Each flag adds ",
                                    // " before its label unless alerts is still empty, so the
                                    // first label has no leading comma.
                                    string alerts = string.Empty;
                                    if (tempRule23.QualityControlAlert)
                                    {
                                        // The quality control entry is "Quality control alert-"
                                        // followed by the problem label. Problem codes 0 to 3
                                        // select the four labels below; any other code leaves the
                                        // entry ending in "-".
                                        alerts = VB.CompilerServices.Conversions.ToString(VB.CompilerServices.Operators.ConcatenateObject(VB.CompilerServices.Operators.ConcatenateObject(VB.CompilerServices.Operators.ConcatenateObject(alerts, VB.Interaction.IIf(string.IsNullOrEmpty(alerts), string.Empty, ", ")), "Quality control alert"), "-"));
                                        switch (tempRule23.QualityControlProblem)
                                        {
                                            case 0:
                                                {
                                                    alerts += "Rare susceptible";
                                                    break;
                                                }

                                            case 1:
                                                {
                                                    alerts += "Rare resistant";
                                                    break;
                                                }

                                            case 2:
                                                {
                                                    alerts += "Rare pattern";
                                                    break;
                                                }

                                            case 3:
                                                {
                                                    alerts += "Other problem";
                                                    break;
                                                }
                                        }
                                    }

                                    // The remaining flags are appended in a fixed order. For
                                    // example, setting only ImportantSpecies and SaveIsolate gives
                                    // "Important species, Save isolate".
                                    if (tempRule23.ImportantSpecies)
                                        alerts = VB.CompilerServices.Conversions.ToString(VB.CompilerServices.Operators.ConcatenateObject(VB.CompilerServices.Operators.ConcatenateObject(alerts, VB.Interaction.IIf(string.IsNullOrEmpty(alerts), string.Empty, ", ")), "Important species"));
                                    if (tempRule23.ImportantAbxResistance)
                                        alerts = VB.CompilerServices.Conversions.ToString(VB.CompilerServices.Operators.ConcatenateObject(VB.CompilerServices.Operators.ConcatenateObject(alerts, VB.Interaction.IIf(string.IsNullOrEmpty(alerts), string.Empty, ", ")), "Important resistance"));
                                    if (tempRule23.SaveIsolate)
                                        alerts = VB.CompilerServices.Conversions.ToString(VB.CompilerServices.Operators.ConcatenateObject(VB.CompilerServices.Operators.ConcatenateObject(alerts, VB.Interaction.IIf(string.IsNullOrEmpty(alerts), string.Empty, ", ")), "Save isolate"));
                                    if (tempRule23.SendToReferenceLaboratory)
                                        alerts = VB.CompilerServices.Conversions.ToString(VB.CompilerServices.Operators.ConcatenateObject(VB.CompilerServices.Operators.ConcatenateObject(alerts, VB.Interaction.IIf(string.IsNullOrEmpty(alerts), string.Empty, ", ")), "Send to reference laboratory"));
                                    if (tempRule23.InfectionControlAlert)
                                        alerts = VB.CompilerServices.Conversions.ToString(VB.CompilerServices.Operators.ConcatenateObject(VB.CompilerServices.Operators.ConcatenateObject(alerts, VB.Interaction.IIf(string.IsNullOrEmpty(alerts), string.Empty, ", ")), "Infection control alert"));
                                    if (tempRule23.TherapyComment)
                                        alerts = VB.CompilerServices.Conversions.ToString(VB.CompilerServices.Operators.ConcatenateObject(VB.CompilerServices.Operators.ConcatenateObject(alerts, VB.Interaction.IIf(string.IsNullOrEmpty(alerts), string.Empty, ", ")), "Therapy comment"));
                                    if (tempRule23.OtherAlert)
                                        alerts = VB.CompilerServices.Conversions.ToString(VB.CompilerServices.Operators.ConcatenateObject(VB.CompilerServices.Operators.ConcatenateObject(alerts, VB.Interaction.IIf(string.IsNullOrEmpty(alerts), string.Empty, ", ")), "Other alert"));
                                    // An empty list matches the empty default, so a rule with no
                                    // alerts writes no Alerts line.
                                    SaveMacroExpertRuleParameter(outputStream, "Alerts", alerts, string.Empty);
                                    // The messages are read through r, which refers to the same
                                    // array element as tempRule23.
                                    SaveMacroExpertRuleParameter(outputStream, "Microbiologist message", r.MicrobiologistMessage, string.Empty);
                                    SaveMacroExpertRuleParameter(outputStream, "Clinical report message", r.ClinicalReportMessage, string.Empty);
                                    break;
                                }

                            case "SELECTIVE ANTIBIOTIC REPORTING RULES":
                                {
                                    ref ExpertRule tempRule27 = ref theExpertRules[i];
                                    string antibiotics = string.Empty;
                                    // Entry -2 means first and second line antibiotics and -1
                                    // means all antibiotics. Any other value is used as an index
                                    // into Globals.s_labDrugs, and that drug's complete code is
                                    // written.
                                    int loopTo1 = Microsoft.VisualBasic.Information.UBound(tempRule27.AbxSelectiveReporting, 1);
                                    for (j = 1; j <= loopTo1; j++)
                                    {
                                        switch (tempRule27.AbxSelectiveReporting[j])
                                        {
                                            case -2:
                                                {
                                                    string display = "All first and second line antibiotics";
                                                    antibiotics += display;
                                                    break;
                                                }

                                            case -1:
                                                {
                                                    string display = "All antibiotics";
                                                    antibiotics += display;
                                                    break;
                                                }

                                            default:
                                                {
                                                    string display = Globals.s_labDrugs[tempRule27.AbxSelectiveReporting[j]].DrugCodeComplete;
                                                    antibiotics += display;
                                                    break;
                                                }
                                        }

                                        // Entries are joined with ", ". For example, entries {-1,
                                        // 5} give "All antibiotics, " followed by the complete
                                        // code of lab drug 5.
                                        if (j < VB.Information.UBound(tempRule27.AbxSelectiveReporting))
                                            antibiotics += ", ";
                                    }

                                    // The exclude marker is added once, after the whole list, not
                                    // after each entry.
                                    if (tempRule27.AbxSelectiveReportingExclude)
                                        antibiotics += " (Exclude)";
                                    SaveMacroExpertRuleParameter(outputStream, "Selective reporting antibiotics", antibiotics, string.Empty);
                                    break;
                                }
                        }
                    }
                }
            }

            /// <summary>
            /// Writes one line, "Organism = code" for exactly one organism or "Organisms = c1, c2"
            /// for more, counting from index 1. When UBound is 0 or less, nothing is written, not
            /// even a line break.
            /// </summary>
            static void SaveMacroExpertRuleOrganisms(StreamWriter outputStream, Organism[] theOrganisms)
            {
                if (Microsoft.VisualBasic.Information.UBound(theOrganisms, 1) > 0)
                {
                    if (Microsoft.VisualBasic.Information.UBound(theOrganisms, 1) == 1)
                    {
                        outputStream.Write("Organism = ");
                    }
                    else
                    {
                        outputStream.Write("Organisms = ");
                    }

                    var loopTo = Microsoft.VisualBasic.Information.UBound(theOrganisms, 1);
                    for (int i = 1; i <= loopTo; i++)
                    {
                        ref Organism org = ref theOrganisms[i];
                        outputStream.Write(org.Code);
                        if (i < Microsoft.VisualBasic.Information.UBound(theOrganisms, 1))
                        {
                            outputStream.Write(", ");
                        }
                    }

                    outputStream.WriteLine();
                }
            }

            /// <summary>
            /// Writes one "Isolates: field = value" line for each criterion from index 1. It then
            /// writes the rule's three flags, each only when it differs from the analysis-wide
            /// setting in a.
            /// </summary>
            static void SaveMacroExpertRuleCriteria(StreamWriter outputStream, Analysis a, Criteria[] criteria, bool excludeQC, bool excludeScreening, bool orCriteria)
            {
                for (int i = 1, loopTo = Microsoft.VisualBasic.Information.UBound(criteria, 1); i <= loopTo; i++)
                {
                    ref Criteria c = ref criteria[i];
                    // The range is written as "start-end"; for example, StartTextRange 3 and
                    // EndTextRange 10 give "LOS_HOSP = 3-10".
                    if (c.VariableFieldNumber == -1) // LOS = number
                    {
                        outputStream.Write("Isolates: LOS_HOSP = ");
                        outputStream.Write(string.Format("{0}-{1}", c.StartTextRange, c.EndTextRange));
                    }
                    else
                    {
                        // For any other field number, the number is an index into
                        // Globals.s_labDataFields. That field's dbType decides how the value is
                        // written.
                        outputStream.Write(string.Format("Isolates: {0} = ", Globals.s_labDataFields[c.VariableFieldNumber].dbName));
                        string fieldType = Globals.s_labDataFields[c.VariableFieldNumber].dbType ?? "";
                        if (fieldType == (TorroTec.FieldTypes.Text ?? ""))
                        {
                            string fieldName = Globals.s_labDataFields[c.VariableFieldNumber].dbName ?? "";
                            // For a text field, the age field writes its StartAge-EndAge range and
                            // every other field writes the criterion's English display text.
                            if (fieldName == (TorroTec.CommonFields.Origin.Age ?? ""))
                            {
                                outputStream.Write(string.Format("{0}-{1}", c.StartAge, c.EndAge));
                            }
                            else
                            {
                                outputStream.Write(c.DisplayTextEnglish);
                            }
                        }
                        else if (fieldType == (TorroTec.FieldTypes.Date_ ?? ""))
                        {
                            // Date ranges use the pattern yyyy/M/d, so month and day are not
                            // zero-padded, and the two dates are joined by '-'.
                            string range = string.Format("{0}-{1}", c.StartDate.ToInvarientString("yyyy/M/d"), c.EndDate.ToInvarientString("yyyy/M/d"));
                            outputStream.Write(range);
                        }
                    }

                    // An excluding criterion ends with "  (Exclude)" on the same line. Every
                    // criterion line is ended either way.
                    if (c.ExcludeIsolate)
                    {
                        outputStream.WriteLine("  (Exclude)");
                    }
                    else
                    {
                        outputStream.WriteLine();
                    }
                }

                // Each rule flag is written only when it differs from the matching setting of the
                // analysis, so flags that follow the analysis defaults are not written.
                SaveMacroExpertRuleParameter(outputStream, "Exclude QC", excludeQC.ToString(), a.ExcludeQC.ToString());
                SaveMacroExpertRuleParameter(outputStream, "Exclude screening isolates", excludeScreening.ToString(), a.ExcludeScreening.ToString());
                SaveMacroExpertRuleParameter(outputStream, "Isolates satisfy at least one of the criteria", orCriteria.ToString(), a.OrCriteria.ToString());
            }

            /// <summary>
            /// Ends the reading of one rule. If readingExpertRule is set and expertRuleTemp passes
            /// the checks for its rule type and file format, expertRuleTemp is appended to
            /// theExpertRules. readingExpertRule is cleared on every path, so a second call for the
            /// same rule adds nothing.
            /// </summary>
            static void CheckAndSaveExpertRule(string antibioticPanelName, ExpertRule expertRuleTemp, bool fieldBasedCriteria, bool specialAntibioticCriteria, int numDrugFieldCriteria, int numIsolateCriteria, ref bool readingExpertRule, bool usingAntibioticCriteria, bool usingIsolateCriteria, ref ExpertRule[] theExpertRules, string theExpertRuleType, string theFileType)
            {
                int antibioticPanel;
                bool validExpertRule;

                antibioticPanel = 0;
                if (readingExpertRule)
                {
                    validExpertRule = true;
                    // A selective reporting rule must name a panel that matches one of
                    // Globals.s_profileNames after NullSafeUpperInvariant, searching indexes 1 to
                    // UBound of Globals.s_drugPanels. Without a match the rule is dropped. The
                    // first match wins.
                    if (theExpertRuleType == "SELECTIVE ANTIBIOTIC REPORTING RULES") // find matching antibiotic panel
                    {
                        antibioticPanel = -1;
                        for (int i = 1, loopTo = Microsoft.VisualBasic.Information.UBound(Globals.s_drugPanels, 1); i <= loopTo; i++)
                        {
                            if ((antibioticPanelName.NullSafeUpperInvariant() ?? "") == (Globals.s_profileNames[i].NullSafeUpperInvariant() ?? ""))
                            {
                                antibioticPanel = i;
                                break;
                            }
                        }

                        if (antibioticPanel == -1)
                        {
                            validExpertRule = false;
                        }
                    }

                    if (validExpertRule)
                    {
                        // The checks depend on the file format. Formats other than Text, dBASE and
                        // Access skip these checks and keep the rule.
                        string fileType = theFileType ?? "";
                        if (fileType == (TorroTec.DataFileFormats.Text ?? ""))
                        {
                            // For text files, a rule is dropped if it declared isolate or
                            // antibiotic criteria but ended up with no criteria of that kind.
                            if ((usingIsolateCriteria && Microsoft.VisualBasic.Information.UBound(expertRuleTemp.Criteria, 1) == 0) || (usingAntibioticCriteria && Microsoft.VisualBasic.Information.UBound(expertRuleTemp.DrugCriteriaSets[1].DrugCriteria, 1) == 0))
                            {
                                validExpertRule = false;
                            }
                            else if (!expertRuleTemp.UseOrOperator)
                            {
                                if (numIsolateCriteria != Microsoft.VisualBasic.Information.UBound(expertRuleTemp.Criteria, 1))
                                {
                                    validExpertRule = false;
                                }

                                if (numDrugFieldCriteria != Microsoft.VisualBasic.Information.UBound(expertRuleTemp.DrugCriteriaSets[1].DrugCriteriaAbridged, 1))
                                {
                                    validExpertRule = false;
                                }
                            }
                            else if (numIsolateCriteria + numDrugFieldCriteria > 0 && Microsoft.VisualBasic.Information.UBound(expertRuleTemp.Criteria, 1) + Microsoft.VisualBasic.Information.UBound(expertRuleTemp.DrugCriteriaSets[1].DrugCriteria, 1) == 0)
                            {
                                validExpertRule = false;
                            }
                        }
                        else if (fileType == (TorroTec.DataFileFormats.dBASE ?? "") || fileType == (TorroTec.DataFileFormats.Access ?? ""))
                        {
                            if (numIsolateCriteria != Microsoft.VisualBasic.Information.UBound(expertRuleTemp.Criteria, 1))
                            {
                                if (!expertRuleTemp.UseOrOperator)
                                {
                                    validExpertRule = false;
                                }
                                else if (fieldBasedCriteria | specialAntibioticCriteria && Microsoft.VisualBasic.Information.UBound(expertRuleTemp.Criteria, 1) == 0)
                                {
                                    validExpertRule = false;
                                }
                            }
                            else if (usingAntibioticCriteria)
                            {
                                for (int j = 1, loopTo = Microsoft.VisualBasic.Information.UBound(expertRuleTemp.DrugCriteriaSets, 1); j <= loopTo; j++)
                                {
                                    if (Microsoft.VisualBasic.Information.UBound(expertRuleTemp.DrugCriteriaSets[j].DrugCriteriaAbridged, 1) == 0)
                                    {
                                        validExpertRule = false;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    validExpertRule = false;
                }

                // The array grows by one, so UBound n becomes n + 1. The new slot is reset and
                // initialized, then overwritten by the rule. RuleNumber is set to the slot's
                // index, so rules are numbered in the order they are accepted.
                if (validExpertRule)
                {
                    Array.Resize(ref theExpertRules, Microsoft.VisualBasic.Information.UBound(theExpertRules, 1) + 1 + 1);
                    theExpertRules[Microsoft.VisualBasic.Information.UBound(theExpertRules, 1)] = default;
                    theExpertRules[Microsoft.VisualBasic.Information.UBound(theExpertRules, 1)].Initialize();
                    // A missing short description falls back to the English description.
                    if (string.IsNullOrEmpty(expertRuleTemp.RuleDescriptionShort))
                        expertRuleTemp.RuleDescriptionShort = expertRuleTemp.RuleDescriptionEnglish;
                    theExpertRules[Microsoft.VisualBasic.Information.UBound(theExpertRules, 1)] = expertRuleTemp;
                    ref ExpertRule tempRule = ref theExpertRules[Microsoft.VisualBasic.Information.UBound(theExpertRules, 1)];
                    tempRule.RuleNumber = Microsoft.VisualBasic.Information.UBound(theExpertRules, 1);
                    if (theExpertRuleType == "SELECTIVE ANTIBIOTIC REPORTING RULES")
                        tempRule.AbxSelectivePanel = antibioticPanel;
                }

                readingExpertRule = false;
            }

            /// <summary>
            /// Splits parameterLine at the first of '&lt;', '&gt;' or '=', where posEquals is the
            /// 1-based position of '=' in the line. The sign stays at the start of parameterValue:
            /// "Ampicillin &gt;= 16" gives the text "Ampicillin" and the value "&gt;= 16", because
            /// '&gt;' at 12 comes before '=' at 13. A line with none of these signs sets both
            /// outputs to empty.
            /// </summary>
            static void AdjustExpertAntibioticParameterText(string parameterLine, ref string parameterText, ref string parameterValue, int posEquals)
            {
                int posLessThan, posGreaterThan;

                posLessThan = Microsoft.VisualBasic.Strings.InStr(parameterLine, "<");
                posGreaterThan = Microsoft.VisualBasic.Strings.InStr(parameterLine, ">");
                // When both '<' and '>' appear, only the earlier one is kept as a split candidate.
                if (posLessThan > 0 && posGreaterThan > 0)
                {
                    if (posLessThan > posGreaterThan)
                    {
                        posLessThan = 0;
                    }
                    else
                    {
                        posGreaterThan = 0;
                    }
                }

                // When both '<' and '=' appear, only the earlier one is kept, so "<=" splits at
                // '<'.
                if (posLessThan > 0 && posEquals > 0)
                {
                    if (posLessThan > posEquals)
                    {
                        posLessThan = 0;
                    }
                    else
                    {
                        posEquals = 0;
                    }
                }

                if (posGreaterThan > 0 && posEquals > 0)
                {
                    if (posGreaterThan > posEquals)
                    {
                        posLessThan = 0;
                    }
                    else
                    {
                        posEquals = 0;
                    }
                }

                // '<' is tried first, then '>', then '='. The earlier steps have already cleared
                // whichever signs come later in the line.
                if (posLessThan > 0)
                {
                    parameterText = Microsoft.VisualBasic.Strings.Left(parameterLine, posLessThan - 1).Trim();
                    parameterValue = Microsoft.VisualBasic.Strings.Mid(parameterLine, posLessThan).Trim();
                }
                else if (posGreaterThan > 0)
                {
                    parameterText = Microsoft.VisualBasic.Strings.Left(parameterLine, posGreaterThan - 1).Trim();
                    parameterValue = Microsoft.VisualBasic.Strings.Mid(parameterLine, posGreaterThan).Trim();
                }
                else if (posEquals > 0)
                {
                    parameterText = Microsoft.VisualBasic.Strings.Left(parameterLine, posEquals - 1).Trim();
                    parameterValue = Microsoft.VisualBasic.Strings.Mid(parameterLine, posEquals).Trim();
                }
                else
                {
                    parameterText = string.Empty;
                    parameterValue = string.Empty;
                }
            }

            /// <summary>
            /// Adds drug criteria built from an antibiotic list and a value text to theExpertRule,
            /// and increases theNumDrugFieldCriteria. CheckAndSaveExpertRule later compares that
            /// count with what was stored. relatedValuesList selects how the value text is read: as
            /// a comma-separated list of values or as a single range.
            /// </summary>
            static void CheckExpertRuleAntibioticCriteria(ref ExpertRule theExpertRule, ref string theAntibioticCriteria, ref string theAntibioticCriteriaValue, ref int theNumDrugFieldCriteria, bool relatedValuesList = false)
            {
                int j;
                string theAntibioticRange;
                bool comparison = false;
                string comparisonText = string.Empty;
                int[] antibiotics = Array.Empty<int>();

                // GetAntibioticNumbers gets the criteria text and the array by ref. The loops
                // below read the resulting numbers from index 1.
                GetAntibioticNumbers(ref theAntibioticCriteria, ref antibiotics);

                // In list mode the value text holds several comma-separated values that share the
                // first relation found. For "<=2, 4, 8", the regex matches "<=" and the values
                // become "<=2", "<=4" and "<=8". Each antibiotic gets its own drug criteria set,
                // with one abridged criterion per value.
                if (relatedValuesList)
                {
                    var r = new Regex("(=|\\<=|\\>=|\\<|\\>)", RegexOptions.Compiled);
                    string relation = r.Match(theAntibioticCriteriaValue).Value;
                    List<string> values = theAntibioticCriteriaValue.Split(',').Select(value => value.Trim()).ToList();

                    int drugCriteriaSetBase = Microsoft.VisualBasic.Information.UBound(theExpertRule.DrugCriteriaSets, 1);

                    for (int i = 1, loopTo = values.Count - 1; i <= loopTo; i++)
                        values[i] = relation + values[i];

                    // Values are counted once, not once per antibiotic: three values with two
                    // antibiotics add 3.
                    theNumDrugFieldCriteria += values.Count;

                    // The first antibiotic uses the rule's current last set. Each later antibiotic
                    // appends a new set whose DrugCriteria and DrugCriteriaAbridged arrays start
                    // with a single empty slot 0.
                    for (int i = 1, loopTo1 = antibiotics.Count() - 1; i <= loopTo1; i++)
                    {
                        int drugCriteriaSet = drugCriteriaSetBase + i - 1;

                        if (i > 1)
                        {
                            Array.Resize(ref theExpertRule.DrugCriteriaSets, Microsoft.VisualBasic.Information.UBound(theExpertRule.DrugCriteriaSets, 1) + 1 + 1);
                            Array.Resize(ref theExpertRule.DrugCriteriaSets[Microsoft.VisualBasic.Information.UBound(theExpertRule.DrugCriteriaSets, 1)].DrugCriteria, 1);
                            Array.Resize(ref theExpertRule.DrugCriteriaSets[Microsoft.VisualBasic.Information.UBound(theExpertRule.DrugCriteriaSets, 1)].DrugCriteriaAbridged, 1);
                        }

                        for (int j1 = 0, loopTo2 = values.Count - 1; j1 <= loopTo2; j1++)
                        {
                            string value = values[j1];
                            // Each value is parsed into comparison text before it is stored. The
                            // value is passed by ref, so the displayed text is whatever the parse
                            // leaves in it.
                            ParseMacroExpertRuleAntibioticText(ref value, ref comparison, ref comparisonText);
                            values[j1] = value;
                            Array.Resize(ref theExpertRule.DrugCriteriaSets[drugCriteriaSet].DrugCriteriaAbridged, Microsoft.VisualBasic.Information.UBound(theExpertRule.DrugCriteriaSets[drugCriteriaSet].DrugCriteriaAbridged, 1) + 1 + 1);
                            ref Criteria cr = ref theExpertRule.DrugCriteriaSets[drugCriteriaSet].DrugCriteriaAbridged[Microsoft.VisualBasic.Information.UBound(theExpertRule.DrugCriteriaSets[drugCriteriaSet].DrugCriteriaAbridged, 1)];
                            cr.AntibioticNumbers = new int[1];
                            cr.AntibioticNumber = antibiotics[i];
                            cr.DisplayText = values[j1];
                            cr.DisplayTextEnglish = values[j1];
                            cr.TextValues = comparisonText;

                            // The set's DrugCriteria and DrugCriteriaAbridged arrays are passed to
                            // ParseDrugCriteriaAbridged after every value is added, not once at
                            // the end.
                            ParseDrugCriteriaAbridged(ref theExpertRule.DrugCriteriaSets[drugCriteriaSet].DrugCriteria, ref theExpertRule.DrugCriteriaSets[drugCriteriaSet].DrugCriteriaAbridged);
                        }
                    }

                    // List mode returns here and never reaches the single-value path below.
                    return;
                }

                // Single-value path: one criterion is counted for each antibiotic, whether or not
                // criteria are stored below. For example, three antibiotics add 3.
                theNumDrugFieldCriteria += Microsoft.VisualBasic.Information.UBound(antibiotics, 1);

                if (Microsoft.VisualBasic.Information.UBound(antibiotics, 1) > 0)
                {
                    theAntibioticRange = theAntibioticCriteriaValue;
                    ParseMacroExpertRuleAntibioticText(ref theAntibioticRange, ref comparison, ref comparisonText);
                    int x = Microsoft.VisualBasic.Information.UBound(theExpertRule.DrugCriteriaSets, 1);
                    if (!comparison) // if comparison no consideration of individual antibiotics
                    {
                        // Criteria go into the rule's last drug criteria set. Each criterion gets
                        // its own copy of the full antibiotic list, its own entry as
                        // AntibioticNumber, and the same parsed range text.
                        var loopTo = Microsoft.VisualBasic.Information.UBound(antibiotics, 1);
                        for (j = 1; j <= loopTo; j++)
                        {
                            Array.Resize(ref theExpertRule.DrugCriteriaSets[x].DrugCriteriaAbridged, Microsoft.VisualBasic.Information.UBound(theExpertRule.DrugCriteriaSets[x].DrugCriteriaAbridged, 1) + 1 + 1);
                            ref Criteria cr = ref theExpertRule.DrugCriteriaSets[x].DrugCriteriaAbridged[Microsoft.VisualBasic.Information.UBound(theExpertRule.DrugCriteriaSets[x].DrugCriteriaAbridged, 1)];
                            cr.AntibioticNumbers = antibiotics.ToArray();
                            cr.AntibioticNumber = cr.AntibioticNumbers[j];
                            cr.DisplayText = theAntibioticRange;
                            cr.DisplayTextEnglish = theAntibioticRange;
                            cr.TextValues = comparisonText;
                            modAnalysisRoutines.ParseDrugCriteriaAbridged(ref theExpertRule.DrugCriteriaSets[x].DrugCriteria, ref theExpertRule.DrugCriteriaSets[x].DrugCriteriaAbridged);
                        }
                    }
                }
            }
        }
    }
}
