/*
 * Turns expert-rule text into lookups against the lab's configured drugs, and decides whether one
 * expert rule fires for the current isolate. GetAntibioticNumbers resolves a drug code, class or
 * subclass, optionally suffixed with a test method, into 1-based indexes into Globals.s_labDrugs.
 * ParseMacroExpertRuleAntibioticText turns comma-separated result conditions into a tab-delimited
 * string of comparison codes and numeric thresholds. IfExpertRuleApplies checks, in order, the
 * rule's enabled flag, the program section, the organism or drug panel, the patient criteria and
 * each antibiotic criteria set, and can also collect which antibiotics were implicated. Two small
 * helpers return display labels for a time-interval code and for a tables or graphs choice.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {

        internal partial class ExpertRules
        {
            /// <summary>
            /// Fills theAntibioticNumbers with the 1-based indexes of matching lab drugs. Element 0
            /// stays 0 and is not a match, so an empty result has an upper bound of 0. For example,
            /// "AMP-MIC" becomes code "AMP" with method 1. Every lab drug whose code is AMP and
            /// whose s_mic entry for its test method is 1 is then appended, giving something like
            /// {0, 4, 9}.
            /// </summary>
            private static void GetAntibioticNumbers(ref string theAntibioticCode, ref int[] theAntibioticNumbers)
            {
                // Replaces whatever array the caller passed, so results never accumulate across
                // calls.
                theAntibioticNumbers = new int[1];

                int i;
                string tempStr = theAntibioticCode;

                // The test method wanted is -1 for any, 0 for disk, 1 for MIC and 2 for E-test.
                // The matching suffix is then cut off the end by its length so the bare code
                // remains.
                int theMic = -1;

                // The suffix test runs on the uppercase form, so "amp-disk" is recognised too.
                // Only the first suffix found, in the order DISK, MIC, ETEST, is used.
                if (Strings.InStr(tempStr.NullSafeUpperInvariant(), "-DISK", CompareMethod.Binary) > 0)
                {
                    theMic = 0;
                    tempStr = Strings.Left(tempStr, Strings.Len(tempStr) - Strings.Len("-DISK"));
                }
                else if (Strings.InStr(theAntibioticCode.NullSafeUpperInvariant(), "-MIC", CompareMethod.Binary) > 0)
                {
                    theMic = 1;
                    tempStr = Strings.Left(tempStr, Strings.Len(tempStr) - Strings.Len("-MIC"));
                }
                else if (Strings.InStr(theAntibioticCode.NullSafeUpperInvariant(), "-ETEST", CompareMethod.Binary) > 0)
                {
                    theMic = 2;
                    tempStr = Strings.Left(tempStr, Strings.Len(tempStr) - Strings.Len("-ETEST"));
                }

                // Exactly three characters left means either a short drug code or one of the
                // keywords ALL and ANY. Any other length is matched against the complete code,
                // class and subclass instead.
                if (Strings.Len(tempStr) == 3)
                {
                    switch (tempStr.NullSafeUpperInvariant() ?? "")
                    {
                        case "ALL":
                            {
                                // ALL yields the single entry -1 rather than a list of drugs, and
                                // any test-method suffix is ignored.
                                Array.Resize(ref theAntibioticNumbers, Information.UBound(theAntibioticNumbers, 1) + 1 + 1);
                                theAntibioticNumbers[Information.UBound(theAntibioticNumbers, 1)] = -1;
                                break;
                            }

                        case "ANY":
                            {
                                int loopTo = Information.UBound(Globals.s_labDrugs, 1);
                                for (i = 1; i <= loopTo; i++)
                                {
                                    // ANY compares the raw TestMethod value with the wanted
                                    // method, whereas the other branches go through s_mic. With no
                                    // suffix, every lab drug is taken.
                                    if ((int)Globals.s_labDrugs[i].TestMethod == theMic || theMic == -1)
                                    {
                                        Array.Resize(ref theAntibioticNumbers, Information.UBound(theAntibioticNumbers, 1) + 1 + 1);
                                        theAntibioticNumbers[Information.UBound(theAntibioticNumbers, 1)] = i;
                                    }
                                }

                                break;
                            }

                        default:
                            {
                                int loopTo1 = Information.UBound(Globals.s_labDrugs, 1);
                                for (i = 1; i <= loopTo1; i++)
                                {
                                    if ((Globals.s_labDrugs[i].DrugCode.NullSafeUpperInvariant() ?? "") == (tempStr.NullSafeUpperInvariant() ?? ""))
                                    {
                                        // A drug qualifies when no method was asked for, when
                                        // s_mic maps its test method to the wanted one, or when it
                                        // is an ETESTMIC drug and E-test was asked for.
                                        if (theMic == -1 || Globals.s_mic[(int)Globals.s_labDrugs[i].TestMethod] == theMic || (Globals.s_labDrugs[i].TestMethod == TorroTec.Drug.TestCodes.ETESTMIC && theMic == 2))
                                        {
                                            // The array grows by one per match, so the newest
                                            // index always sits at the upper bound.
                                            Array.Resize(ref theAntibioticNumbers, Information.UBound(theAntibioticNumbers, 1) + 1 + 1);
                                            theAntibioticNumbers[Information.UBound(theAntibioticNumbers, 1)] = i;
                                        }
                                    }
                                }

                                break;
                            }
                    }
                }
                else
                {
                    int loopTo2 = Information.UBound(Globals.s_labDrugs, 1);
                    for (i = 1; i <= loopTo2; i++)
                    {
                        // A shared name such as a class matches every lab drug carrying it, so one
                        // code can yield several indexes. The comparison is case-insensitive
                        // because both sides are upper-cased.
                        if ((Globals.s_labDrugs[i].DrugCodeComplete.NullSafeUpperInvariant() ?? "") == (tempStr.NullSafeUpperInvariant() ?? "") || (Globals.s_labDrugs[i].DrugClass.NullSafeUpperInvariant() ?? "") == (tempStr.NullSafeUpperInvariant() ?? "") || (Globals.s_labDrugs[i].DrugSubClass.NullSafeUpperInvariant() ?? "") == (tempStr.NullSafeUpperInvariant() ?? ""))
                        {
                            // Same test-method filter as for three-character codes.
                            if (theMic == -1 || Globals.s_mic[(int)Globals.s_labDrugs[i].TestMethod] == theMic || (Globals.s_labDrugs[i].TestMethod == TorroTec.Drug.TestCodes.ETESTMIC && theMic == 2))
                            {
                                Array.Resize(ref theAntibioticNumbers, Information.UBound(theAntibioticNumbers, 1) + 1 + 1);
                                theAntibioticNumbers[Information.UBound(theAntibioticNumbers, 1)] = i;
                            }
                        }
                    }
                }
            }

            /// <summary>
            /// Splits the display text on ", " and builds theAntibioticTextValues as tab-separated
            /// pairs of each comparison's numeric enum value and its threshold, with a leading and
            /// a trailing tab. For example, "&gt;=16" gives a tab, GreaterThanOrEqual's number, a
            /// tab, 16 and a final tab.
            /// </summary>
            private static void ParseMacroExpertRuleAntibioticText(ref string theAntibioticDisplayText, ref bool theInvalidAntibioticComparison, ref string theAntibioticTextValues)
            {
                int i;
                string[] theValues = Array.Empty<string>();
                // This is overwritten for each value that parses, so the starting value never
                // reaches the output.
                AntibioticComparisonType theAntibioticComparison = AntibioticComparisonType.Resistant;
                int arrayIndex = 0;
                // The loop below starts at index 1, so the parsed values are read as 1-based.
                TorroTec.Misc.ParseDelimitedLine(theAntibioticDisplayText, ", ", true, ref arrayIndex, ref theValues, 0, true);

                theAntibioticTextValues = string.Empty;
                // Once set, this flag is never cleared inside the loop, so no value after the
                // first unrecognised one is appended.
                theInvalidAntibioticComparison = false;

                int loopTo = Information.UBound(theValues, 1);
                for (i = 1; i <= loopTo; i++)
                {
                    // Category comparisons such as R or TESTED carry no threshold and are written
                    // with 0.
                    float theAntibioticResult = 0.0f;

                    // Remove the '<Antibiotic>-' from the value to compare
                    switch (Strings.Mid(theValues[i].NullSafeUpperInvariant(), 2) ?? "")
                    {
                        // Category keywords are matched against the value with its first character
                        // dropped and upper-cased. A value therefore needs a one-character prefix
                        // before R, I, S, NS, NR, TESTED or NOT_TESTED to match.
                        case "R":
                            {
                                theAntibioticComparison = AntibioticComparisonType.Resistant;
                                break;
                            }

                        case "I":
                            {
                                theAntibioticComparison = AntibioticComparisonType.Intermediate;
                                break;
                            }

                        case "S":
                            {
                                theAntibioticComparison = AntibioticComparisonType.Susceptible;
                                break;
                            }

                        case "NS":
                            {
                                theAntibioticComparison = AntibioticComparisonType.NonSusceptible;
                                break;
                            }

                        case "NR":
                            {
                                theAntibioticComparison = AntibioticComparisonType.NonResistant;
                                break;
                            }

                        case "TESTED":
                            {
                                theAntibioticComparison = AntibioticComparisonType.Tested;
                                break;
                            }

                        case "NOT_TESTED":
                            {
                                theAntibioticComparison = AntibioticComparisonType.NotTested;
                                break;
                            }

                        default:
                            {
                                // Numeric comparisons are read from the untrimmed value. The
                                // two-character operators are tested first so that ">=4" is not
                                // taken as ">" followed by "=4".
                                switch (Strings.Left(theValues[i], 2) ?? "")
                                {
                                    case ">=":
                                        {
                                            theAntibioticComparison = AntibioticComparisonType.GreaterThanOrEqual;

                                            // v5.6
                                            theAntibioticResult = (float)Convert.ToDouble(Strings.Mid(theValues[i], 3), CultureInfo.InvariantCulture);
                                            break;
                                        }

                                    case "<=":
                                        {
                                            theAntibioticComparison = AntibioticComparisonType.LessThanOrEqual;

                                            // v5.6
                                            theAntibioticResult = (float)Convert.ToDouble(Strings.Mid(theValues[i], 3), CultureInfo.InvariantCulture);
                                            break;
                                        }

                                    default:
                                        {
                                            switch (Strings.Left(theValues[i], 1) ?? "")
                                            {
                                                case ">":
                                                    {
                                                        theAntibioticComparison = AntibioticComparisonType.GreaterThan;

                                                        // v5.6
                                                        theAntibioticResult = (float)Convert.ToDouble(Strings.Mid(theValues[i], 2), CultureInfo.InvariantCulture);
                                                        break;
                                                    }

                                                case "<":
                                                    {
                                                        theAntibioticComparison = AntibioticComparisonType.LessThan;

                                                        // v5.6
                                                        theAntibioticResult = (float)Convert.ToDouble(Strings.Mid(theValues[i], 2), CultureInfo.InvariantCulture);
                                                        break;
                                                    }

                                                case "=":
                                                    {
                                                        theAntibioticComparison = AntibioticComparisonType.Equal;

                                                        // v5.6
                                                        theAntibioticResult = (float)Convert.ToDouble(Strings.Mid(theValues[i], 2), CultureInfo.InvariantCulture);
                                                        break;
                                                    }

                                                default:
                                                    {
                                                        // Any other leading character marks the whole text
                                                        // invalid.
                                                        theInvalidAntibioticComparison = true;
                                                        break;
                                                    }
                                            }

                                            break;
                                        }
                                }

                                break;
                            }
                    }

                    // Each accepted value adds a tab, the enum number, another tab and the
                    // threshold.
                    if (!theInvalidAntibioticComparison)
                        // v5.6
                        theAntibioticTextValues += "\t" + theAntibioticComparison.ToString("d") + "\t" + theAntibioticResult;
                }

                // The closing tab is added only when something was written, so empty input, or
                // input whose first value is invalid, leaves an empty string.
                if (!string.IsNullOrEmpty(theAntibioticTextValues))
                    theAntibioticTextValues += "\t";
            }

            /// <summary>
            /// Decides whether rule theRuleNumber fires for the isolate read from inputReader or
            /// recordValues. It runs only in DATA ENTRY with expert rules enabled there, or in DATA
            /// ANALYSIS with microbiological alerts, an isolate listing or alerts study, or quick
            /// special reports; otherwise it returns false. Under the OR operator it returns true
            /// at the first matching set, unless implicated antibiotics are being collected, in
            /// which case every set is evaluated. theImplicatedAntibiotics changes only when the
            /// rule applies after the drug-set checks.
            /// </summary>
            private static bool IfExpertRuleApplies(ref string theCalnevioSection, ref bool ifPrintFromScreen, ref ExpertRule[] theExpertRules, ref int theRuleNumber, ref TorroTec.DataField[] theDataFields, ref DataFieldOtherInfo[] theDataFieldsOtherInfo, System.Data.IDataReader inputReader, Dictionary<string, object> recordValues, TorroTec.Organism theOrganism, ref int theOrganismDrugPanel, ref TorroTec.Drug[] theDrugs, ref CurrentDrug[] theCurrentDrugs, bool ifRetrieveImplicatedAntibiotics, ref bool[] theImplicatedAntibiotics)
            {
                bool ifRuleApplies = false;

                bool ifRuleOrganismMatches;
                float theStartAge = 0.0f;
                float theEndAge = 0.0f;
                var useOrOp2 = false;
                bool ifDrugCriteriaSetFound;

                // Working copy of the implicated flags, so a rule that fails partway leaves the
                // caller's array untouched.
                bool[] tempImplicatedAbx = Array.Empty<bool>();

                // Rule is not enabled
                if (theExpertRules[theRuleNumber].RuleEnabled == false)
                {
                    return false;
                }

                // Make a copy so need to restore later if rule does not run ...
                if (ifRetrieveImplicatedAntibiotics)
                    tempImplicatedAbx = theImplicatedAntibiotics.ToArray();

                // Should rule be run ?
                if (theCalnevioSection == "DATA ENTRY" & Globals.s_ifUseExpertRulesDataEntry || theCalnevioSection == "DATA ANALYSIS" & (Globals.s_analysisAlerts.ShowMicrobiologicalAlerts | Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing | Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts | s_quickAnalysisSpecialReports))
                {
                    // Need to check if organism names are specified
                    if (Information.UBound(theExpertRules[theRuleNumber].Organisms, 1) > 0)
                        ifRuleOrganismMatches = CheckExpertRuleOrganism(theExpertRules[theRuleNumber], theOrganism);
                    else
                        ifRuleOrganismMatches = theOrganismDrugPanel == theExpertRules[theRuleNumber].AbxSelectivePanel;

                    // Rules that list organisms are checked by CheckExpertRuleOrganism. Rules
                    // without organisms instead require the isolate's drug panel to equal the
                    // rule's AbxSelectivePanel.
                    if (!ifRuleOrganismMatches)
                    {
                        return false;
                    }

                    // Need to check if criteria and antibiotic drug criteria are specified
                    if (Information.UBound(theExpertRules[theRuleNumber].Criteria, 1) == 0 && Information.UBound(theExpertRules[theRuleNumber].DrugCriteriaSets, 1) == 0)
                    {
                        // If no organism, criteria or antibiotic drug criteria -> Rule applies
                        return true;
                    }
                    // Need to check if criteria are specified

                    if (Information.UBound(theExpertRules[theRuleNumber].Criteria, 1) > 0)
                    {
                        // Need to know age criteria ...
                        modAnalysisRoutines.CalculateStartEndAge(ref theExpertRules[theRuleNumber].Criteria, ref theDataFields, ref theStartAge, ref theEndAge);
                        // Sets ifRuleApplies from the record's text and date fields, using the age
                        // range just computed. Under AND a failure ends the check. Under OR a
                        // failure leaves ifRuleApplies false, but the antibiotic sets can still
                        // make the rule apply.
                        modAnalysisRoutines.CheckTextAndDateCriteriaAgainstReader(theCalnevioSection, ifPrintFromScreen, theExpertRules[theRuleNumber].Criteria, theExpertRules[theRuleNumber].UseOrOperator, theDataFields, theDataFieldsOtherInfo, inputReader, recordValues, ref ifRuleApplies, theStartAge, theEndAge);
                        if (!ifRuleApplies && !theExpertRules[theRuleNumber].UseOrOperator)
                        {
                            return false;
                        }
                    }
                    // Need to check if antibiotic drug criteria are specified ...
                    switch (theExpertRules[theRuleNumber].RuleSource.NullSafeUpperInvariant() ?? "")
                    {
                        // User-defined rules combine sets with the rule's own operator: under AND
                        // every non-empty set must be found, under OR one found set is enough.
                        // Sets with no criteria are skipped.
                        case "USER-DEFINED":
                            {
                                {
                                    var withBlock = Information.UBound(theExpertRules[theRuleNumber].DrugCriteriaSets, 1);
                                    for (int j = 1; j <= withBlock; j++)
                                    {
                                        if (Information.UBound(theExpertRules[theRuleNumber].DrugCriteriaSets[j].DrugCriteria, 1) != 0)
                                        {
                                            ifDrugCriteriaSetFound = false;
                                            useOrOp2 = theExpertRules[theRuleNumber].UseOrOperator;
                                            // The operator is passed by reference and copied back
                                            // into the rule. Any change CheckAntibioticCriteria
                                            // makes to it therefore persists on the rule and
                                            // governs the remaining sets and later calls.
                                            CheckAntibioticCriteria(ref theCalnevioSection, ref theDrugs, ref theCurrentDrugs, ref theExpertRules[theRuleNumber].DrugCriteriaSets[j].DrugCriteria, ref useOrOp2, ref ifDrugCriteriaSetFound, ifRetrieveImplicatedAntibiotics, ref tempImplicatedAbx, inputReader, recordValues);
                                            theExpertRules[theRuleNumber].UseOrOperator = useOrOp2;
                                            if (!ifDrugCriteriaSetFound && !theExpertRules[theRuleNumber].UseOrOperator)
                                            {
                                                return false;
                                            }
                                            else if (ifDrugCriteriaSetFound && theExpertRules[theRuleNumber].UseOrOperator)
                                            {
                                                if (!ifRuleApplies)
                                                    ifRuleApplies = true;
                                                // When implicated antibiotics are being collected,
                                                // the loop continues so that every matching set can
                                                // add its flags.
                                                if (!ifRetrieveImplicatedAntibiotics)
                                                {
                                                    return true;
                                                }
                                            }
                                            else if (ifDrugCriteriaSetFound && !theExpertRules[theRuleNumber].UseOrOperator)
                                            {
                                                if (!ifRuleApplies)
                                                    ifRuleApplies = true;
                                            }
                                        }
                                    }
                                }

                                break;
                            }

                        default:
                            {
                                {
                                    // For other rule sources, CheckAntibioticCriteria is always
                                    // called with true, and the rule's operator is neither passed
                                    // nor altered. Here the rule's operator decides only how the
                                    // set results combine.
                                    var withBlock = Information.UBound(theExpertRules[theRuleNumber].DrugCriteriaSets, 1);
                                    for (int j = 1; j <= withBlock; j++)
                                    {
                                        bool ifFoundCriteriaSetReduced = false;
                                        if (Information.UBound(theExpertRules[theRuleNumber].DrugCriteriaSets[j].DrugCriteria, 1) != 0)
                                        {
                                            useOrOp2 = true;
                                            CheckAntibioticCriteria(ref theCalnevioSection, ref theDrugs, ref theCurrentDrugs, ref theExpertRules[theRuleNumber].DrugCriteriaSets[j].DrugCriteria, ref useOrOp2, ref ifFoundCriteriaSetReduced, ifRetrieveImplicatedAntibiotics, ref tempImplicatedAbx, inputReader, recordValues);
                                            if (theExpertRules[theRuleNumber].UseOrOperator)
                                            {
                                                if (ifFoundCriteriaSetReduced)
                                                {
                                                    if (!ifRuleApplies)
                                                        ifRuleApplies = true;
                                                    if (!ifRetrieveImplicatedAntibiotics)
                                                        return true;
                                                }
                                            }
                                            else if (ifFoundCriteriaSetReduced)
                                            {
                                                if (!ifRuleApplies)
                                                    ifRuleApplies = true;
                                            }
                                            else
                                            {
                                                // Under AND, a single unmatched set fails the whole
                                                // rule, even if earlier sets or the patient criteria
                                                // matched.
                                                ifRuleApplies = false;
                                                return false;
                                            }
                                        }
                                        else if (Information.UBound(theExpertRules[theRuleNumber].Criteria, 1) == 0)
                                        {
                                            // Antibiotic criteria set has no criteria - but organism / other criteria may have been specified; expert rule fails
                                            return false;
                                        }
                                    }
                                }

                                break;
                            }
                    }

                    // Set the implicated abx flags
                    if (ifRetrieveImplicatedAntibiotics & ifRuleApplies)
                        theImplicatedAntibiotics = tempImplicatedAbx.ToArray();
                }

                // A rule whose patient criteria are absent and whose criteria sets are all empty
                // ends false here. Every false return above happens before the copy-back, as does
                // the early true for rules with no criteria.
                return ifRuleApplies;
            }

            /// <summary>
            /// Maps the interval codes d, w, m, q and yyyy to singular labels. The match is
            /// case-sensitive, and any other code, or null, gives an empty string.
            /// </summary>
            private static string GetTimeIntervalText(string theTimeInterval)
            {
                switch (theTimeInterval ?? "")
                {
                    case "d":
                        {
                            return "Day";
                        }

                    case "w":
                        {
                            return "Week";
                        }

                    case "m":
                        {
                            return "Month";
                        }

                    case "q":
                        {
                            return "Quarter";
                        }

                    case "yyyy":
                        {
                            return "Year";
                        }

                    default:
                        {
                            return string.Empty;
                        }
                }
            }

            /// <summary>
            /// Returns a suffix naming the output type only when exactly one of tables and graphs
            /// is chosen. Both or neither give an empty string.
            /// </summary>
            private static string GetTablesAndGraphsMacroTest(bool ifTables, bool ifGraphs)
            {
                if (ifTables && !ifGraphs)
                {
                    return " (Tables)";
                }
                else if (!ifTables & ifGraphs)
                {
                    return " (Graphs)";
                }
                else
                {
                    return string.Empty;
                }
            }
        }
    }
}
