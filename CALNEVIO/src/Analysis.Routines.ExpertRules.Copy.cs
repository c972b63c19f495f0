/*
 * Converts expert rules between their stored English form, a translated display form and
 * macro-file text, and builds new rules while a rule file is read. TranslateExpertRules rewrites
 * each description piece by piece through DynamicTranslator. SaveExpertRules writes each user rule
 * as "name = value" lines, passing organisms, isolate criteria and antibiotic criteria to helpers,
 * and uses SaveMacroExpertRuleParameter so that values equal to a default are left out. While a
 * file is read, CheckExpertRuleAntibioticCriteria appends parsed antibiotic criteria to a working
 * rule and adds to a running count. CheckAndSaveExpertRule then compares the counts with what was
 * parsed and appends the rule only if the checks pass. Rule, organism, criteria and antibiotic
 * arrays are used from index 1, with slot 0 unused, so UBound equals the number of entries.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using TorroTec;
namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        internal partial class ExpertRules
        {
            /// <summary>
            /// Builds RuleDescriptionDisplay in place for every rule from index 1 up. Each English
            /// description is split into an optional "organism:" prefix and "&amp;"-joined pieces,
            /// and each part is translated with DynamicTranslator. A piece like "AMP or AMC = R
            /// (Resistant)" keeps its "or" joins and its parenthetical, while the antibiotic codes
            /// and the result before "(" are translated. RuleDescriptionEnglish itself is never
            /// changed.
            /// </summary>
            public static void TranslateExpertRules(ref ExpertRule[] TheExpertRules)
            {
                // L, M, N and O hold 1-based positions from Strings.InStr, where 0 means the
                // character was not found.
                int i, j, L, M, N;
                // The three split arrays are reused for every rule and piece; each
                // ParseDelimitedLine call refills them, and the code reads the pieces from index
                // 1.
                var arrDelimSplit = Array.Empty<string>();
                var arrAndOrSplit = Array.Empty<string>();
                var arrAntibiotics = Array.Empty<string>();
                int tmp0 = Information.UBound(TheExpertRules, 1);
                // Starts at 1 because slot 0 of the rules array does not hold a rule.
                for (int expertRuleCount = 1, loopTo = tmp0; expertRuleCount <= loopTo; expertRuleCount++)
                {
                    string tempExpertRuleText = TheExpertRules[expertRuleCount].RuleDescriptionEnglish;
                    var tempOrganism = string.Empty;
                    // Only the first colon matters: the text before it is the organism, and the
                    // text after it, taken with Mid from L + 1, is the rule body.
                    L = Strings.InStr(tempExpertRuleText, ":", CompareMethod.Binary);
                    if (L > 0)
                    {
                        int nDelim = 0;
                        // The organism is the first split piece. It is translated as an organism
                        // first, and that result is then passed through the expert-rule
                        // translation.
                        Misc.ParseDelimitedLine(tempExpertRuleText, ":", false, ref nDelim, ref arrDelimSplit, 0, true);
                        tempOrganism = arrDelimSplit[1];
                        tempOrganism = DynamicTranslator.ExpertRule(DynamicTranslator.Organism(tempOrganism));
                        // Example: for "Staphylococcus aureus: OXA = R" the colon is at L = 22, so
                        // Mid from 23 gives " OXA = R", which is trimmed to "OXA = R".
                        tempExpertRuleText = Strings.Mid(tempExpertRuleText, L + 1).Trim();
                    }

                    int iDelim = 0;
                    // Each "&" separates one condition. The pieces are translated one at a time
                    // and rejoined with " & " below.
                    Misc.ParseDelimitedLine(tempExpertRuleText, "&", false, ref iDelim, ref arrDelimSplit, 0,
                        true);

                    // tempText collects the translated body of this rule across all pieces, while
                    // tempAbx is rebuilt for each piece.
                    var tempAbx = string.Empty;
                    var tempText = string.Empty;
                    int tmp1 = Information.UBound(arrDelimSplit, 1);
                    for (i = 1; i <= tmp1; i++)
                    {
                        // The "=" form is "antibiotic list = result criteria". Pieces without "="
                        // go to one of the two branches below.
                        M = Strings.InStr(arrDelimSplit[i], "=", CompareMethod.Binary);
                        if (M > 0)
                        {
                            int iAndOr = 0;
                            // Only arrAndOrSplit[1], the text before the first "=", is used as the
                            // antibiotic list. The criteria is taken with Mid from M + 1, so any
                            // further "=" stays in the criteria text.
                            Misc.ParseDelimitedLine(arrDelimSplit[i], "=", false, ref iAndOr, ref arrAndOrSplit, 0, true);
                            var tempCriteria = Strings.Mid(arrDelimSplit[i], M + 1).Trim();

                            N = Strings.InStr(tempCriteria, "(", CompareMethod.Binary);
                            int O = Strings.InStr(tempCriteria, ")", CompareMethod.Binary);
                            // Both parentheses must be present and in order. For "R (Resistant)",
                            // N = 3 and O = 13, so Mid(4, 9) gives "Resistant" and Left(2),
                            // trimmed, gives "R".
                            if (N > 0 & O > N)
                            {
                                // The last result parenthetical is for display of Class/Interpretation result text in the antibiotic criteria
                                var tempClassInterp = Strings.Mid(tempCriteria, N + 1, O - N - 1).Trim();
                                // Only the text before "(" is translated, and anything after ")"
                                // is not carried into the rebuilt criteria.
                                var tempResult1 = Strings.Left(tempCriteria, N - 1).Trim();
                                tempCriteria = DynamicTranslator.ExpertRule(tempResult1) + " (" + tempClassInterp + ")";
                            }
                            else
                            {
                                tempCriteria = DynamicTranslator.ExpertRule(tempCriteria);
                            }

                            string tempAndOrCriteriaText;
                            // The joining word depends on the antibiotic list alone. A list
                            // containing " or " is split only on " or ", so in a mixed list any "
                            // and " stays inside the pieces. The binary comparison is
                            // case-sensitive, so " OR " is not recognised.
                            if (Strings.InStr(arrAndOrSplit[1], " or ", CompareMethod.Binary) > 0)
                            {
                                tempAndOrCriteriaText = "or";
                            }
                            else
                            {
                                tempAndOrCriteriaText = "and";
                            }

                            int q = 0;
                            // Splitting on the chosen word with its spaces leaves the bare
                            // antibiotic codes; for example, "AMP or AMC" gives AMP and AMC.
                            Misc.ParseDelimitedLine(arrAndOrSplit[1], " " + tempAndOrCriteriaText + " ", false, ref q, ref arrAntibiotics, 0, true);
                            tempAbx = string.Empty;
                            int tmp2 = Information.UBound(arrAntibiotics, 1);
                            // Each code is translated and rejoined with the same word, with no
                            // separator after the last code.
                            for (j = 1; j <= tmp2; j++)
                            {
                                string translatedAbx = DynamicTranslator.Antibiotic(arrAntibiotics[j]);
                                tempAbx += translatedAbx;
                                if (j < Information.UBound(arrAntibiotics, 1))
                                {
                                    tempAbx += " " + tempAndOrCriteriaText + " ";
                                }
                            }

                            // Each piece becomes "<translated antibiotics> = <translated
                            // criteria>".
                            tempText += tempAbx + " = " + tempCriteria;
                        }
                        // IF there is an " and " but not an "=" sign in the criteria?
                        // We can assume that " and " in the rule indicates positivity of all the following listed criteria and they can then be translated individually
                        // This is such a rare rule though, we will hard-code it.
                        else if (Strings.InStr(arrDelimSplit[i], " and ", CompareMethod.Binary) > 0 &&
                                 Strings.InStr(1, arrDelimSplit[i], "meningitis", CompareMethod.Text) > 0)
                        {
                            // And so, we'll hard-code it.
                            tempText = string.Empty;
                            // Clearing tempText means the text built from earlier pieces of this
                            // rule is dropped, and the display restarts from this piece.
                            tempAbx = string.Empty;
                            int p = 0;
                            // The parts between " and " are each translated as antibiotic codes
                            // and joined with " + ". The "meningitis" test uses CompareMethod.Text
                            // and ignores case, while the " and " test is case-sensitive.
                            Misc.ParseDelimitedLine(arrDelimSplit[i], " and ", false, ref p, ref arrAndOrSplit, 0,
                                true);
                            int tmp3 = Information.UBound(arrAndOrSplit, 1);
                            for (j = 1; j <= tmp3; j++)
                            {
                                var x = DynamicTranslator.Antibiotic(arrAndOrSplit[j]);
                                tempAbx += x;
                                if (j < Information.UBound(arrAndOrSplit, 1))
                                {
                                    tempAbx += " + ";
                                }
                            }

                            tempText += tempAbx;
                        }
                        else
                        {
                            // Translates the whole rule body after the organism prefix, not only
                            // the current piece.
                            tempText += DynamicTranslator.ExpertRule(tempExpertRuleText);
                        }

                        // " & " goes only between pieces, never after the last one.
                        if (i < Information.UBound(arrDelimSplit, 1))
                        {
                            tempText += " & ";
                        }
                    }

                    var displayText = string.Empty;
                    // Rules without a colon get no prefix; rules with one display as "<organism>:
                    // <body>".
                    if (!string.IsNullOrEmpty(tempOrganism))
                    {
                        displayText = tempOrganism + ": ";
                    }

                    displayText += tempText;
                    TheExpertRules[expertRuleCount].RuleDescriptionDisplay = displayText;
                }
            }

            /// <summary>
            /// Writes one "text = value" macro line only when the value differs from its default. A
            /// null on either side compares as empty, so a null value with an empty default writes
            /// nothing. Example: a disabled flag of "False" against the default "False" writes
            /// nothing, while "True" writes "Expert rule disabled = True".
            /// </summary>
            static void SaveMacroExpertRuleParameter(StreamWriter outputStreamWriter, string theParameterText, string theParameter, string theDefaultParameter)
            {
                // If the parameter is different from the standard value, write it down.
                if ((theParameter ?? "") != (theDefaultParameter ?? ""))
                {
                    outputStreamWriter.WriteLine($"{theParameterText} = {theParameter}");
                }
            }

            /// <summary>
            /// Writes every non-pre-defined rule to the open stream as a block of parameter lines.
            /// theSaveType must be exactly "ALERT RULES" or "SELECTIVE ANTIBIOTIC REPORTING RULES",
            /// case-sensitive. Any other value still writes organisms and criteria but no
            /// type-specific lines. Analysis a supplies the defaults against which each rule's
            /// exclude and "or" flags are compared.
            /// </summary>
            static void SaveExpertRules(StreamWriter outputStream, ExpertRule[] theExpertRules, string theSaveType, Analysis a)
            {
                Organism[] organisms;
                var excludeQC = default(bool);
                var excludeScreening = default(bool);
                var orCriteria = default(bool);
                Criteria[] criteria;
                Criteria[] antibioticCriteria;
                string alertText;
                int expertRuleCount, i;
                int tmp0 = Information.UBound(theExpertRules, 1);
                for (expertRuleCount = 1; expertRuleCount <= tmp0; expertRuleCount += 1)
                {
                    // The blank line is written before the pre-defined check, so skipped rules
                    // still leave an empty line. RuleSource passes through NullSafeUpperInvariant
                    // before it is compared with "PRE-DEFINED".
                    outputStream.WriteLine();
                    // Skip the pre-defined rules
                    if ((theExpertRules[expertRuleCount].RuleSource.NullSafeUpperInvariant() ?? "") != ("PRE-DEFINED" ?? ""))
                    {
                        // The rule's lists and flags are copied up front. Only DrugCriteriaSets[1]
                        // supplies antibiotic criteria, so criteria held in further sets are not
                        // written here.
                        organisms = theExpertRules[expertRuleCount].Organisms.ToArray();
                        excludeQC = theExpertRules[expertRuleCount].ExcludeQC;
                        excludeScreening = theExpertRules[expertRuleCount].ExcludeScreening;
                        orCriteria = theExpertRules[expertRuleCount].UseOrOperator;
                        // The isolate criteria
                        criteria = theExpertRules[expertRuleCount].Criteria.ToArray();
                        // The antibiotic criteria and results
                        antibioticCriteria = theExpertRules[expertRuleCount].DrugCriteriaSets[1].DrugCriteriaAbridged.ToArray();
                        switch (theSaveType ?? "")
                        {
                            case "ALERT RULES":
                                {
                                    // These header values are compared with an empty default, so
                                    // empty sources and descriptions produce no line.
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule set", theExpertRules[expertRuleCount].RuleSource, string.Empty);
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule short", theExpertRules[expertRuleCount].RuleDescriptionShort, string.Empty);
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule description", theExpertRules[expertRuleCount].RuleDescriptionEnglish, string.Empty);
                                    // RuleEnabled is inverted so that only disabled rules produce
                                    // a line, "Expert rule disabled = True".
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule disabled", (!theExpertRules[expertRuleCount].RuleEnabled).ToString(), false.ToString());
                                    SaveMacroExpertRuleParameter(outputStream, "Expert rule priority", theExpertRules[expertRuleCount].RulePriority.Code, false.ToString());
                                    break;
                                }
                            case "SELECTIVE ANTIBIOTIC REPORTING RULES":
                                {
                                    // A panel number of 0 or less writes nothing. Otherwise the
                                    // number indexes s_profileNames, which is the same list
                                    // CheckAndSaveExpertRule searches by name to find a panel
                                    // number.
                                    if (theExpertRules[expertRuleCount].AbxSelectivePanel > 0)
                                    {
                                        // Save the panel that the rule applies to, as the panel name
                                        SaveMacroExpertRuleParameter(outputStream, "Antibiotic panel", Globals.s_profileNames[theExpertRules[expertRuleCount].AbxSelectivePanel], "");
                                    }

                                    break;
                                }
                        }

                        // Save the organisms that this rule applies to
                        SaveMacroExpertRuleOrganisms(outputStream, organisms);
                        // Save the isolate criteria
                        SaveMacroExpertRuleCriteria(outputStream, a, criteria, excludeQC, excludeScreening, orCriteria);
                        // Save the antibiotic criteria and results
                        SaveMacroExpertRuleDrugCriteriaAbridged(outputStream, antibioticCriteria);
                        // This second switch writes the lines that follow the criteria. Each block
                        // therefore runs header, organisms, isolate criteria, antibiotic criteria,
                        // then the alerts or the reporting list.
                        switch (theSaveType ?? "")
                        {
                            case "ALERT RULES":
                                {
                                    // Save the alerts that are generated (so that a macro can specify that the expert alert messages overwrite a specific alert
                                    alertText = string.Empty;
                                    // alertText is a comma-separated list built in a fixed order.
                                    // Each append adds ", " only when alertText already has text,
                                    // so no leading separator appears.
                                    if (theExpertRules[expertRuleCount].QualityControlAlert)
                                    {
                                        // The QC entry is "Quality control alert-" followed by the
                                        // problem label; for example, problem 1 gives "Quality
                                        // control alert-Rare resistant". A problem outside 0 to 3
                                        // leaves the text ending in "-".
                                        alertText = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(Operators.ConcatenateObject(alertText, Interaction.IIf(string.IsNullOrEmpty(alertText), "", ", ")), "Quality control alert"), "-"));
                                        switch (theExpertRules[expertRuleCount].QualityControlProblem)
                                        {
                                            case 0:
                                                {
                                                    alertText += "Rare susceptible";
                                                    break;
                                                }
                                            case 1:
                                                {
                                                    alertText += "Rare resistant";
                                                    break;
                                                }
                                            case 2:
                                                {
                                                    alertText += "Rare pattern";
                                                    break;
                                                }
                                            case 3:
                                                {
                                                    alertText += "Other problem";
                                                    break;
                                                }
                                        }
                                    }

                                    // For example, QC problem 2 plus ImportantSpecies gives
                                    // "Quality control alert-Rare pattern, Important species".
                                    if (theExpertRules[expertRuleCount].ImportantSpecies)
                                    {
                                        alertText = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(alertText, Interaction.IIf(string.IsNullOrEmpty(alertText), "", ", ")), "Important species"));
                                    }

                                    if (theExpertRules[expertRuleCount].ImportantAbxResistance)
                                    {
                                        alertText = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(alertText, Interaction.IIf(string.IsNullOrEmpty(alertText), "", ", ")), "Important resistance"));
                                    }

                                    if (theExpertRules[expertRuleCount].SaveIsolate)
                                    {
                                        alertText = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(alertText, Interaction.IIf(string.IsNullOrEmpty(alertText), "", ", ")), "Save isolate"));
                                    }

                                    if (theExpertRules[expertRuleCount].SendToReferenceLaboratory)
                                    {
                                        alertText = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(alertText, Interaction.IIf(string.IsNullOrEmpty(alertText), "", ", ")), "Send to reference laboratory"));
                                    }

                                    if (theExpertRules[expertRuleCount].InfectionControlAlert)
                                    {
                                        alertText = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(alertText, Interaction.IIf(string.IsNullOrEmpty(alertText), "", ", ")), "Infection control alert"));
                                    }

                                    if (theExpertRules[expertRuleCount].TherapyComment)
                                    {
                                        alertText = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(alertText, Interaction.IIf(string.IsNullOrEmpty(alertText), "", ", ")), "Therapy comment"));
                                    }

                                    if (theExpertRules[expertRuleCount].OtherAlert)
                                    {
                                        alertText = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(alertText, Interaction.IIf(string.IsNullOrEmpty(alertText), "", ", ")), "Other alert"));
                                    }

                                    // With no alert flags set, alertText stays empty and matches
                                    // the default, so no "Alerts" line is written. The two message
                                    // lines likewise appear only when the messages are non-empty.
                                    SaveMacroExpertRuleParameter(outputStream, "Alerts", alertText, "");
                                    SaveMacroExpertRuleParameter(outputStream, "Microbiologist message", theExpertRules[expertRuleCount].MicrobiologistMessage, "");
                                    SaveMacroExpertRuleParameter(outputStream, "Clinical report message", theExpertRules[expertRuleCount].ClinicalReportMessage, "");
                                    break;
                                }
                            case "SELECTIVE ANTIBIOTIC REPORTING RULES":
                                {
                                    alertText = string.Empty;
                                    // AbxSelectiveReporting is read from index 1, and each entry
                                    // is either one of the two negative codes or a lab drug index.
                                    int tmp1 = Information.UBound(theExpertRules[expertRuleCount].AbxSelectiveReporting, 1);
                                    for (i = 1; i <= tmp1; i += 1)
                                    {
                                        string addText;
                                        switch (theExpertRules[expertRuleCount].AbxSelectiveReporting[i])
                                        {
                                            // -2 and -1 write fixed phrases, and any other value
                                            // indexes s_labDrugs to write that drug's complete
                                            // code. For example, entries -1 and 5 give "All
                                            // antibiotics, " followed by the code of
                                            // s_labDrugs[5].
                                            case -2:
                                                {
                                                    addText = "All first and second line antibiotics";
                                                    break;
                                                }
                                            case -1:
                                                {
                                                    addText = "All antibiotics";
                                                    break;
                                                }

                                            default:
                                                {
                                                    addText = Globals.s_labDrugs[theExpertRules[expertRuleCount].AbxSelectiveReporting[i]].DrugCodeComplete;
                                                    break;
                                                }
                                        }

                                        alertText += addText;
                                        if (i < Information.UBound(theExpertRules[expertRuleCount].AbxSelectiveReporting, 1))
                                        {
                                            alertText += ", ";
                                        }
                                    }

                                    // The " (Exclude)" suffix is added after the list, even when
                                    // the list is empty.
                                    if (theExpertRules[expertRuleCount].AbxSelectiveReportingExclude)
                                    {
                                        alertText += " (Exclude)";
                                    }

                                    // The line is written only when the list text is non-empty,
                                    // because the default is empty.
                                    SaveMacroExpertRuleParameter(outputStream, "Selective reporting antibiotics", alertText, "");
                                    break;
                                }
                        }
                    }
                }
            }

            /// <summary>
            /// Writes one "Organism = " or "Organisms = " line of comma-joined codes; the singular
            /// form is used for exactly one organism. With UBound 0, meaning only the unused slot,
            /// nothing is written, not even a newline.
            /// </summary>
            static void SaveMacroExpertRuleOrganisms(StreamWriter outputStream, Organism[] theOrganisms)
            {
                // Save the organism(s) that the expert rule applies to
                if (Information.UBound(theOrganisms, 1) > 0)
                {
                    if (Information.UBound(theOrganisms, 1) == 1)
                    {
                        outputStream.Write("Organism = ");
                    }
                    else
                    {
                        outputStream.Write("Organisms = ");
                    }

                    int tmp0 = Information.UBound(theOrganisms, 1);
                    for (int organismCount = 1; organismCount <= tmp0; organismCount += 1)
                    {
                        // Codes are joined with ", " with no separator after the last one.
                        outputStream.Write(theOrganisms[organismCount].Code);
                        if (organismCount < Information.UBound(theOrganisms, 1))
                        {
                            outputStream.Write(", ");
                        }
                    }

                    outputStream.WriteLine();
                }
            }

            /// <summary>
            /// Writes one "Isolates:" line per isolate criterion from index 1, then the three
            /// rule-level flags. Each flag line is written only when it differs from the matching
            /// setting on Analysis a.
            /// </summary>
            static void SaveMacroExpertRuleCriteria(StreamWriter outputStream, Analysis a, Criteria[] criteria, bool excludeQC, bool excludeScreening, bool orCriteria)
            {
                // Save the isolate criteria, result and whether to exclude
                int tmp0 = Information.UBound(criteria, 1);
                for (int i = 1; i <= tmp0; i++)
                {
                    {
                        // A macro for this rule will look like this:
                        // Isolates: LOS_HOSP = 1-2  'These are the "isolate criteria"
                        // Isolates: EXCLUDE_ORG = \BETA-HEMOLYTIC STREPTOCOCCUS GROUP A \STREPTOCOCCUS GROUP B
                        // Exclude QC = True   'This is the option in the expert rule setup to Exclude QC isolates from analysis using this rule
                        // Exclude screening isolates = True   'This is the option in the expert rule setup to Exclude Screening isolates from analysis using this rule
                        // Isolates satisfy at least one of the criteria = True  'This is the option in the setup to link the isolate criteria with an "or" operator instead of an "and" operator
                        ref var localcriteria = ref criteria[i];
                        // VariableFieldNumber -1 marks length of stay, written as "LOS_HOSP =
                        // start-end" from the text range. Any other value is used as an index into
                        // s_labDataFields.
                        switch (localcriteria.VariableFieldNumber)
                        {
                            case -1:
                                {
                                    // Length of stay
                                    outputStream.Write("Isolates: " + "LOS_HOSP" + " = ");
                                    outputStream.Write(localcriteria.StartTextRange + "-" + localcriteria.EndTextRange);
                                    break;
                                }

                            default:
                                {
                                    // If it is not length of stay, then it should be a standard dictionary selection
                                    outputStream.Write("Isolates: " + Globals.s_labDataFields[localcriteria.VariableFieldNumber].dbName + " = ");
                                    // The value format depends on the field type. Text fields
                                    // write the display text, except the age field, which writes
                                    // StartAge-EndAge. Date fields write a range, and fields of
                                    // any other type get only "name = " with no value.
                                    switch (Globals.s_labDataFields[localcriteria.VariableFieldNumber].dbType ?? "")
                                    {
                                        case var @case when @case == (TorroTec.FieldTypes.Text ?? ""):
                                            {
                                                // Only the Age field needs the age range
                                                switch (Globals.s_labDataFields[localcriteria.VariableFieldNumber].dbName ?? "")
                                                {
                                                    case var case1 when case1 == (TorroTec.CommonFields.Origin.Age ?? ""):
                                                        {
                                                            outputStream.Write(localcriteria.StartAge + "-" + localcriteria.EndAge);
                                                            break;
                                                        }

                                                    default:
                                                        {
                                                            outputStream.Write(localcriteria.DisplayTextEnglish);
                                                            break;
                                                        }
                                                }

                                                break;
                                            }

                                        case var case3 when case3 == (TorroTec.FieldTypes.Date_ ?? ""):
                                            {
                                                // Need to save a date range
                                                var dateText = string.Format("{0}-{1}", localcriteria.StartDate.ToInvarientString("yyyy/M/d"), localcriteria.EndDate.ToInvarientString("yyyy/M/d"));
                                                // Dates use "yyyy/M/d", so months and days have no
                                                // leading zeros, and the range is written as
                                                // start-end.
                                                outputStream.Write(dateText);
                                                break;
                                            }
                                    }

                                    break;
                                }
                        }

                        // Exclude isolate criteria
                        if ((localcriteria.ExcludeIsolate))
                        {
                            // An excluded criterion gets a "  (Exclude)" suffix on the same line;
                            // either way the line ends here.
                            outputStream.WriteLine("  (Exclude)");
                        }
                        else
                        {
                            outputStream.WriteLine();
                        }
                    }
                }

                // Exclude QC
                SaveMacroExpertRuleParameter(outputStream, "Exclude QC", excludeQC.ToString(), a.ExcludeQC.ToString());
                // Exclude screening isolates
                SaveMacroExpertRuleParameter(outputStream, "Exclude screening isolates", excludeScreening.ToString(), a.ExcludeScreening.ToString());
                // Isolate criteria linked with "or" operator instead of "and"
                SaveMacroExpertRuleParameter(outputStream, "Isolates satisfy at least one of the criteria", orCriteria.ToString(), a.OrCriteria.ToString());
            }

            /// <summary>
            /// Decides whether the rule just read, expertRuleTemp, is complete enough to keep, and
            /// if so appends it to theExpertRules with a new rule number. numIsolateCriteria and
            /// numDrugFieldCriteria count the criteria the file named and are compared with the
            /// entries actually stored in the rule's arrays. readingExpertRule is always cleared,
            /// so the caller starts the next rule fresh.
            /// </summary>
            static void CheckAndSaveExpertRule(string antibioticPanelName, ExpertRule expertRuleTemp, bool fieldBasedCriteria, bool specialAntibioticCriteria, int numDrugFieldCriteria, int numIsolateCriteria, ref bool readingExpertRule, bool usingAntibioticCriteria, bool usingIsolateCriteria, ref ExpertRule[] theExpertRules, string theExpertRuleType, string theFileType)
            {
                // Save the expert rule we have just come to the end of reading in
                // Check it to make sure it has some criteria
                int abxPanelNumber = 0;
                // expertRuleOkay starts false and becomes true only while a rule is being read.
                // Each check below can only turn it back to false.
                var expertRuleOkay = default(bool);
                if ((readingExpertRule))
                {
                    expertRuleOkay = true;
                    // A selective reporting rule must name an existing panel. antibioticPanelName
                    // is compared case-insensitively with s_profileNames from 1 up to the UBound
                    // of s_drugPanels, and the first match gives the panel number.
                    if ((theExpertRuleType ?? "") == ("SELECTIVE ANTIBIOTIC REPORTING RULES" ?? ""))
                    {
                        // We need to know which panel this rule is for
                        abxPanelNumber = -1;
                        int tmp0 = Information.UBound(Globals.s_drugPanels, 1);
                        for (int panelCount = 1; panelCount <= tmp0; panelCount++)
                        {
                            if ((antibioticPanelName.NullSafeUpperInvariant() ?? "") == (Globals.s_profileNames[panelCount].NullSafeUpperInvariant() ?? ""))
                            {
                                abxPanelNumber = panelCount;
                                break;
                            }
                        }

                        // A rule whose panel name matches no profile name is rejected.
                        if (abxPanelNumber == -1)
                        {
                            expertRuleOkay = false;
                        }
                    }

                    // Cleanse this expert rule if there are no valid criteria
                    // Cross-tab criteria arrays also begin at one, so we only have to check if the ubound is zero
                    if (expertRuleOkay)
                    {
                        // File types other than text, dBASE and Access get no further checks here,
                        // so a rule that passed the panel check is kept.
                        switch (theFileType ?? "")
                        {
                            // for text files, if they use isolate only or antibiotic results only criteria, then it's OK to not have both
                            case var @case when @case == (TorroTec.DataFileFormats.Text ?? ""):
                                {
                                    // For text files, a rule is rejected when a criteria kind it
                                    // uses ended up with no entries, for example
                                    // usingIsolateCriteria with a Criteria UBound of 0. Under
                                    // "or", one parsed criterion is enough: the rule is rejected
                                    // only when criteria were named but none of either kind was
                                    // parsed.
                                    if (usingIsolateCriteria && (Information.UBound(expertRuleTemp.Criteria, 1) == 0) || usingAntibioticCriteria && (Information.UBound(expertRuleTemp.DrugCriteriaSets[1].DrugCriteria, 1) == 0))
                                    {
                                        // We're using isolate criteria but don't have any loaded or vice versa
                                        expertRuleOkay = false;
                                    }
                                    else if (!expertRuleTemp.UseOrOperator)
                                    {
                                        // Under "and", each named count must equal the number
                                        // parsed. For example, 3 isolate criteria in the file but
                                        // only 2 in Criteria rejects the rule. The drug count is
                                        // compared with the abridged entries of set 1.
                                        if (numIsolateCriteria != Information.UBound(expertRuleTemp.Criteria, 1))
                                        {
                                            // Some criteria must have been bad, so throw this whole rule out
                                            expertRuleOkay = false;
                                        }

                                        if (numDrugFieldCriteria != Information.UBound(expertRuleTemp.DrugCriteriaSets[1].DrugCriteriaAbridged, 1))
                                        {
                                            // Some criteria must have been bad, so throw this whole rule out

                                            expertRuleOkay = false;
                                        }
                                    }
                                    else if (numIsolateCriteria + numDrugFieldCriteria > 0 && Information.UBound(expertRuleTemp.Criteria, 1) + Information.UBound(expertRuleTemp.DrugCriteriaSets[1].DrugCriteria, 1) == 0)
                                    {
                                        // OR operator is used and none of the criteria could be parsed out
                                        expertRuleOkay = false;
                                    }

                                    break;
                                }

                            // dBASE and Access files share these checks, which first compare only
                            // the isolate count.
                            case var case1 when case1 == (TorroTec.DataFileFormats.dBASE ?? ""):
                            case var case2 when case2 == (TorroTec.DataFileFormats.Access ?? ""):
                                {
                                    // On a mismatch, an "and" rule is rejected. An "or" rule is
                                    // rejected only when fieldBasedCriteria or
                                    // specialAntibioticCriteria is set and no isolate criteria
                                    // were recorded.
                                    if (numIsolateCriteria != Information.UBound(expertRuleTemp.Criteria, 1))
                                    {
                                        // Some criteria must have been bad, but yet for Access and dBASE we can use just antibiotic criteria
                                        if (expertRuleTemp.UseOrOperator == false)
                                        {
                                            expertRuleOkay = false;
                                        }
                                        else if ((fieldBasedCriteria | specialAntibioticCriteria) & (Information.UBound(expertRuleTemp.Criteria, 1) == 0))
                                        {
                                            // The saving of criteria happens one line after the criteria is recorded. If the criteria
                                            // subs explicitly called for non-isolate criteria, then the criteria has not been recorded
                                            // so we must exempt the rule from this kind of cleansing.
                                            expertRuleOkay = false;
                                        }
                                    }
                                    else
                                    {
                                        // Numeric antibiotic criteria
                                        if ((usingAntibioticCriteria))
                                        {
                                            // But if they weren't all parsed out and put in the criteria arrays---consider this expert rule garbage
                                            int tmp1 = Information.UBound(expertRuleTemp.DrugCriteriaSets, 1);
                                            // When the counts match and antibiotic criteria are
                                            // used, every drug criteria set from 1 up must have at
                                            // least one abridged entry, and the first empty set
                                            // rejects the rule.
                                            for (int criteriaSetCount = 1; criteriaSetCount <= tmp1; criteriaSetCount++)
                                            {
                                                if (Information.UBound(expertRuleTemp.DrugCriteriaSets[criteriaSetCount].DrugCriteriaAbridged, 1) == 0)
                                                {
                                                    expertRuleOkay = false;
                                                    break;
                                                }
                                            }
                                        }
                                    }

                                    break;
                                }
                        }
                    }
                }
                else
                {
                    // If no rule was being read, nothing is appended.
                    expertRuleOkay = false;
                }

                if (expertRuleOkay)
                {
                    // Grows the array by one. The new UBound is this rule's slot and also becomes
                    // its RuleNumber.
                    Array.Resize(ref theExpertRules, Information.UBound(theExpertRules, 1) + 1 + 1);
                    theExpertRules[Information.UBound(theExpertRules, 1)] = new ExpertRule();
                    // The freshly initialised rule is replaced by expertRuleTemp a few lines down.
                    theExpertRules[Information.UBound(theExpertRules, 1)].Initialize();
                    // Handle the old style naming of rules format
                    if (string.IsNullOrEmpty(expertRuleTemp.RuleDescriptionShort))
                    {
                        // When the file gives no short description, the English description is
                        // copied into it.
                        expertRuleTemp.RuleDescriptionShort = expertRuleTemp.RuleDescriptionEnglish;
                    }

                    theExpertRules[Information.UBound(theExpertRules, 1)] = expertRuleTemp;
                    ref var e = ref theExpertRules[Information.UBound(theExpertRules, 1)];
                    // RuleNumber equals the array index; for example, appending to an array with
                    // UBound 4 gives slot and number 5.
                    e.RuleNumber = Information.UBound(theExpertRules, 1);
                    if ((theExpertRuleType ?? "") == ("SELECTIVE ANTIBIOTIC REPORTING RULES" ?? ""))
                    {
                        // The panel number found above is stored only for selective reporting
                        // rules.
                        e.AbxSelectivePanel = abxPanelNumber;
                    }
                }

                // The flag is reset whether the rule was kept or rejected.
                readingExpertRule = false;
            }

            /// <summary>
            /// Splits a criteria line into name and value at the earliest of "&lt;", "&gt;" and the
            /// "=" position passed in, and the value keeps its operator. For example, "AMP&gt;=8"
            /// with posEquals 5 has "&gt;" at 4, giving text "AMP" and value "&gt;=8", while
            /// "AMP=8" gives "AMP" and "=8". When none of the three is found, both outputs are
            /// empty.
            /// </summary>
            static void AdjustExpertAntibioticParameterText(string parameterLine, ref string parameterText, ref string parameterValue, int posEquals)
            {
                // Given the range of operators this rule now supports, find the lowest index and assume it is the one delineating parameter text from value
                var lt = Strings.InStr(parameterLine, "<", CompareMethod.Binary);
                var gt = Strings.InStr(parameterLine, ">", CompareMethod.Binary);
                // When both "<" and ">" occur, the later one is zeroed so that only the first
                // remains.
                if (lt > 0 && gt > 0)
                {
                    if (lt > gt)
                    {
                        lt = 0;
                    }
                    else
                    {
                        gt = 0;
                    }
                }

                // Between "<" and "=", the earlier one wins, so "<=" is split at the "<".
                if (lt > 0 && posEquals > 0)
                {
                    if (lt > posEquals)
                    {
                        lt = 0;
                    }
                    else
                    {
                        posEquals = 0;
                    }
                }

                if (gt > 0 && posEquals > 0)
                {
                    if (gt > posEquals)
                    {
                        lt = 0;
                    }
                    else
                    {
                        posEquals = 0;
                    }
                }

                // Positions are 1-based: Left takes the characters before the operator, and Mid
                // starts at the operator.
                if (lt > 0)
                {
                    parameterText = Strings.Left(parameterLine, lt - 1).Trim();
                    parameterValue = Strings.Mid(parameterLine, lt).Trim();
                }
                else if (gt > 0)
                {
                    parameterText = Strings.Left(parameterLine, gt - 1).Trim();
                    parameterValue = Strings.Mid(parameterLine, gt).Trim();
                }
                else if (posEquals > 0)
                {
                    parameterText = Strings.Left(parameterLine, posEquals - 1).Trim();
                    parameterValue = Strings.Mid(parameterLine, posEquals).Trim();
                }
                else
                {
                    parameterText = string.Empty;
                    parameterValue = string.Empty;
                }
            }

            /// <summary>
            /// Turns one antibiotic criteria line into abridged drug criteria on theExpertRule and
            /// adds to theNumDrugFieldCriteria, the running count of drug criteria that
            /// CheckAndSaveExpertRule compares with parsed entries. GetAntibioticNumbers fills
            /// antibioticNumbers from the criteria text, and the array is used from index 1.
            /// </summary>
            static void CheckExpertRuleAntibioticCriteria(ref ExpertRule theExpertRule, ref string theAntibioticCriteria, ref string theAntibioticCriteriaValue, ref int theNumDrugFieldCriteria, bool relatedValuesList = false)
            {
                int drugFieldCriteria;
                string parameterValue;
                var parseRelatedValues = default(bool);
                var antibioticResultValues = string.Empty;
                var antibioticNumbers = Array.Empty<int>();

                GetAntibioticNumbers(ref theAntibioticCriteria, ref antibioticNumbers);
                if (relatedValuesList)
                {
                    // The regex finds the first comparison operator in the value. At a "<" or ">"
                    // the plain "=" alternative cannot match, so "<=8" yields "<=" and not "=".
                    // With no operator, the match value is empty and nothing is prepended.
                    var regex = new Regex("(=|\\<=|\\>=|\\<|\\>)", RegexOptions.Compiled);
                    var theOperator = regex.Match(theAntibioticCriteriaValue).Value;
                    // Values are comma-separated. The first keeps its own operator, and each later
                    // one gets the found operator prepended, so "<=8, 16" becomes "<=8" and
                    // "<=16".
                    var criteriaList = theAntibioticCriteriaValue.Split(',').Select(value => value.Trim()).ToList();
                    var criteriaSetCounter = Information.UBound(theExpertRule.DrugCriteriaSets, 1);
                    for (int i = 1, loopTo = criteriaList.Count - 1; i <= loopTo; i++)
                        criteriaList[i] = theOperator + criteriaList[i];
                    // The count grows by the number of values, not by values times antibiotics.
                    theNumDrugFieldCriteria += criteriaList.Count;
                    // Each antibiotic from index 1 gets its own criteria set. The first uses the
                    // current last set and each later one appends a new set, so antibiotic j lands
                    // at the starting UBound plus j - 1.
                    for (int j = 1, loopTo1 = antibioticNumbers.Count() - 1; j <= loopTo1; j++)
                    {
                        int criteriaSetIndex = criteriaSetCounter + (j - 1);
                        if (j > 1)
                        {
                            Array.Resize(ref theExpertRule.DrugCriteriaSets, Information.UBound(theExpertRule.DrugCriteriaSets, 1) + 1 + 1);
                            // The new set's two arrays are created with one element, the unused
                            // slot 0, so the first appended entry goes to index 1.
                            Array.Resize(ref theExpertRule.DrugCriteriaSets[Information.UBound(theExpertRule.DrugCriteriaSets, 1)].DrugCriteria, 1);
                            Array.Resize(ref theExpertRule.DrugCriteriaSets[Information.UBound(theExpertRule.DrugCriteriaSets, 1)].DrugCriteriaAbridged, 1);
                        }

                        for (int k = 0, loopTo2 = criteriaList.Count - 1; k <= loopTo2; k++)
                        {
                            {
                                var criteriaText = criteriaList[k];
                                // ParseMacroExpertRuleAntibioticText may rewrite the value text,
                                // and it fills antibioticResultValues, which is stored as
                                // TextValues.
                                ParseMacroExpertRuleAntibioticText(ref criteriaText, ref parseRelatedValues, ref antibioticResultValues);
                                criteriaList[k] = criteriaText;
                                ref var theDrugCriteriaSet = ref theExpertRule.DrugCriteriaSets[criteriaSetIndex];
                                {
                                    // Length is one past the last index, so after the resize this
                                    // index is the new last slot.
                                    var criteriaIndex = theDrugCriteriaSet.DrugCriteriaAbridged.Length;
                                    Array.Resize(ref theDrugCriteriaSet.DrugCriteriaAbridged, Information.UBound(theDrugCriteriaSet.DrugCriteriaAbridged, 1) + 1 + 1);
                                    ref var localpDrugCriteriaAbridged = ref theDrugCriteriaSet.DrugCriteriaAbridged[criteriaIndex];
                                    // Here AntibioticNumbers holds a single element, and the drug
                                    // is carried by AntibioticNumber.
                                    localpDrugCriteriaAbridged.AntibioticNumbers = new int[1];
                                    localpDrugCriteriaAbridged.AntibioticNumber = antibioticNumbers[j];
                                    localpDrugCriteriaAbridged.DisplayText = criteriaList[k];
                                    localpDrugCriteriaAbridged.DisplayTextEnglish = criteriaList[k];
                                    localpDrugCriteriaAbridged.TextValues = antibioticResultValues;
                                    // Runs after each appended entry, so DrugCriteria is rebuilt
                                    // from the abridged entries every time.
                                    ParseDrugCriteriaAbridged(ref theDrugCriteriaSet.DrugCriteria, ref theDrugCriteriaSet.DrugCriteriaAbridged);
                                }
                            }
                        }
                    }
                }
                else
                {
                    // This parsing is for antibiotic batch rules, which can only have one criteria
                    // Increment the global counter that keeps track of valid drug parsings in case this is the last line of the expert file
                    // We will use this later to throw out the expert rule altogether if there are no valid drug field criteria
                    theNumDrugFieldCriteria += Information.UBound(antibioticNumbers, 1);
                    // When no antibiotics were found, nothing is appended.
                    if (Information.UBound(antibioticNumbers, 1) > 0)
                    {
                        // The value is parsed once and shared by every antibiotic on the line. All
                        // entries go to the last existing set, found by UBound below.
                        parameterValue = theAntibioticCriteriaValue;
                        ParseMacroExpertRuleAntibioticText(ref parameterValue, ref parseRelatedValues, ref antibioticResultValues);
                        // Get the starting position for the CriteriaSets array that we will be filling
                        drugFieldCriteria = Information.UBound(theExpertRule.DrugCriteriaSets, 1);
                        // When parseRelatedValues comes back true, no entries are added here,
                        // although the count was already raised above.
                        if (!parseRelatedValues)
                        {
                            // Adds one entry per antibiotic, each holding a copy of the whole
                            // antibiotic list plus its own number. For example, antibiotic numbers
                            // 3 and 7 at indexes 1 and 2 give two entries, with AntibioticNumber 3
                            // and 7, in the last set.
                            for (int a = 1, loopTo3 = Information.UBound(antibioticNumbers, 1); a <= loopTo3; a++)
                            {
                                {
                                    ref var theDrugCriteriaSet = ref theExpertRule.DrugCriteriaSets[drugFieldCriteria];
                                    {
                                        var criteriaIndex = theDrugCriteriaSet.DrugCriteriaAbridged.Length;
                                        Array.Resize(ref theDrugCriteriaSet.DrugCriteriaAbridged, Information.UBound(theDrugCriteriaSet.DrugCriteriaAbridged, 1) + 1 + 1);
                                        ref var localpDrugCriteriaAbridged = ref theDrugCriteriaSet.DrugCriteriaAbridged[criteriaIndex];
                                        localpDrugCriteriaAbridged.AntibioticNumbers = antibioticNumbers.ToArray();
                                        localpDrugCriteriaAbridged.AntibioticNumber = localpDrugCriteriaAbridged.AntibioticNumbers[a];
                                        localpDrugCriteriaAbridged.DisplayText = parameterValue;
                                        localpDrugCriteriaAbridged.DisplayTextEnglish = parameterValue;
                                        localpDrugCriteriaAbridged.TextValues = antibioticResultValues;
                                        // The same rebuild of DrugCriteria as above runs after
                                        // each added entry.
                                        modAnalysisRoutines.ParseDrugCriteriaAbridged(ref theDrugCriteriaSet.DrugCriteria, ref theDrugCriteriaSet.DrugCriteriaAbridged);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
    }
}
