/*
 * Evaluates expert rules against one isolate and builds pieces of rule and macro display text.
 * Antibiotic codes are resolved to indexes into Globals.s_labDrugs, and comma-separated result
 * conditions become a tab-separated string of comparison codes and concentrations. A rule is
 * tested in a fixed order: enabled flag, program section, organism, text and date criteria, then
 * each antibiotic statement. Arrays follow the Information.UBound convention: slot 0 is left
 * unused and real entries start at index 1.
 */
using System;
using System.Collections.Generic;
using System.Data;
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
            /// Resolves one antibiotic code to lab-drug indexes, which are appended to
            /// theAntibioticNumbers from index 1. An optional "-DISK", "-MIC" or "-ETEST" suffix
            /// limits the matches to one test method. A three-character code is a drug code or one
            /// of the keywords ALL and ANY; any other length is matched against the complete code,
            /// class or subclass.
            /// </summary>
            private static void GetAntibioticNumbers(ref string theAntibioticCode, ref int[] theAntibioticNumbers)
            {
                // Any previous contents are discarded; slot 0 is a placeholder, so an unmatched
                // code leaves UBound at 0.
                theAntibioticNumbers = new int[1];
                string baseAntibioticCode = theAntibioticCode;
                // -1 means no suffix was found, so drugs of every test method are accepted.
                int testConcentrationCutoff = -1;
                // InStr finds the suffix anywhere in the code, but Left then trims the suffix's
                // length from the end, so "AMP-DISK" becomes "AMP" with the disk cutoff.
                if (Strings.InStr(theAntibioticCode.NullSafeUpperInvariant(), "-DISK", CompareMethod.Binary) > 0)
                {
                    testConcentrationCutoff = (int)Drug.TestCodes.tstDisk;
                    baseAntibioticCode = Strings.Left(baseAntibioticCode, Strings.Len(baseAntibioticCode) - Strings.Len("-DISK"));
                }
                else if (Strings.InStr(theAntibioticCode.NullSafeUpperInvariant(), "-MIC", CompareMethod.Binary) > 0)
                {
                    testConcentrationCutoff = (int)Drug.TestCodes.tstMIC;
                    baseAntibioticCode = Strings.Left(baseAntibioticCode, Strings.Len(baseAntibioticCode) - Strings.Len("-MIC"));
                }
                else if (Strings.InStr(theAntibioticCode.NullSafeUpperInvariant(), "-ETEST", CompareMethod.Binary) > 0)
                {
                    testConcentrationCutoff = (int)Drug.TestCodes.tstEtest;
                    baseAntibioticCode = Strings.Left(baseAntibioticCode, Strings.Len(baseAntibioticCode) - Strings.Len("-ETEST"));
                }

                int i;
                // The length is taken after the suffix is trimmed, so "AMP-MIC" is handled here as
                // the drug code "AMP".
                if ((Strings.Len(baseAntibioticCode) == 3))
                {
                    switch(baseAntibioticCode.NullSafeUpperInvariant() ?? "")
                    {
                        case "ALL":
                            // UBound + 1 + 1 is the current length plus one, so each Resize adds
                            // one slot at the end. ALL stores the single marker -1, scans no drugs
                            // and ignores any suffix.
                            System.Array.Resize(ref theAntibioticNumbers, Information.UBound(theAntibioticNumbers, 1) + 1 + 1);
                            theAntibioticNumbers[Information.UBound(theAntibioticNumbers, 1)] = -1;
                            break;
                        case "ANY":
                            var loopTo = Information.UBound(Globals.s_labDrugs, 1);
                            for (i = 1; (i <= loopTo); i++)
                            {
                                // ANY compares TestMethod with the cutoff directly, unlike the
                                // other two branches, which map TestMethod through Globals.s_mic
                                // first.
                                if ((int)Globals.s_labDrugs[i].TestMethod == testConcentrationCutoff || testConcentrationCutoff == -1)
                                {
                                    System.Array.Resize(ref theAntibioticNumbers, Information.UBound(theAntibioticNumbers, 1) + 1 + 1);
                                    theAntibioticNumbers[Information.UBound(theAntibioticNumbers, 1)] = i;
                                }
                            }

                            break;
                        default:
                            var loopTo1 = Information.UBound(Globals.s_labDrugs, 1);
                            for (i = 1; (i <= loopTo1); i++)
                            {
                                if ((baseAntibioticCode.NullSafeUpperInvariant() ?? "") == (Globals.s_labDrugs[i].DrugCode.NullSafeUpperInvariant() ?? ""))
                                {
                                    // A drug passes when there is no suffix, when Globals.s_mic
                                    // maps its TestMethod to the cutoff, or when both the drug and
                                    // the suffix are Etest, whatever that mapping gives.
                                    if (testConcentrationCutoff == -1 || Globals.s_mic[(int)Globals.s_labDrugs[i].TestMethod] == testConcentrationCutoff || Globals.s_labDrugs[i].TestMethod == Drug.TestCodes.tstEtest && testConcentrationCutoff == (int)Drug.TestCodes.tstEtest)
                                    {
                                        System.Array.Resize(ref theAntibioticNumbers, Information.UBound(theAntibioticNumbers, 1) + 1 + 1);
                                        theAntibioticNumbers[Information.UBound(theAntibioticNumbers, 1)] = i;
                                    }
                                }
                            }

                            break;
                    }
                }
                else
                {
                    var loopTo2 = Information.UBound(Globals.s_labDrugs, 1);
                    for (i = 1; (i <= loopTo2); i++)
                    {
                        // A drug is skipped only when all three fields differ from the code; the
                        // non-short-circuit & still evaluates every comparison.
                        if (((Globals.s_labDrugs[i].DrugCodeComplete.NullSafeUpperInvariant() ?? "") != (baseAntibioticCode.NullSafeUpperInvariant() ?? "") & (Globals.s_labDrugs[i].DrugClass.NullSafeUpperInvariant() ?? "") != (baseAntibioticCode.NullSafeUpperInvariant() ?? "") & (Globals.s_labDrugs[i].DrugSubClass.NullSafeUpperInvariant() ?? "") != (baseAntibioticCode.NullSafeUpperInvariant() ?? "")))
                        {
                            continue;
                        }

                        if (testConcentrationCutoff == -1 || Globals.s_mic[(int)Globals.s_labDrugs[i].TestMethod] == testConcentrationCutoff || Globals.s_labDrugs[i].TestMethod == Drug.TestCodes.tstEtest && testConcentrationCutoff == (int)Drug.TestCodes.tstEtest)
                        {
                            System.Array.Resize(ref theAntibioticNumbers, Information.UBound(theAntibioticNumbers, 1) + 1 + 1);
                            theAntibioticNumbers[Information.UBound(theAntibioticNumbers, 1)] = i;
                        }
                    }
                }
            }

            /// <summary>
            /// Turns a ", "-separated list of result conditions into a tab-separated string of
            /// comparison-type numbers and concentrations in theAntibioticTextValues. An entry the
            /// parser cannot read sets theInvalidAntibioticComparison.
            /// </summary>
            private static void ParseMacroExpertRuleAntibioticText(ref string theAntibioticDisplayText, ref bool theInvalidAntibioticComparison, ref string theAntibioticTextValues)
            {
                int l;
                string[] antibioticEntries = System.Array.Empty<string>();
                AntibioticComparisonType aComparisonType = AntibioticComparisonType.Resistant;
                string sDelimiter = ", ";  // Value for theDelimiter parameter is always the same to make things easier
                int lStartIndex = 0;
                // Entries are read from index 1 onward, so slot 0 of antibioticEntries is not used.
                Misc.ParseDelimitedLine(theAntibioticDisplayText, sDelimiter, true, ref lStartIndex, ref antibioticEntries, 0, true);
                // Both outputs are reset here, so values from an earlier call never carry over.
                theAntibioticTextValues = string.Empty;
                theInvalidAntibioticComparison = false;
                var loopTo = Information.UBound(antibioticEntries, 1);
                for (l = 1; (l <= loopTo); l++)
                {
                    // Reset per entry, so category entries always write a concentration of 0.
                    float nAntibioticConcentrationInput = 0.0F;
                    // Category keywords are matched on the text after the first character and are
                    // checked before any operator. This means any entry whose tail is R, I, S, NS,
                    // NR, TESTED or NOT_TESTED becomes a category, whatever its first character
                    // is.
                    switch(Strings.Mid(antibioticEntries[l].NullSafeUpperInvariant(), 2) ?? "")
                    {

                        // Category based
                        case "R":
                                aComparisonType = AntibioticComparisonType.Resistant;
                                break;
                        case "I":
                                aComparisonType = AntibioticComparisonType.Intermediate;
                                break;
                        case "S":
                                aComparisonType = AntibioticComparisonType.Susceptible;
                                break;
                        case "NS":
                                aComparisonType = AntibioticComparisonType.NonSusceptible;
                                break;
                        case "NR":
                                aComparisonType = AntibioticComparisonType.NonResistant;
                                break;
                        case "TESTED":
                                aComparisonType = AntibioticComparisonType.Tested;
                                break;
                        case "NOT_TESTED":
                                aComparisonType = AntibioticComparisonType.NotTested;
                                break;
                        default:
                                // Two-character operators are tested before one-character ones, so
                                // ">=8" is not read as ">" followed by "=8".
                                switch(Strings.Left(antibioticEntries[l], 2) ?? "")
                                {

                                    // Concentration based
                                    case ">=":
                                            {
                                                aComparisonType = AntibioticComparisonType.GreaterThanOrEqual;
                                                // Val reads the leading number and stops at the
                                                // first character it cannot parse, so ">=16" gives
                                                // 16 and ">=x" gives 0.
                                                nAntibioticConcentrationInput = (float)Conversion.Val(Strings.Mid(antibioticEntries[l], 3));
                                                break;
                                            }

                                    case "<=":
                                            {
                                                aComparisonType = AntibioticComparisonType.LessThanOrEqual;
                                                nAntibioticConcentrationInput = (float)Conversion.Val(Strings.Mid(antibioticEntries[l], 3));
                                                break;
                                            }

                                    default:
                                            {
                                                switch(Strings.Left(antibioticEntries[l], 1) ?? "")
                                                {
                                                    case ">":
                                                            {
                                                                aComparisonType = AntibioticComparisonType.GreaterThan;
                                                                nAntibioticConcentrationInput = (float)Conversion.Val(Strings.Mid(antibioticEntries[l], 2));
                                                                break;
                                                            }

                                                    case "<":
                                                            {
                                                                aComparisonType = AntibioticComparisonType.LessThan;
                                                                nAntibioticConcentrationInput = (float)Conversion.Val(Strings.Mid(antibioticEntries[l], 2));
                                                                break;
                                                            }

                                                    case "=":
                                                            {
                                                                aComparisonType = AntibioticComparisonType.Equal;
                                                                nAntibioticConcentrationInput = (float)Conversion.Val(Strings.Mid(antibioticEntries[l], 2));
                                                                break;
                                                            }

                                                    default:
                                                            {
                                                                // The flag is never cleared inside the loop, so once
                                                                // an entry fails, no later entry is appended.
                                                                // Entries appended before it stay in the output.
                                                                theInvalidAntibioticComparison = true;
                                                                break;
                                                            }
                                                }

                                                break;
                                            }
                                }

                                break;
                            }

                    if (!theInvalidAntibioticComparison)
                    {
                        // The first Join starts from an empty string, so the result begins with a
                        // tab. The "d" format writes the enum's numeric value rather than its
                        // name.
                        theAntibioticTextValues = string.Join("\t", theAntibioticTextValues, aComparisonType.ToString("d"), nAntibioticConcentrationInput);
                    }
                }

                if (!string.IsNullOrEmpty(theAntibioticTextValues))
                {
                    // With the closing tab, a single entry ">=16" yields a tab, the
                    // GreaterThanOrEqual number, a tab, 16 and a tab. An empty list, or one whose
                    // first entry is invalid, stays empty.
                    theAntibioticTextValues = theAntibioticTextValues + "\t";
                }
            }

            /// <summary>
            /// Decides whether rule theRuleNumber fires for the current isolate. When
            /// ifRetrieveImplicatedAntibiotics is set, it also gathers the antibiotics that matched
            /// into theImplicatedAntibiotics. Returning false can mean the rule is disabled, the
            /// section is not enabled for rules, or a test failed.
            /// </summary>
            private static bool IfExpertRuleApplies(ref string theCalnevioSection, ref bool ifPrintFromScreen, ref ExpertRule[] theExpertRules, ref int theRuleNumber, ref DataField[] theDataFields, ref DataFieldOtherInfo[] theDataFieldsOtherInfo, IDataReader inputReader, Dictionary<string, object> recordValues, Organism theOrganism, ref int theOrganismDrugPanel, ref Drug[] theDrugs, ref CurrentDrug[] theCurrentDrugs, bool ifRetrieveImplicatedAntibiotics, ref bool[] theImplicatedAntibiotics)
            {
                bool lcIfExpertRuleApplies;
                bool ifOrganismOK;
                var ifTextAndDateCriteriaOK = false;
                float lStartAge = 0.0f;
                float lEndAge = 0.0f;
                bool[] tmpImplicatedAntibiotics = new bool[0];

                if (!theExpertRules[theRuleNumber].RuleEnabled)
                    return false;

                if (ifRetrieveImplicatedAntibiotics)
                {
                    // Matches are collected in a copy and written back only when the rule applies,
                    // so a rule that fails partway leaves the caller's flags untouched.
                    tmpImplicatedAntibiotics = theImplicatedAntibiotics.ToArray();
                }

                // Rules run only in data entry when that option is on, or in data analysis when
                // alerts, isolate listing, isolate alerts or quick special reports are active.
                // Otherwise the block is skipped and the method returns false.
                if (theCalnevioSection == "DATA ENTRY" && Globals.s_ifUseExpertRulesDataEntry || theCalnevioSection == "DATA ANALYSIS" && (Globals.s_analysisAlerts.ShowMicrobiologicalAlerts || Globals.Analysis.Study == AnalysisStudyTypes.IsolateListing || Globals.Analysis.Study == AnalysisStudyTypes.IsolateAlerts || s_quickAnalysisSpecialReports))
                {
                    // UBound above 0 means the rule lists organisms; a rule without organisms is
                    // instead tied to an antibiotic panel, which must equal theOrganismDrugPanel.
                    if (Information.UBound(theExpertRules[theRuleNumber].Organisms, 1) > 0)
                    {

                        // Check the organism
                        ifOrganismOK = CheckExpertRuleOrganism(theExpertRules[theRuleNumber], theOrganism);
                    }
                    else
                    {
                        ifOrganismOK = theOrganismDrugPanel == theExpertRules[theRuleNumber].AbxSelectivePanel;
                    }

                    // Can we skip to the next organism?
                    if (!ifOrganismOK)
                        return false;

                    // Now check the criteria & antibiotics (order in which they're checked doesn't matter)

                    // Skip text and date criteria check if it doesn't need to be checked (a rule
                    // starts with one empty antibiotic statement, so an organism-only rule applies here)
                    if (Information.UBound(theExpertRules[theRuleNumber].Criteria, 1) == 0 && theExpertRules[theRuleNumber].DrugCriteriaSets.Skip(1).All(set => Information.UBound(set.DrugCriteria, 1) == 0))
                        return true;
                    // A criteria failure ends the check only in AND mode. In OR mode the
                    // antibiotic statements below can still make the rule apply.
                    if (Information.UBound(theExpertRules[theRuleNumber].Criteria, 1) > 0)
                    {
                        CalculateStartEndAge(ref theExpertRules[theRuleNumber].Criteria, ref theDataFields, ref lStartAge, ref lEndAge);
                        CheckTextAndDateCriteriaAgainstReader(theCalnevioSection, ifPrintFromScreen, theExpertRules[theRuleNumber].Criteria, theExpertRules[theRuleNumber].UseOrOperator, theDataFields, theDataFieldsOtherInfo, inputReader, recordValues, ref ifTextAndDateCriteriaOK, lStartAge, lEndAge);
                        if (!ifTextAndDateCriteriaOK && !theExpertRules[theRuleNumber].UseOrOperator)
                        {
                            return false;
                        }
                    }

                    // RuleSource sets how statements are combined: user-defined rules pass the
                    // rule's own operator to CheckAntibioticCriteria, while every other source
                    // passes true.
                    switch(theExpertRules[theRuleNumber].RuleSource.NullSafeUpperInvariant() ?? "")
                    {

                        // User-defined - must check for all rules
                        case "USER-DEFINED":
                                {
                                    // Check antibiotic criteria

                                    var loopTo = Information.UBound(theExpertRules[theRuleNumber].DrugCriteriaSets, 1);
                                    for (int lStatementNum = 1; (lStatementNum <= loopTo); lStatementNum++)
                                    {
                                        if (Information.UBound(theExpertRules[theRuleNumber].DrugCriteriaSets[lStatementNum].DrugCriteria, 1) != 0)
                                        {
                                            bool tmpAntibioticMatches = false;
                                            // CheckAntibioticCriteria receives the operator by
                                            // reference, and the next line stores whatever it
                                            // returns back onto the rule. A change made there
                                            // therefore affects the remaining statements and later
                                            // calls.
                                            var localUseOrOperator = theExpertRules[theRuleNumber].UseOrOperator;
                                            CheckAntibioticCriteria(ref theCalnevioSection, ref theDrugs, ref theCurrentDrugs, ref theExpertRules[theRuleNumber].DrugCriteriaSets[lStatementNum].DrugCriteria, ref localUseOrOperator, ref tmpAntibioticMatches, ifRetrieveImplicatedAntibiotics, ref tmpImplicatedAntibiotics, inputReader, recordValues);
                                            theExpertRules[theRuleNumber].UseOrOperator = localUseOrOperator;
                                            // In AND mode a missed statement fails the rule and a
                                            // matched one marks it as applying. In OR mode the
                                            // first match succeeds at once, unless implicated
                                            // antibiotics are being gathered, in which case every
                                            // statement is still checked.
                                            if (!tmpAntibioticMatches && !theExpertRules[theRuleNumber].UseOrOperator)
                                            {
                                                return false;
                                            }
                                            else if (tmpAntibioticMatches && theExpertRules[theRuleNumber].UseOrOperator)
                                            {
                                                if (!ifTextAndDateCriteriaOK)
                                                    ifTextAndDateCriteriaOK = true;
                                                if (!ifRetrieveImplicatedAntibiotics)
                                                {
                                                    return true;
                                                }
                                            }
                                            else if (tmpAntibioticMatches && !theExpertRules[theRuleNumber].UseOrOperator && !ifTextAndDateCriteriaOK)
                                            {
                                                ifTextAndDateCriteriaOK = true;
                                            }
                                        }
                                    }

                                    break;
                                }

                        default:
                                {
                                    // Other rule sources
                                    var loopTo1 = Information.UBound(theExpertRules[theRuleNumber].DrugCriteriaSets, 1);
                                    for (int lStatementNum = 1; (lStatementNum <= loopTo1); lStatementNum++)
                                    {
                                        bool tmpAntibioticMatches = false;
                                        if (Information.UBound(theExpertRules[theRuleNumber].DrugCriteriaSets[lStatementNum].DrugCriteria, 1) != 0)
                                        {
                                            // Entries within a statement from a non-user source
                                            // are always checked with the OR operator, whatever
                                            // the rule's own setting is.
                                            bool useOrOperator = true;
                                            CheckAntibioticCriteria(ref theCalnevioSection, ref theDrugs, ref theCurrentDrugs, ref theExpertRules[theRuleNumber].DrugCriteriaSets[lStatementNum].DrugCriteria, ref useOrOperator, ref tmpAntibioticMatches, ifRetrieveImplicatedAntibiotics, ref tmpImplicatedAntibiotics, inputReader, recordValues);
                                            // The rule's operator still decides how statements
                                            // combine: in OR mode one match suffices, and in AND
                                            // mode every non-empty statement must match.
                                            if (theExpertRules[theRuleNumber].UseOrOperator)
                                            {
                                                if (tmpAntibioticMatches)
                                                {
                                                    ifTextAndDateCriteriaOK = true;

                                                    // First rule matched - done unless we're retrieving all implicated antibiotics
                                                    if (!ifRetrieveImplicatedAntibiotics)
                                                    {
                                                        return true;
                                                    }
                                                }
                                            }
                                            else if (tmpAntibioticMatches)
                                            {
                                                if (!ifTextAndDateCriteriaOK)
                                                    ifTextAndDateCriteriaOK = true;
                                            }
                                            else
                                            {
                                                // We're not using the OR operator and not every rule is met, so skip this expert rule
                                                ifTextAndDateCriteriaOK = false;
                                                return false;
                                            }
                                        }
                                        else if (Information.UBound(theExpertRules[theRuleNumber].Criteria, 1) == 0)
                                        {
                                            // An empty statement ends the check with false only
                                            // when the rule also has no text or date criteria.
                                            // Organism-only rules were already accepted earlier.
                                            return false;
                                        }
                                    }

                                    break;
                                }
                    }

                    // The gathered antibiotics are published only when the rule applies; a rule
                    // that does not apply discards them.
                    if (ifRetrieveImplicatedAntibiotics & ifTextAndDateCriteriaOK)
                    {
                        theImplicatedAntibiotics = tmpImplicatedAntibiotics.ToArray();
                    }
                }

                // The result stays false when the section check above did not pass, because the
                // flag starts false.
                lcIfExpertRuleApplies = ifTextAndDateCriteriaOK;
                return lcIfExpertRuleApplies;
            }

            /// <summary>
            /// Maps an interval code to the singular name of its unit, for example "q" to
            /// "Quarter". Matching is case-sensitive, and null or any other code gives an empty
            /// string.
            /// </summary>
            private static string GetTimeIntervalText(string theTimeInterval)
            {
                switch (theTimeInterval ?? "")
                {
                    case "d":
                            return "Day";
                    case "w":
                            return "Week";
                    case "m":
                            return "Month";
                    case "q":
                            return "Quarter";
                    case "yyyy":
                            return "Year";
                    default:
                            return string.Empty;
                }
            }

            /// <summary>
            /// Returns a suffix only when exactly one of tables or graphs is chosen; both or
            /// neither give an empty string.
            /// </summary>
            private static string GetTablesAndGraphsMacroTest(bool ifTables, bool ifGraphs)
            {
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
}
