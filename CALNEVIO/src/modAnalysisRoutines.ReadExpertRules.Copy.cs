/*
 * Loads expert rules of one requested type into TheExpertRules, either from a sectioned text file
 * or from rows of a shared expert-rule table. In the text path, each non-blank line is split into
 * a key and a value, and only lines inside a section that matches TheExpertRuleType are processed.
 * Each rule is built up in a working ExpertRule and passed to CheckAndSaveExpertRule when the next
 * rule starts or the file ends. In the table path, each row of the chosen rule set becomes one
 * rule, but only active rows of type ALERT are saved. Both paths then run TranslateExpertRules,
 * and interpretation-rule loads also pass the on/off flags to DefineAbxInterpretationRules.
 */
using System;
using System.Data;
using System.IO;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using TorroTec;
using TorroTec.CodeLookup;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class ExpertRules
        {
            // Program Description: This program is the code for the expert rules engine that determines which
            //  expert rules are satisfied by each set of data isolates.

            public static void ReadExpertRules(ref string TheFilePath, ref string TheFileName, ref string TheFileType, ref string TheExpertRuleType, ref ExpertRule[] TheExpertRules, ref string TheRuleSet, ref bool IfReinitalizeRules)

            {
                // PURPOSE: This procedure reads an expert rules file.
                // VARIABLES:
                // TheExpertRuleType - "SELECTIVE ANTIBIOTIC REPORTING RULES", "MODIFY ANTIBIOTIC INTERPRETATIONS", "USER-DEFINED ALERTS", "PRE-DEFINED ALERTS"
                // TheExpertRules(i) - the expert rules contents

                ExpertRule L_RuleZero = new ExpertRule();
                // This initial rule only collects lines that come before the first rule-start key
                // of a section. It is never saved, because L_NewRule stays false until a
                // rule-start key is seen.
                L_RuleZero.Initialize();
                // Becomes true once a rule-start key has been seen in the text file, or for each
                // database row. A pending text rule is only handed to CheckAndSaveExpertRule while
                // this is true, so lines before any rule cannot produce a rule.
                bool L_NewRule = false;
                // Counts the isolate-level criteria of the current rule: one per ISOLATES line in
                // the text path, and one per organism-modifier term in the table path, unless
                // other-result criteria later replace the count. The count goes to
                // CheckAndSaveExpertRule.
                int L_RuleV02_CritA = 0;
                // Passed by reference to CheckExpertRuleAntibioticCriteria, which updates it for
                // antibiotic criteria. It is reset to zero for each new rule.
                int L_RuleV02_CritB = 0;
                // Holds the 1-based position of the first "=" in the current line or term, or 0
                // when there is none. That position decides how the line is split into key and
                // value.
                int Y3;
                // Receives the value part of a text line, meaning the text after "=" or the text
                // given back by AdjustExpertAntibioticParameterText. Any parenthesised qualifier
                // is later cut off it.
                string J_LeftVar = string.Empty;
                // Receives the key part of a text line, meaning the text before "=", or the whole
                // line when there is no "=". ISOLATES: and ANTIBIOTICS: prefixes are later reduced
                // to the bare keyword.
                string J_RightVar = string.Empty;
                int J, Q;
                // Reused buffer that receives the output of Misc.ParseDelimitedLine. Callers here
                // read it from index 1 up to its upper bound, so index 0 is never read.
                string[] L_CriteriaAll1 = Array.Empty<string>();
                string[] L_CriteriaOtherSections1 = Array.Empty<string>();
                string[] L_CriteriaFieldParts1 = Array.Empty<string>();
                string[] L_CriteriaModifiers1 = Array.Empty<string>();
                string[] L_CriteriaOther1 = Array.Empty<string>();
                string L_OrganismEntry = string.Empty;
                string L_LeftSide = string.Empty;
                string L_LeftSideIgnoreCase = string.Empty;
                // Holds the EXCLUDE flag of the latest ISOLATES line. It is assigned only in the
                // text branch, so in the table branch it keeps its initial false value.
                bool W = false;
                int X3;
                // While true, the next organism line replaces the rule's organism list with a
                // fresh one-slot array. It is set back to true at each new text rule.
                bool L_ablOrg = false;
                bool L_FirstTimeCriteriaISOLATES = false;
                bool L_FirstTimeCriteriaANTIBIOTICS = false;
                bool L_AbxFirstCriterion = false;
                bool L_ChangeInterpFirstCriterion = false;
                int X1;
                string X2 = string.Empty;
                // True only while reading inside a section whose header matches TheExpertRuleType.
                // Lines read while it is false are skipped.
                bool Y1 = false;
                // On/off flags for the built-in interpretation rules, indexed 1 to 5. They are
                // only sized and given defaults when rules are reinitialised for MODIFY ANTIBIOTIC
                // INTERPRETATIONS.
                bool[] X5 = Array.Empty<bool>();
                // The key that starts a new rule in the current section. It is set by each
                // recognised section header and compared against every key that follows.
                string f_ExpertRuleElement = String.Empty;
                // Holds the value of the latest ANTIBIOTIC PANEL line and is passed to every
                // CheckAndSaveExpertRule call. It is only set in the text branch, so table rules
                // receive an empty string.
                string L_SelectiveFrom = String.Empty;
                string L_ExpertElement = String.Empty;
                string L_RightSide = String.Empty;
                bool L_IsolatesCriterion = false;
                bool L_AbxCriterion = false;
                int U, V;
                bool W5;
                bool W1;
                // Set only inside the table branch, so text-file rules always pass false here. It
                // becomes true when a row's other-results text contains "=".
                bool L_OtherResultsCriteria = false;
                // Set only inside the table branch. It is cleared at the start of each AND group,
                // so the value passed on reflects whether the last group held an organism-modifier
                // term.
                bool L_OrganismModifierInOR = false;
                bool W7 = false;
                int I, Y, W0, L_Ci, L_CritNum;
                // Passed by reference to AddOrganismToAnalysisList and reset to false before each
                // organism entry.
                bool L_FieldAlreadyDefined;

                // Set variables
                W1 = !(modDatabaseTools.FileExists(TheFilePath, TheFileName, false, ref W7)) && (TheFileType ?? "") != (DataFileFormats.Access ?? "");

                // Re-inialize the Expert Rule structure for the type of expert rules file.
                if (IfReinitalizeRules)
                {
                    // The result array starts with a single element at index 0. Rules saved later
                    // are expected to fill indices from 1 up, as with the other 1-based arrays in
                    // this method.
                    TheExpertRules = new ExpertRule[1];
                    TheExpertRules[0] = new ExpertRule();
                    TheExpertRules[0].Initialize();

                    // Only the selective-reporting and interpretation types need extra shared
                    // state. Alert types need nothing beyond the emptied rule array.
                    switch (TheExpertRuleType ?? "")
                    {
                        case "SELECTIVE ANTIBIOTIC REPORTING RULES":
                            {
                                // Selective reporting structure -- one for each type of antibiotic panel
                                Globals.s_expertRulesAbxPanels = new ExpertAbxSelectivePanels[Globals.s_numPanels + 1];  // [0] not used
                                // The array has s_numPanels + 1 slots, so UBound equals
                                // s_numPanels and panels 1 to s_numPanels are initialised. For
                                // example, 4 panels give a length of 5 and the loop runs for Y = 1
                                // to 4. The panel indices line up with s_profileNames, as used by
                                // the SECOND-LINE ANTIBIOTICS case.
                                for (Y = 1; Y <= Information.UBound(Globals.s_expertRulesAbxPanels, 1); Y++)
                                {
                                    Globals.s_expertRulesAbxPanels[Y].Initialize();
                                }  // Panels
                                break;
                            }

                        // X5 gets six slots, and slot 0 is unused. Flags 1, 4 and 5 default to
                        // active and flags 2 and 3 default to inactive. A file line can then
                        // switch each one on or off through an INTERPRETATION RULE entry.
                        case "MODIFY ANTIBIOTIC INTERPRETATIONS":
                            {
                                // Interpretation Rules:  Array of selected rules
                                X5 = new bool[6];
                                for (Y = 1; Y <= Information.UBound(X5, 1); Y++)
                                {
                                    // Slots 2 and 3 are the ESBL-CONFIRMED and ESBL-AMPC-PROBABLE
                                    // flags, as mapped in the INTERPRETATION RULE case below. They
                                    // start off until a file line activates them.
                                    if (Y == 2 || Y == 3)
                                    {
                                        X5[Y] = false;
                                    }
                                    else
                                    {
                                        X5[Y] = true;
                                    }
                                }
                                break;
                            }
                    }
                }

                // Initialize new rule
                L_RuleZero = new ExpertRule();
                // A second fresh rule, so the working rule is clean whatever the reinitialisation
                // branch did.
                L_RuleZero.Initialize();

                // Read the Expert Rules
                if (!W1)
                {
                    // Open and read the expert rule file
                    switch (TheFileType ?? "")
                    {
                        // The text path reads the whole file line by line. Blank lines are
                        // skipped, lines in brackets switch sections, and every other line is
                        // applied as KEY = VALUE to the working rule when the current section
                        // matches the requested rule type.
                        case var @case when @case == (DataFileFormats.Text ?? ""):
                            {
                                // TheFilePath is joined directly to TheFileName, so the path must
                                // already end with a directory separator.
                                using (var reader = new StreamReader(TheFilePath + TheFileName))
                                {
                                    while (!reader.EndOfStream)
                                    {
                                        // Trimming first means that lines containing only spaces
                                        // count as blank. It also means a header such as "[EXPERT
                                        // RULES:  ALERTS]" matches even when indented. Header
                                        // matching is case-insensitive because the line is
                                        // upper-cased before the comparison.
                                        string L_RuleZeroLine = reader.ReadLine().Trim();
                                        if (!string.IsNullOrEmpty(L_RuleZeroLine))
                                        {
                                            // SKIP BLANK LINES IN THE FILE
                                            // LOAD THE EXPERT RULE SETTINGS, IF AN EXPERT RULE LINE
                                            switch ((L_RuleZeroLine.NullSafeUpperInvariant()) ?? "")
                                            {
                                                // Each recognised header turns processing on only if
                                                // it matches the rule type that was asked for, and
                                                // it sets the key that starts each rule in that
                                                // section. The continue jumps straight to the next
                                                // file line.
                                                case "[EXPERT RULES:  SELECTIVE ANTIBIOTIC REPORTING]":
                                                    {
                                                        L_RuleZeroLine.NullSafeUpperInvariant();
                                                        Y1 = TheExpertRuleType == "SELECTIVE ANTIBIOTIC REPORTING RULES";
                                                        f_ExpertRuleElement = "ANTIBIOTIC PANEL";
                                                        continue;
                                                    }

                                                // In this section each INTERPRETATION RULE line
                                                // starts a "new rule". Because saving is skipped for
                                                // this rule type, those lines only update the X5
                                                // flags.
                                                case "[EXPERT RULES:  MODIFY ANTIBIOTIC INTERPRETATIONS]":
                                                    {
                                                        L_RuleZeroLine.NullSafeUpperInvariant();
                                                        Y1 = TheExpertRuleType == "MODIFY ANTIBIOTIC INTERPRETATIONS";
                                                        f_ExpertRuleElement = "INTERPRETATION RULE";
                                                        continue;
                                                    }

                                                // A single alerts section serves both user-defined
                                                // and pre-defined alert loads. Rules in it start at
                                                // each EXPERT RULE DESCRIPTION line.
                                                case "[EXPERT RULES:  ALERTS]":
                                                    {
                                                        L_RuleZeroLine.NullSafeUpperInvariant();
                                                        Y1 = TheExpertRuleType == "USER-DEFINED ALERTS" || TheExpertRuleType == "PRE-DEFINED ALERTS";
                                                        f_ExpertRuleElement = "EXPERT RULE DESCRIPTION";
                                                        continue;
                                                    }
                                                default:
                                                    {
                                                        // Any other bracketed line is an unrelated section.
                                                        // It turns processing off until the next recognised
                                                        // header, so its lines are ignored.
                                                        if (Strings.Left(L_RuleZeroLine, 1) == "[")
                                                        {
                                                            // SECTION
                                                            L_RuleZeroLine.NullSafeUpperInvariant();
                                                            Y1 = false;
                                                            continue;
                                                        }

                                                        break;
                                                    }
                                            }

                                            // Keys are compared in upper case, but the values keep
                                            // their original case apart from the trimming done
                                            // here.
                                            if (Y1)
                                            {
                                                // PROCESS KEYWORDS
                                                bool L_AntibioticsLine = Strings.InStr(L_RuleZeroLine.NullSafeUpperInvariant(), "ANTIBIOTICS", CompareMethod.Binary) == 1;
                                                // Lines whose upper-cased text begins with
                                                // ANTIBIOTICS are split by
                                                // AdjustExpertAntibioticParameterText, using the "="
                                                // position found here, instead of by the plain split
                                                // below.
                                                Y3 = Strings.InStr(L_RuleZeroLine, "=", CompareMethod.Binary);
                                                if (L_AntibioticsLine)
                                                {
                                                    // ANTIBIOTICS
                                                    AdjustExpertAntibioticParameterText(L_RuleZeroLine, ref J_RightVar, ref J_LeftVar, Y3);
                                                }
                                                else if (Y3 > 0)
                                                {
                                                    // The text before "=" becomes the key and the text
                                                    // after it becomes the value. For "EXCLUDE QC =
                                                    // TRUE", Y3 is 12, so the key is "EXCLUDE QC" and
                                                    // the value is "TRUE".
                                                    J_RightVar = Strings.Left(L_RuleZeroLine, Y3 - 1).Trim();
                                                    J_LeftVar = Strings.Mid(L_RuleZeroLine, Y3 + 1).Trim();
                                                }
                                                else
                                                {
                                                    // A line with no "=" is taken as a bare key with an
                                                    // empty value.
                                                    J_RightVar = L_RuleZeroLine;
                                                    J_LeftVar = string.Empty;
                                                }

                                                // Only the first "(" and the first ")" are used, and
                                                // only when the ")" comes after the "(". Any text
                                                // after the ")" is dropped from the value.
                                                J = Strings.InStr(J_LeftVar, "(", CompareMethod.Binary);
                                                Q = Strings.InStr(J_LeftVar, ")", CompareMethod.Binary);
                                                string L_FullValue = J_LeftVar;
                                                string L_Qualifier;
                                                if (J > 0 && Q > J)
                                                {
                                                    // Qualifier in parentheses, e.g. EXCLUDE or INACTIVE
                                                    L_Qualifier = Strings.Mid(J_LeftVar, J + 1, Q - J - 1).Trim();
                                                    J_LeftVar = Strings.Left(J_LeftVar, J - 1).Trim();
                                                }
                                                else
                                                {
                                                    // Without a qualifier, EXCLUDE and INACTIVE tests
                                                    // below are false, so criteria are included and
                                                    // interpretation rules are active.
                                                    L_Qualifier = string.Empty;
                                                }

                                                // A key such as "ISOLATES: XYZ" is reduced to the
                                                // keyword "ISOLATES", and the field name after the
                                                // colon is kept in upper case in
                                                // L_LeftSideIgnoreCase. The ISOLATES and ANTIBIOTICS
                                                // cases below then look up that field name.
                                                if (Strings.Left(J_RightVar.Trim(), Strings.Len("ISOLATES:")).NullSafeUpperInvariant() == "ISOLATES:")
                                                {
                                                    L_LeftSideIgnoreCase = Strings.Mid(J_RightVar, Strings.Len("ISOLATES:") + 1).Trim().NullSafeUpperInvariant();
                                                    J_RightVar = "ISOLATES";
                                                }
                                                else if (Strings.Left(J_RightVar.Trim(), Strings.Len("ANTIBIOTICS:")).NullSafeUpperInvariant() == "ANTIBIOTICS:")
                                                {
                                                    L_LeftSideIgnoreCase = Strings.Mid(J_RightVar, Strings.Len("ANTIBIOTICS:") + 1).Trim().NullSafeUpperInvariant();
                                                    J_RightVar = "ANTIBIOTICS";
                                                }

                                                // When the key equals the section's rule-start key,
                                                // the rule built so far is finished and a fresh one
                                                // begins. The same key is then still handled by the
                                                // switch below, for example to set the description
                                                // or the panel name of the new rule.
                                                if (((J_RightVar.NullSafeUpperInvariant()) ?? "") == (f_ExpertRuleElement ?? ""))
                                                {
                                                    // THIS IS A NEW RULE -- Check the last rule to see if it should be saved
                                                    if (L_NewRule && TheExpertRuleType != "MODIFY ANTIBIOTIC INTERPRETATIONS")
                                                    {
                                                        // The previous rule is handed over together with the
                                                        // flags and counts collected for it.
                                                        // CheckAndSaveExpertRule receives TheExpertRules by
                                                        // reference, and L_NewRule is also passed by
                                                        // reference.
                                                        CheckAndSaveExpertRule(L_SelectiveFrom, L_RuleZero, L_OtherResultsCriteria,
                                                                                L_OrganismModifierInOR, L_RuleV02_CritB, L_RuleV02_CritA,
                                                                                ref L_NewRule, L_AbxCriterion, L_IsolatesCriterion, ref TheExpertRules,
                                                                                TheExpertRuleType, TheFileType);
                                                    }

                                                    L_NewRule = true;
                                                    L_RuleZero = new ExpertRule();
                                                    L_RuleZero.Initialize();
                                                    // New text rules default to the user-defined source
                                                    // shown under the laboratory code. An EXPERT RULE
                                                    // SET line later in the rule can replace both
                                                    // values.
                                                    L_RuleZero.RuleSource = "User-defined";
                                                    L_RuleZero.RuleSourceDisplay = Globals.Laboratory.LaboratoryCode;
                                                    // Resets the first-time flags so that this rule's
                                                    // organism list, isolate criteria, antibiotic
                                                    // criteria and antibiotic lists start empty instead
                                                    // of adding to the previous rule's arrays.
                                                    L_ablOrg = true;
                                                    L_FirstTimeCriteriaISOLATES = true;
                                                    L_FirstTimeCriteriaANTIBIOTICS = true;
                                                    L_AbxFirstCriterion = true;
                                                    L_ChangeInterpFirstCriterion = true;
                                                    L_RuleV02_CritA = 0;
                                                    L_RuleV02_CritB = 0;
                                                    L_IsolatesCriterion = false;
                                                    L_AbxCriterion = false;
                                                }

                                                switch (J_RightVar.NullSafeUpperInvariant() ?? "")
                                                {
                                                    // Both disabled keys with a name in parentheses are
                                                    // recognised and ignored. Only the plain EXPERT RULE
                                                    // DISABLED key changes the rule.
                                                    case "EXPERT RULE DISABLED (CALNEVIO)":
                                                        {
                                                            break;
                                                        }
                                                    case "EXPERT RULE DISABLED (ELRETIA)":
                                                        {
                                                            break;
                                                        }
                                                    case "EXPERT RULE SETS":
                                                        {
                                                            // PARSE DELIMITED
                                                            string L_RuleSetList = J_LeftVar;
                                                            I = 0;
                                                            // The value is a comma list of rule set names. A
                                                            // first entry of NONE (in any case) leaves a
                                                            // one-slot array, so no sets are listed. Otherwise
                                                            // the names are copied to indices 1 to n: for "A,
                                                            // B", the array has length 3 and holds the two names
                                                            // at indices 1 and 2.
                                                            Misc.ParseDelimitedLine(L_RuleSetList, ",", true, ref I, ref L_CriteriaAll1, 0, true);
                                                            if (L_CriteriaAll1[1].NullSafeUpperInvariant() == "NONE")
                                                            {
                                                                Globals.Laboratory.PredefinedExpertRuleSets = new string[1]; // 0
                                                            }
                                                            else
                                                            {
                                                                Globals.Laboratory.PredefinedExpertRuleSets = new string[Information.UBound(L_CriteriaAll1, 1) + 1];
                                                                for (I = 1; I <= Information.UBound(L_CriteriaAll1, 1); I++)
                                                                {
                                                                    Globals.Laboratory.PredefinedExpertRuleSets[I] = L_CriteriaAll1[I];
                                                                }

                                                                // I
                                                            }

                                                            break;
                                                        }

                                                    case "EXPERT RULE SET":
                                                        {
                                                            // USER-DEFINED
                                                            L_RuleZero.RuleSource = J_LeftVar;
                                                            // The rule set name is compared case-insensitively.
                                                            // Only USER-DEFINED and ELRETIA have special
                                                            // display text, and any other set shows its own
                                                            // name.
                                                            switch (L_RuleZero.RuleSource.NullSafeUpperInvariant() ?? "")
                                                            {
                                                                case "USER-DEFINED":
                                                                    {
                                                                        L_RuleZero.RuleSourceDisplay = Globals.Laboratory.LaboratoryCode;
                                                                        break;
                                                                    }

                                                                case "ELRETIA":
                                                                    {
                                                                        L_RuleZero.RuleSourceDisplay = "ARG";
                                                                        break;
                                                                    }

                                                                default:
                                                                    {
                                                                        L_RuleZero.RuleSourceDisplay = L_RuleZero.RuleSource;
                                                                        break;
                                                                    }
                                                            }

                                                            break;
                                                        }

                                                    case "EXPERT RULE DISABLED":
                                                        {
                                                            // The stored flag is the opposite of the key's
                                                            // meaning. Only the value TRUE (in any case)
                                                            // disables the rule, and any other value, including
                                                            // an empty one, leaves it enabled.
                                                            L_RuleZero.RuleEnabled = !(J_LeftVar.NullSafeUpperInvariant() == "TRUE");
                                                            break;
                                                        }

                                                    case "EXPERT RULE PRIORITY":
                                                        {
                                                            // The priority code is given straight to
                                                            // ExpertRule.RulePriorities.LookupByCode. Whatever
                                                            // that lookup returns for an unknown code becomes
                                                            // the rule's priority.
                                                            L_RuleZero.RulePriority = ExpertRule.RulePriorities.LookupByCode(J_LeftVar);
                                                            break;
                                                        }

                                                    case "EXPERT RULE SHORT":
                                                        {
                                                            // Uses the value before the parenthesised qualifier
                                                            // was removed, so parentheses in a short description
                                                            // are kept.
                                                            L_RuleZero.RuleDescriptionShort = L_FullValue;
                                                            break;
                                                        }

                                                    case "EXPERT RULE DESCRIPTION":
                                                        {
                                                            // The display text starts as a copy of the English
                                                            // description, and TranslateExpertRules runs over
                                                            // all rules once reading is finished.
                                                            L_RuleZero.RuleDescriptionEnglish = J_LeftVar;
                                                            L_RuleZero.RuleDescriptionDisplay = L_RuleZero.RuleDescriptionEnglish;
                                                            break;
                                                        }

                                                    case "ALERTS":
                                                        {
                                                            // COMMENTS/ALERT SETTINGS
                                                            L_RuleZero.QualityControlAlert = Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "QUALITY CONTROL ALERT", CompareMethod.Binary) > 0;
                                                            if (Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "RARE SUSCEPTIBLE", CompareMethod.Binary) > 0)
                                                            {
                                                                L_RuleZero.QualityControlProblem = 0;
                                                            }
                                                            else if (Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "RARE RESISTANT", CompareMethod.Binary) > 0)
                                                            {
                                                                L_RuleZero.QualityControlProblem = 1;
                                                            }
                                                            else if (Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "RARE PATTERN", CompareMethod.Binary) > 0)
                                                            {
                                                                L_RuleZero.QualityControlProblem = 2;
                                                            }
                                                            else if (Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "OTHER PROBLEM", CompareMethod.Binary) > 0)
                                                            {
                                                                L_RuleZero.QualityControlProblem = 3;
                                                            }

                                                            // Each flag below is set from its own keyword
                                                            // independently, so a single ALERTS line can switch
                                                            // several of them on. A later ALERTS line in the
                                                            // same rule overwrites them all.
                                                            L_RuleZero.ImportantSpecies = Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "IMPORTANT SPECIES", CompareMethod.Binary) > 0;
                                                            L_RuleZero.ImportantAbxResistance = Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "IMPORTANT RESISTANCE", CompareMethod.Binary) > 0;
                                                            L_RuleZero.SaveIsolate = Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "SAVE ISOLATE", CompareMethod.Binary) > 0;
                                                            L_RuleZero.SendToReferenceLaboratory = Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "SEND TO REFERENCE LABORATORY", CompareMethod.Binary) > 0;
                                                            L_RuleZero.InfectionControlAlert = Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "INFECTION CONTROL ALERT", CompareMethod.Binary) > 0;
                                                            L_RuleZero.TherapyComment = Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "THERAPY COMMENT", CompareMethod.Binary) > 0;
                                                            L_RuleZero.OtherAlert = Strings.InStr(J_LeftVar.NullSafeUpperInvariant(), "OTHER ALERT", CompareMethod.Binary) > 0;
                                                            break;
                                                        }

                                                    case "MICROBIOLOGIST MESSAGE":
                                                        {
                                                            L_RuleZero.MicrobiologistMessage = J_LeftVar;
                                                            break;
                                                        }

                                                    case "CLINICAL REPORT MESSAGE":
                                                        {
                                                            L_RuleZero.ClinicalReportMessage = J_LeftVar;
                                                            break;
                                                        }

                                                    case "SELECTIVE REPORTING ANTIBIOTICS":
                                                        {
                                                            // Only the first such line in a rule replaces the
                                                            // list with an empty one-slot array. Further lines
                                                            // in the same rule add to it.
                                                            if (L_AbxFirstCriterion)
                                                            {
                                                                L_RuleZero.AbxSelectiveReporting = new int[1]; // 0
                                                                L_AbxFirstCriterion = false;
                                                            }

                                                            // Each comma-separated name adds one entry. The two
                                                            // group phrases become -2 (first and second line)
                                                            // and -1 (all), names with a positive antibiotic
                                                            // number add that number, and unknown names are
                                                            // skipped.
                                                            string[] L_AbxNames = Strings.Split(J_LeftVar, ",");
                                                            for (W0 = 0; W0 <= Information.UBound(L_AbxNames, 1); W0++)
                                                            {
                                                                X2 = L_AbxNames[W0].Trim();
                                                                switch (X2.NullSafeUpperInvariant() ?? "")
                                                                {
                                                                    case "ALL FIRST AND SECOND LINE ANTIBIOTICS":
                                                                        {
                                                                            // Growing the array by one element makes the new
                                                                            // last index equal UBound + 1. From the one-slot
                                                                            // start, the first entry lands at index 1, so slot 0
                                                                            // is never used.
                                                                            Array.Resize<int>(ref L_RuleZero.AbxSelectiveReporting, Information.UBound(L_RuleZero.AbxSelectiveReporting, 1) + 1 + 1);
                                                                            L_RuleZero.AbxSelectiveReporting[Information.UBound(L_RuleZero.AbxSelectiveReporting, 1)] = -2;
                                                                            break;
                                                                        }

                                                                    case "ALL ANTIBIOTICS":
                                                                        {
                                                                            Array.Resize<int>(ref L_RuleZero.AbxSelectiveReporting, Information.UBound(L_RuleZero.AbxSelectiveReporting, 1) + 1 + 1);
                                                                            L_RuleZero.AbxSelectiveReporting[Information.UBound(L_RuleZero.AbxSelectiveReporting, 1)] = -1;
                                                                            break;
                                                                        }

                                                                    default:
                                                                        {
                                                                            X1 = GetAntibioticNumber(ref X2);
                                                                            if (X1 > 0)
                                                                            {
                                                                                Array.Resize<int>(ref L_RuleZero.AbxSelectiveReporting, Information.UBound(L_RuleZero.AbxSelectiveReporting, 1) + 1 + 1);
                                                                                L_RuleZero.AbxSelectiveReporting[Information.UBound(L_RuleZero.AbxSelectiveReporting, 1)] = X1;
                                                                            }

                                                                            break;
                                                                        }
                                                                }
                                                            } // W0

                                                            // The EXCLUDE qualifier of the latest such line
                                                            // decides whether the list is reported or suppressed
                                                            // for the whole rule.
                                                            L_RuleZero.AbxSelectiveReportingExclude = L_Qualifier.NullSafeUpperInvariant() == "EXCLUDE";
                                                            break;
                                                        }

                                                    case "INTERPRETATION RULE":
                                                        {
                                                            // ON/OFF SETTING FOR INTERPRETATION RULES:
                                                            bool L_InterpretationRuleActive = !(L_Qualifier.NullSafeUpperInvariant() == "INACTIVE");
                                                            switch (J_LeftVar.NullSafeUpperInvariant() ?? "")
                                                            {
                                                                // Each name sets one fixed X5 slot, and unknown
                                                                // names change nothing. INDUCIBLE-CLINDA and
                                                                // MLS-DTEST both write slot 5, so whichever of them
                                                                // appears later in the file decides that flag.
                                                                case "MRS":
                                                                    {
                                                                        X5[1] = L_InterpretationRuleActive;
                                                                        break;
                                                                    }

                                                                case "ESBL-CONFIRMED":
                                                                    {
                                                                        X5[2] = L_InterpretationRuleActive;
                                                                        break;
                                                                    }

                                                                case "ESBL-AMPC-PROBABLE":
                                                                    {
                                                                        X5[3] = L_InterpretationRuleActive;
                                                                        break;
                                                                    }

                                                                case "BLNAR-HFLU":
                                                                    {
                                                                        X5[4] = L_InterpretationRuleActive;
                                                                        break;
                                                                    }

                                                                case "INDUCIBLE-CLINDA":
                                                                    {
                                                                        X5[5] = L_InterpretationRuleActive;
                                                                        break;
                                                                    }

                                                                case "MLS-DTEST":
                                                                    {
                                                                        X5[5] = L_InterpretationRuleActive;
                                                                        break;
                                                                    }
                                                            }

                                                            break;
                                                        }

                                                    case "CHANGE INTERPRETATION ANTIBIOTICS":
                                                        {
                                                            // As with selective reporting, only the first such
                                                            // line in a rule starts an empty list, and later
                                                            // lines add to it.
                                                            if (L_ChangeInterpFirstCriterion)
                                                            {
                                                                L_RuleZero.AbxChangeInterpretation = new int[1]; // 0
                                                                L_ChangeInterpFirstCriterion = false;
                                                            }

                                                            string[] L_ChangeAbxNames = Strings.Split(J_LeftVar, ",");
                                                            for (W0 = 0; W0 <= Information.UBound(L_ChangeAbxNames, 1); W0++)
                                                            {
                                                                X2 = L_ChangeAbxNames[W0].Trim();
                                                                // A name with a positive antibiotic number is stored
                                                                // as that number. Only if that lookup fails are the
                                                                // group names tried, with BETA-LACTAMS stored as -1
                                                                // and ESBL ANTIBIOTICS as -2. Anything else is
                                                                // dropped.
                                                                X1 = GetAntibioticNumber(ref X2);
                                                                if (X1 > 0)
                                                                {
                                                                    Array.Resize<int>(ref L_RuleZero.AbxChangeInterpretation, Information.UBound(L_RuleZero.AbxChangeInterpretation, 1) + 1 + 1);
                                                                    L_RuleZero.AbxChangeInterpretation[Information.UBound(L_RuleZero.AbxChangeInterpretation, 1)] = X1;
                                                                }
                                                                else
                                                                {
                                                                    switch (X2.NullSafeUpperInvariant() ?? "")
                                                                    {
                                                                        case "BETA-LACTAMS":
                                                                            {
                                                                                Array.Resize<int>(ref L_RuleZero.AbxChangeInterpretation, Information.UBound(L_RuleZero.AbxChangeInterpretation, 1) + 1 + 1);
                                                                                L_RuleZero.AbxChangeInterpretation[Information.UBound(L_RuleZero.AbxChangeInterpretation, 1)] = -1;
                                                                                break;
                                                                            }

                                                                        case "ESBL ANTIBIOTICS":
                                                                            {
                                                                                Array.Resize<int>(ref L_RuleZero.AbxChangeInterpretation, Information.UBound(L_RuleZero.AbxChangeInterpretation, 1) + 1 + 1);
                                                                                L_RuleZero.AbxChangeInterpretation[Information.UBound(L_RuleZero.AbxChangeInterpretation, 1)] = -2;
                                                                                break;
                                                                            }
                                                                    }
                                                                }
                                                            } // W0

                                                            break;
                                                        }

                                                    // The organism field name and the literal ORGANISMS
                                                    // key are handled the same way.
                                                    case var L_OrganismKey when L_OrganismKey == (CommonFields.Microbiology.Organism ?? ""):
                                                    case "ORGANISMS":
                                                        {
                                                            // The first organism line of a rule starts a
                                                            // one-slot organism array. Later organism lines in
                                                            // the same rule keep adding to it.
                                                            if (L_ablOrg)
                                                            {
                                                                L_RuleZero.Organisms = new TorroTec.Organism[1];
                                                                L_ablOrg = false;
                                                            }

                                                            I = 0;
                                                            // Each parsed entry, read from index 1, is passed
                                                            // with the organism array by reference to
                                                            // AddOrganismToAnalysisList.
                                                            Misc.ParseDelimitedLine(J_LeftVar, ",", true, ref I, ref L_CriteriaAll1, 0, true);
                                                            for (L_Ci = 1; L_Ci <= Information.UBound(L_CriteriaAll1, 1); L_Ci++)
                                                            {
                                                                L_OrganismEntry = L_CriteriaAll1[L_Ci];
                                                                L_FieldAlreadyDefined = false;
                                                                AddOrganismToAnalysisList(ref L_RuleZero.Organisms, ref L_OrganismEntry, ref L_LeftSide, ref L_FieldAlreadyDefined);
                                                            } // L_Ci
                                                            // With exactly one organism, the name is shown. With
                                                            // several, their codes are appended, separated by ",
                                                            // ", to whatever OrganismNames already holds; for
                                                            // codes A, B and C that adds "A, B, C". With none,
                                                            // nothing is appended.
                                                            if (Information.UBound(L_RuleZero.Organisms, 1) == 1)
                                                            {
                                                                L_RuleZero.OrganismNames = L_RuleZero.Organisms[1].Name;
                                                            }
                                                            else
                                                            {
                                                                // String representation of the organisms in this expert rule
                                                                for (W0 = 1; W0 <= Information.UBound(L_RuleZero.Organisms, 1); W0++)
                                                                {
                                                                    L_RuleZero.OrganismNames += L_RuleZero.Organisms[W0].Code;
                                                                    if (W0 < Information.UBound(L_RuleZero.Organisms, 1))
                                                                    {
                                                                        L_RuleZero.OrganismNames += ", ";
                                                                    }
                                                                } // W0
                                                            }
                                                            break;
                                                        }

                                                    case "ISOLATES":
                                                        {
                                                            // CRITERIA FOR ISOLATES
                                                            L_IsolatesCriterion = true;
                                                            // The first ISOLATES line in a rule starts a
                                                            // one-slot criteria array. Each matching line then
                                                            // adds one criterion at the next index.
                                                            if (L_FirstTimeCriteriaISOLATES)
                                                            {
                                                                L_RuleZero.Criteria = new TorroTec.Criteria[1];
                                                                L_FirstTimeCriteriaISOLATES = false;
                                                            }

                                                            W = L_Qualifier.NullSafeUpperInvariant() == "EXCLUDE";
                                                            // The count goes up for every ISOLATES line, even if
                                                            // the field name after the colon matches no lab
                                                            // field and no criterion is added.
                                                            L_RuleV02_CritA = L_RuleV02_CritA + 1; // Count the number of criteria in this rule
                                                            for (L_Ci = 1; L_Ci <= Information.UBound(Globals.s_labDataFields, 1); L_Ci++)
                                                            {
                                                                // The upper-cased field name must equal dbName
                                                                // exactly, without case folding on the dbName side.
                                                                // Only the first matching field gets a criterion,
                                                                // because of the break below.
                                                                if ((L_LeftSideIgnoreCase ?? "") == ((Globals.s_labDataFields[L_Ci].dbName) ?? ""))
                                                                {
                                                                    Array.Resize<TorroTec.Criteria>(ref L_RuleZero.Criteria, Information.UBound(L_RuleZero.Criteria, 1) + 1 + 1);
                                                                    // Position of the first "-" in the value, which is
                                                                    // used to split age and date ranges.
                                                                    X3 = Strings.InStr(J_LeftVar, "-", CompareMethod.Binary);
                                                                    ref TorroTec.Criteria L_Criterion = ref L_RuleZero.Criteria[Information.UBound(L_RuleZero.Criteria, 1)];
                                                                    L_Criterion.VariableFieldNumber = L_Ci;
                                                                    L_Criterion.ExcludeIsolate = W;
                                                                    string L_FieldType = Globals.s_labDataFields[L_Criterion.VariableFieldNumber].dbType ?? "";
                                                                    if (L_FieldType == (FieldTypes.Text ?? ""))
                                                                    {
                                                                        string L_FieldName = Globals.s_labDataFields[L_Criterion.VariableFieldNumber].dbName ?? "";
                                                                        if (L_FieldName == (CommonFields.Origin.Age ?? ""))
                                                                        {
                                                                            // Age range
                                                                            L_Criterion.DisplayTextEnglish = J_LeftVar;
                                                                            L_Criterion.DisplayText = L_Criterion.DisplayTextEnglish;
                                                                            // "0-17" gives a dash at position 2, so StartAge is
                                                                            // "0" and EndAge is "17". A value with no dash uses
                                                                            // the whole value for both ends, so a single age is
                                                                            // stored as a range of one age.
                                                                            L_Criterion.StartAge = (X3 > 0 ? Strings.Left(J_LeftVar, X3 - 1) : J_LeftVar).Trim();
                                                                            L_Criterion.EndAge = (X3 > 0 ? Strings.Mid(J_LeftVar, X3 + 1) : J_LeftVar).Trim();
                                                                        }
                                                                        else if (L_FieldName == (CommonFields.Specimen.SpecimenType ?? ""))
                                                                        {
                                                                            // Specimen Type - Language independent
                                                                            I = 0;
                                                                            // Each specimen entry is converted through
                                                                            // GetSpecimenCodeLanguage. The converted code goes
                                                                            // into TextValues and DisplayText, while the entry
                                                                            // as written goes into DisplayTextEnglish.
                                                                            Misc.ParseDelimitedLine(J_LeftVar, ",", true, ref I, ref L_CriteriaAll1, 0, true);
                                                                            for (L_CritNum = 1; L_CritNum <= Information.UBound(L_CriteriaAll1, 1); L_CritNum++)
                                                                            {
                                                                                string L_SpecimenLanguage = "";
                                                                                string L_SpecimenCode = GetSpecimenCodeLanguage(ref L_SpecimenLanguage, ref L_CriteriaAll1[L_CritNum]);
                                                                                // TextValues ends up as tab, code, tab, code, tab.
                                                                                // For two entries coded P and Q it becomes
                                                                                // "\tP\tQ\t", so each value is bounded by tabs on
                                                                                // both sides.
                                                                                L_Criterion.TextValues = L_Criterion.TextValues + "\t" + L_SpecimenCode;
                                                                                L_Criterion.DisplayText += L_SpecimenCode;
                                                                                L_Criterion.DisplayTextEnglish += L_CriteriaAll1[L_CritNum];
                                                                                if (L_CritNum != Information.UBound(L_CriteriaAll1, 1))
                                                                                {
                                                                                    L_Criterion.DisplayText += ", ";
                                                                                    L_Criterion.DisplayTextEnglish += ", ";
                                                                                }
                                                                            } // L_CritNum
                                                                            L_Criterion.TextValues += "\t";
                                                                        }
                                                                        else
                                                                        {
                                                                            // Anything else (Free text, no table):  Can have a list of values
                                                                            I = 0;
                                                                            // Other text fields store the values as written. For
                                                                            // "A, B", TextValues is built as tab-separated
                                                                            // entries wrapped in tabs, and DisplayText lists the
                                                                            // entries separated by ", ".
                                                                            Misc.ParseDelimitedLine(J_LeftVar, ",", true, ref I, ref L_CriteriaAll1, 0, true);
                                                                            for (L_CritNum = 1; L_CritNum <= Information.UBound(L_CriteriaAll1, 1); L_CritNum++)
                                                                            {
                                                                                L_Criterion.TextValues = L_Criterion.TextValues + "\t" + L_CriteriaAll1[L_CritNum];
                                                                                L_Criterion.DisplayText += L_CriteriaAll1[L_CritNum];
                                                                                if (L_CritNum != Information.UBound(L_CriteriaAll1, 1))
                                                                                {
                                                                                    L_Criterion.DisplayText += ", ";
                                                                                }
                                                                            } // L_CritNum
                                                                            L_Criterion.TextValues += "\t";
                                                                            L_Criterion.DisplayTextEnglish = L_Criterion.DisplayText;
                                                                        }
                                                                    }
                                                                    else if (L_FieldType == (FieldTypes.Date_ ?? ""))
                                                                    {
                                                                        // Dates
                                                                        DateTime f_StartDate;
                                                                        DateTime f_EndDate;
                                                                        // Both sides of the dash must parse as dates. If
                                                                        // either side fails, the criterion is kept but no
                                                                        // dates or display text are set.
                                                                        if (DateTime.TryParse(Strings.Left(J_LeftVar, X3 - 1).Trim(), out f_StartDate) && DateTime.TryParse(Strings.Mid(J_LeftVar, X3 + 1).Trim(), out f_EndDate))
                                                                        {
                                                                            L_Criterion.StartDate = f_StartDate;
                                                                            L_Criterion.EndDate = f_EndDate;
                                                                            // The range is shown as two "d-MMM-yyyy" dates
                                                                            // joined by " -- ".
                                                                            L_Criterion.DisplayText = f_StartDate.ToInvarientString("d-MMM-yyyy") + " -- " + f_EndDate.ToInvarientString("d-MMM-yyyy");
                                                                        }
                                                                    }

                                                                    break;
                                                                }
                                                            } // L_Ci
                                                            break;
                                                        }

                                                    case "ANTIBIOTICS":
                                                        {
                                                            // CRITERIA FOR ANTIBIOTICS
                                                            L_AbxCriterion = true;
                                                            X1 = 0;
                                                            if (L_FirstTimeCriteriaANTIBIOTICS)
                                                            {
                                                                // The first ANTIBIOTICS line of a rule replaces both
                                                                // criteria arrays of drug criteria set 0 with
                                                                // one-slot arrays. Every antibiotic line then goes
                                                                // to CheckExpertRuleAntibioticCriteria with false as
                                                                // its last argument.
                                                                L_RuleZero.DrugCriteriaSets[0].DrugCriteria = new TorroTec.Criteria[1];
                                                                L_RuleZero.DrugCriteriaSets[0].DrugCriteriaAbridged = new TorroTec.Criteria[1];
                                                                L_FirstTimeCriteriaANTIBIOTICS = false;
                                                            }

                                                            // The field name after "ANTIBIOTICS:" and the value
                                                            // are passed by reference, so the helper may change
                                                            // them.
                                                            L_ExpertElement = L_LeftSideIgnoreCase;
                                                            L_RightSide = J_LeftVar;
                                                            CheckExpertRuleAntibioticCriteria(ref L_RuleZero, ref L_ExpertElement, ref L_RightSide, ref L_RuleV02_CritB, false);
                                                            break;
                                                        }

                                                    case "EXCLUDE QC":
                                                        {
                                                            // This and the next two flags are true only for the
                                                            // value TRUE (in any case). Any other value,
                                                            // including an empty one, clears them.
                                                            L_RuleZero.ExcludeQC = J_LeftVar.NullSafeUpperInvariant() == "TRUE";
                                                            break;
                                                        }

                                                    case "EXCLUDE SCREENING ISOLATES":
                                                        {
                                                            L_RuleZero.ExcludeScreening = J_LeftVar.NullSafeUpperInvariant() == "TRUE";
                                                            break;
                                                        }

                                                    case "ISOLATES SATISFY AT LEAST ONE OF THE CRITERIA":
                                                        {
                                                            L_RuleZero.UseOrOperator = J_LeftVar.NullSafeUpperInvariant() == "TRUE";
                                                            break;
                                                        }

                                                    case "SECOND-LINE ANTIBIOTICS":
                                                        {
                                                            // KEY:  Anything within an antibiotic panel
                                                            string L_PanelName = J_LeftVar;
                                                            string L_SecondLineSettings = L_Qualifier;
                                                            I = 0;
                                                            Misc.ParseDelimitedLine(L_SecondLineSettings, ",", true, ref I, ref L_CriteriaAll1, 0, true);
                                                            // Profile names and selective panels share the same
                                                            // index, so the matching profile position picks the
                                                            // panel to update. The match ignores case, and only
                                                            // the first match is used.
                                                            for (W0 = 1; W0 <= Information.UBound(Globals.s_profileNames, 1); W0++)
                                                            {
                                                                if ((L_PanelName.NullSafeUpperInvariant() ?? "") == (Globals.s_profileNames[W0].NullSafeUpperInvariant() ?? ""))
                                                                {
                                                                    ref ExpertAbxSelectivePanels L_Panel = ref Globals.s_expertRulesAbxPanels[W0];
                                                                    // Settings 1 and 2 are converted with
                                                                    // Conversions.ToBoolean, and setting 3 is read with
                                                                    // Val and rounded.
                                                                    L_Panel.PrintSecondLineIfResistant = Conversions.ToBoolean(L_CriteriaAll1[1]);
                                                                    L_Panel.PrintSecondLineIfFirstLineResistant = Conversions.ToBoolean(L_CriteriaAll1[2]);
                                                                    L_Panel.NumberOfFirstLineResistant = (int)Math.Round(Conversion.Val(L_CriteriaAll1[3]));
                                                                    // Only counts from 1 to 5 are kept. Anything else,
                                                                    // including 0 from a non-numeric setting or 7,
                                                                    // becomes 2.
                                                                    if (L_Panel.NumberOfFirstLineResistant >= 1 && L_Panel.NumberOfFirstLineResistant <= 5)
                                                                    {
                                                                        // Legitimate values
                                                                    }
                                                                    else
                                                                    {
                                                                        L_Panel.NumberOfFirstLineResistant = 2;
                                                                    }

                                                                    break;
                                                                }
                                                            } // W0
                                                            break;
                                                        }

                                                    case "ANTIBIOTIC PANEL":
                                                        {
                                                            // Remembers the panel name for the rule that this
                                                            // key has just started in the selective section.
                                                            L_SelectiveFrom = J_LeftVar;
                                                            break;
                                                        }
                                                }
                                            }
                                        }
                                    } // WEND

                                    // The last rule in the file is not followed by a new start
                                    // key, so it has to be saved here after the loop.
                                    // Interpretation loads skip this step, as they do at each rule
                                    // start.
                                    if (L_NewRule && TheExpertRuleType != "MODIFY ANTIBIOTIC INTERPRETATIONS")
                                    {
                                        // CHECK THE LAST RULE IN THE FILE
                                        CheckAndSaveExpertRule(L_SelectiveFrom, L_RuleZero, L_OtherResultsCriteria,
                                                                L_OrganismModifierInOR, L_RuleV02_CritB, L_RuleV02_CritA,
                                                                ref L_NewRule, L_AbxCriterion, L_IsolatesCriterion, ref TheExpertRules,
                                                                TheExpertRuleType, TheFileType);
                                    }
                                }

                                break;
                            }

                        // The table path does not depend on the file check that controls the text
                        // path. It reads every row of the chosen rule set from
                        // Globals.s_expertRulesTable, and each row describes one complete rule.
                        case var case1 when case1 == (DataFileFormats.Access ?? ""):
                            {
                                // Read Expert Rules from the Database Expert Rule Table
                                if (string.IsNullOrEmpty(TheRuleSet))
                                {
                                    // An empty rule set name falls back to the CALNEVIO set. The
                                    // caller also sees this value, because TheRuleSet is passed by
                                    // reference.
                                    TheRuleSet = ExpertRuleSets.CALNEVIO;
                                }

                                // The rule set name is escaped before being placed in the
                                // single-quoted RowFilter term. The filter compares the RuleSet
                                // column with that name.
                                using (DataView L_RuleView = new DataView(Globals.s_expertRulesTable) { RowFilter = $"[{ExpertRuleColumns.RuleSet.ColumnName}] = '{TheRuleSet.EscapeRowFilterTerm()}'" })
                                {
                                    foreach (DataRowView row in L_RuleView)
                                    {
                                        // Every row starts a new rule with all per-rule counters
                                        // and flags cleared, so no state carries over from the
                                        // previous row.
                                        ExpertRule L_RuleZero1 = new ExpertRule();
                                        L_RuleZero1.Initialize();
                                        L_RuleV02_CritA = 0;
                                        L_RuleV02_CritB = 0;
                                        L_IsolatesCriterion = false;
                                        L_AbxCriterion = false;
                                        L_OtherResultsCriteria = false;
                                        L_NewRule = true; // NOW WE'RE DEALING WITH A NEW RULE

                                        // Missing column values are read through the
                                        // DatabaseHelper null-safe readers.
                                        L_RuleZero1.RuleDescriptionEnglish = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.Description.ColumnName]);
                                        L_RuleZero1.RuleDescriptionDisplay = L_RuleZero1.RuleDescriptionEnglish;
                                        L_RuleZero1.MicrobiologistMessage = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.MicrobiologyMessage.ColumnName]);
                                        L_RuleZero1.ClinicalReportMessage = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.ClinicalMessage.ColumnName]);
                                        L_RuleZero1.RuleSource = TheRuleSet;
                                        L_RuleZero1.RuleSourceDisplay = L_RuleZero1.RuleSource;

                                        L_RuleZero1.OrganismNames = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.Organisms.ColumnName]);
                                        string L_OrganismNames = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.OrganismCodes.ColumnName]);
                                        string L_FilterClasses1 = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.AntibioticResults.ColumnName]);
                                        string L_FilterClasses2 = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.OtherResults.ColumnName]);
                                        string L_Concatenations = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.Interpretation.ColumnName]);
                                        // The short description is built as "[codes: antibiotic
                                        // results, other results -> interpretation]". For example,
                                        // codes "A", antibiotic "X=R", no other results and
                                        // interpretation "Y" give "[A: X=R -> Y]". Empty parts,
                                        // together with their separators, are left out.
                                        L_RuleZero1.RuleDescriptionShort = "[" + L_OrganismNames;
                                        if (!string.IsNullOrEmpty(L_FilterClasses1) || !string.IsNullOrEmpty(L_FilterClasses2))
                                        {
                                            L_RuleZero1.RuleDescriptionShort += ": ";
                                            if (!string.IsNullOrEmpty(L_FilterClasses1))
                                            {
                                                L_RuleZero1.RuleDescriptionShort += L_FilterClasses1;
                                                if (!string.IsNullOrEmpty(L_FilterClasses2))
                                                {
                                                    L_RuleZero1.RuleDescriptionShort += ", " + L_FilterClasses2;
                                                }
                                            }
                                            else if (!string.IsNullOrEmpty(L_FilterClasses2))
                                            {
                                                L_RuleZero1.RuleDescriptionShort += L_FilterClasses2;
                                            }
                                        }

                                        if (!string.IsNullOrEmpty(L_Concatenations))
                                        {
                                            L_RuleZero1.RuleDescriptionShort += " -> " + L_Concatenations;
                                        }

                                        L_RuleZero1.RuleDescriptionShort += "]";
                                        bool L_IsActive = DatabaseHelper.NullSafeBool(row[ExpertRuleColumns.Active.ColumnName]);
                                        string L_RuleType = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.RuleType.ColumnName]);
                                        string L_RulePriority = DatabaseHelper.NullSafeString(row[ExpertRuleColumns.Priority.ColumnName]);
                                        L_RuleZero1.RulePriority = ExpertRule.RulePriorities.LookupByCode(L_RulePriority);
                                        L_RuleZero1.QualityControlAlert = DatabaseHelper.NullSafeBool(row[ExpertRuleColumns.QualityControl.ColumnName]);
                                        // The quality type words map to SUSC 0, NON-SUSC 1,
                                        // PATTERN 2, DISK 3 and OTHER 4. Any other value leaves
                                        // the problem as Initialize set it.
                                        switch ((DatabaseHelper.NullSafeString(row[ExpertRuleColumns.QualityType.ColumnName])).NullSafeUpperInvariant() ?? "")
                                        {
                                            case "SUSC":
                                                {
                                                    L_RuleZero1.QualityControlProblem = 0;
                                                    break;
                                                }

                                            case "NON-SUSC":
                                                {
                                                    L_RuleZero1.QualityControlProblem = 1;
                                                    break;
                                                }

                                            case "PATTERN":
                                                {
                                                    L_RuleZero1.QualityControlProblem = 2;
                                                    break;
                                                }

                                            case "DISK":
                                                {
                                                    L_RuleZero1.QualityControlProblem = 3;
                                                    break;
                                                }

                                            case "OTHER":
                                                {
                                                    L_RuleZero1.QualityControlProblem = 4;
                                                    break;
                                                }
                                        }

                                        L_RuleZero1.ImportantSpecies = DatabaseHelper.NullSafeBool(row[ExpertRuleColumns.ImportantSpecies.ColumnName]);
                                        L_RuleZero1.ImportantAbxResistance = DatabaseHelper.NullSafeBool(row[ExpertRuleColumns.ImportantResistance.ColumnName]);
                                        L_RuleZero1.SaveIsolate = DatabaseHelper.NullSafeBool(row[ExpertRuleColumns.SaveIsolate.ColumnName]);
                                        L_RuleZero1.SendToReferenceLaboratory = DatabaseHelper.NullSafeBool(row[ExpertRuleColumns.SendToReferenceLab.ColumnName]);
                                        L_RuleZero1.InfectionControlAlert = DatabaseHelper.NullSafeBool(row[ExpertRuleColumns.InfectionControl.ColumnName]);
                                        L_RuleZero1.TherapyComment = DatabaseHelper.NullSafeBool(row[ExpertRuleColumns.RxComment.ColumnName]);
                                        // Only rows that are active and of type ALERT (in any
                                        // case) get criteria and are saved. Every other row is
                                        // read and then discarded.
                                        if (L_IsActive && L_RuleType.NullSafeUpperInvariant() == "ALERT")
                                        {
                                            L_RuleZero1.Organisms = new TorroTec.Organism[1];
                                            I = 0;
                                            // The organism codes column is a comma list. Each
                                            // entry is given to AddOrganismToAnalysisList, which
                                            // works on a fresh one-slot array.
                                            Misc.ParseDelimitedLine(L_OrganismNames, ",", true, ref I, ref L_CriteriaAll1, 0, true);
                                            for (W0 = 1; W0 <= Information.UBound(L_CriteriaAll1, 1); W0++)
                                            {
                                                L_OrganismEntry = L_CriteriaAll1[W0];
                                                L_FieldAlreadyDefined = false;
                                                AddOrganismToAnalysisList(ref L_RuleZero1.Organisms, ref L_OrganismEntry, ref L_LeftSide, ref L_FieldAlreadyDefined);
                                            } // W0
                                            I = 0;
                                            // The antibiotic results are split into groups that
                                            // are joined by " AND ". The rule uses the OR operator
                                            // only when there is exactly one group and that group
                                            // contains no comma. For example, "X=R OR Y=R" alone
                                            // gives OR, while "X=R AND Y=R" does not.
                                            Misc.ParseDelimitedLine(L_FilterClasses1, " AND ", true, ref I, ref L_CriteriaModifiers1, 0, true);
                                            L_RuleZero1.UseOrOperator = Information.UBound(L_CriteriaModifiers1, 1) == 1;
                                            if (L_RuleZero1.UseOrOperator && L_CriteriaModifiers1[1].Contains(","))
                                            {
                                                L_RuleZero1.UseOrOperator = false;
                                            }

                                            // Drug criteria sets are cut back to set 0 alone. Each
                                            // AND group that holds an antibiotic term then adds
                                            // one new set, so set 1 holds the first such group,
                                            // set 2 the next, and so on.
                                            Array.Resize<CriteriaSet>(ref L_RuleZero1.DrugCriteriaSets, 1);
                                            L_OrganismModifierInOR = false;
                                            // Antibiotic criteria, ANDed groups of ORed results
                                            for (U = 1; U <= Information.UBound(L_CriteriaModifiers1, 1); U++)
                                            {
                                                // One leading "(" and one trailing ")" are removed
                                                // from each group. For example, "(X=R OR Y=R)"
                                                // becomes "X=R OR Y=R" before it is split on " OR ".
                                                if (Strings.Left(L_CriteriaModifiers1[U], 1) == "(")
                                                {
                                                    L_CriteriaModifiers1[U] = Strings.Mid(L_CriteriaModifiers1[U], 2);
                                                }

                                                if (Strings.Right(L_CriteriaModifiers1[U], 1) == ")")
                                                {
                                                    L_CriteriaModifiers1[U] = Strings.Left(L_CriteriaModifiers1[U], Strings.Len(L_CriteriaModifiers1[U]) - 1);
                                                }

                                                I = 0;
                                                Misc.ParseDelimitedLine(L_CriteriaModifiers1[U], " OR ", true, ref I, ref L_CriteriaOther1, 0, true);
                                                // W5 makes sure that only the group's first
                                                // antibiotic term opens a new criteria set. Later OR
                                                // terms in the same group add to that set.
                                                W5 = true;
                                                L_OrganismModifierInOR = false;
                                                for (V = 1; V <= Information.UBound(L_CriteriaOther1, 1); V++)
                                                {
                                                    Y3 = Strings.InStr(L_CriteriaOther1[V], "=", CompareMethod.Binary);
                                                    string L_CriterionText = L_CriteriaOther1[V];
                                                    // Each OR term is split by
                                                    // AdjustExpertAntibioticParameterText using the "="
                                                    // position, and the two parts become the element and
                                                    // its value.
                                                    AdjustExpertAntibioticParameterText(L_CriterionText, ref J_RightVar, ref J_LeftVar, Y3);
                                                    X1 = 0;
                                                    L_ExpertElement = J_RightVar;
                                                    L_RightSide = J_LeftVar;
                                                    string L_ElementKey = L_ExpertElement.NullSafeUpperInvariant() ?? "";
                                                    // Elements in this list are isolate properties, not
                                                    // antibiotics. They become isolate criteria, while
                                                    // every other element is treated as an antibiotic
                                                    // criterion.
                                                    bool L_IsOrganismModifier = L_ElementKey == (CommonFields.Microbiology.BetaLactamase ?? "")
                                                        || L_ElementKey == (CommonFields.Microbiology.ESBL ?? "")
                                                        || L_ElementKey == (CommonFields.Microbiology.MRSA ?? "")
                                                        || L_ElementKey == (CommonFields.Microbiology.VRE ?? "")
                                                        || L_ElementKey == "MECA"
                                                        || L_ElementKey == (CommonFields.Microbiology.MecA_PCR ?? "")
                                                        || L_ElementKey == (CommonFields.Microbiology.MecC_PCR ?? "")
                                                        || L_ElementKey == (CommonFields.Microbiology.MrsaScreeningTest ?? "")
                                                        || L_ElementKey == "OXA_SCREEN"
                                                        || L_ElementKey == (CommonFields.Microbiology.InducibleClindamycinResistance ?? "")
                                                        || L_ElementKey == "MLS_DTEST"
                                                        || L_ElementKey == "DTEST_ERY"
                                                        || L_ElementKey == "X_MLS"
                                                        || L_ElementKey == "X_MLS_IND"
                                                        || L_ElementKey == "PCR_MECA"
                                                        || L_ElementKey == "PBP2A_AGGL"
                                                        || L_ElementKey == (CommonFields.Microbiology.CarbapenemResistance ?? "")
                                                        || L_ElementKey == (CommonFields.Microbiology.AmpC ?? "");
                                                    if (L_IsOrganismModifier)
                                                    {
                                                        L_IsolatesCriterion = true;
                                                        L_OrganismModifierInOR = true;
                                                        L_RuleV02_CritA = L_RuleV02_CritA + 1; // Count the number of criteria in this rule
                                                        // The first character of the value is dropped before
                                                        // it is stored as the criterion's single value.
                                                        L_RightSide = Strings.Mid(L_RightSide, 2);
                                                        for (W0 = 1; W0 <= Information.UBound(Globals.s_labDataFields, 1); W0++)
                                                        {
                                                            // dbName is compared as stored, against the
                                                            // upper-cased element, and only the first matching
                                                            // lab field gets a criterion.
                                                            if ((Globals.s_labDataFields[W0].dbName ?? "") == (L_ExpertElement.NullSafeUpperInvariant() ?? ""))
                                                            {
                                                                Array.Resize<TorroTec.Criteria>(ref L_RuleZero1.Criteria, Information.UBound(L_RuleZero1.Criteria, 1) + 1 + 1);
                                                                ref TorroTec.Criteria L_ModifierCriterion = ref L_RuleZero1.Criteria[Information.UBound(L_RuleZero1.Criteria, 1)];
                                                                L_ModifierCriterion.VariableFieldNumber = W0;
                                                                L_ModifierCriterion.ExcludeIsolate = W;
                                                                // Stored with tabs around it, like the multi-value
                                                                // criteria, so the value looks like "\tV\t".
                                                                L_ModifierCriterion.TextValues = "\t" + L_RightSide + "\t";
                                                                L_ModifierCriterion.DisplayText = L_RightSide;
                                                                L_ModifierCriterion.DisplayTextEnglish = L_ModifierCriterion.DisplayText;
                                                                break;
                                                            }
                                                        } // W0
                                                    }
                                                    else
                                                    {
                                                        L_AbxCriterion = true;
                                                        bool L_MoreThanOneValue = L_RightSide.Contains(",");
                                                        if (W5)
                                                        {
                                                            // Adds one new criteria set and gives its two
                                                            // criteria arrays a single unused slot, so
                                                            // CheckExpertRuleAntibioticCriteria can add to them
                                                            // from index 1.
                                                            Array.Resize<CriteriaSet>(ref L_RuleZero1.DrugCriteriaSets, Information.UBound(L_RuleZero1.DrugCriteriaSets, 1) + 1 + 1);
                                                            Array.Resize<TorroTec.Criteria>(ref L_RuleZero1.DrugCriteriaSets[Information.UBound(L_RuleZero1.DrugCriteriaSets, 1)].DrugCriteria, 1);
                                                            Array.Resize<TorroTec.Criteria>(ref L_RuleZero1.DrugCriteriaSets[Information.UBound(L_RuleZero1.DrugCriteriaSets, 1)].DrugCriteriaAbridged, 1);
                                                            W5 = false;
                                                        }

                                                        // The comma test tells the helper whether the value
                                                        // lists more than one result.
                                                        CheckExpertRuleAntibioticCriteria(ref L_RuleZero1, ref L_ExpertElement, ref L_RightSide, ref L_RuleV02_CritB, L_MoreThanOneValue);
                                                    }
                                                } // V
                                            } // U

                                            if (!string.IsNullOrEmpty(L_FilterClasses2))
                                            {
                                                // Other result criteria
                                                L_IsolatesCriterion = true;
                                                I = 0;
                                                Misc.ParseDelimitedLine(L_FilterClasses2, " AND ", true, ref I, ref L_CriteriaOtherSections1, 0, true);
                                                // When other results exist, the criteria count is
                                                // set to the number of AND sections, replacing the
                                                // count built from organism modifiers above.
                                                L_RuleV02_CritA = Information.UBound(L_CriteriaOtherSections1, 1);
                                                L_OtherResultsCriteria = false;
                                                // Criteria are only built when the text contains an
                                                // "=". Without one, the section count is still used
                                                // but no criteria are added.
                                                if (Strings.InStr(L_FilterClasses2, "=", CompareMethod.Binary) > 0)
                                                {
                                                    L_OtherResultsCriteria = true;
                                                    for (W0 = 1; W0 <= Information.UBound(L_CriteriaOtherSections1, 1); W0++)
                                                    {
                                                        I = 0;
                                                        // Each section is split on "=" into a field name at
                                                        // [1] and a comma list of values at [2]. For
                                                        // example, "F=A,B" gives TextValues "\tA\tB\t" and
                                                        // DisplayText "A,B".
                                                        Misc.ParseDelimitedLine(L_CriteriaOtherSections1[W0], "=", true, ref I, ref L_CriteriaFieldParts1, 0, true);
                                                        for (L_Ci = 1; L_Ci <= Information.UBound(Globals.s_labDataFields, 1); L_Ci++)
                                                        {
                                                            // The field name is matched against dbName with both
                                                            // sides upper-cased. There is no break, so every lab
                                                            // field with that name receives its own criterion.
                                                            if ((Globals.s_labDataFields[L_Ci].dbName.NullSafeUpperInvariant() ?? "") == (L_CriteriaFieldParts1[1].NullSafeUpperInvariant() ?? ""))
                                                            {
                                                                Array.Resize<TorroTec.Criteria>(ref L_RuleZero1.Criteria, Information.UBound(L_RuleZero1.Criteria, 1) + 1 + 1);
                                                                L_RuleZero1.Criteria[Information.UBound(L_RuleZero1.Criteria, 1)].VariableFieldNumber = L_Ci;
                                                                string L_FieldValues = string.Join("\t", L_CriteriaFieldParts1[2].Split(new char[] { ',' }));
                                                                L_RuleZero1.Criteria[Information.UBound(L_RuleZero1.Criteria, 1)].TextValues = "\t" + L_FieldValues + "\t";
                                                                L_RuleZero1.Criteria[Information.UBound(L_RuleZero1.Criteria, 1)].DisplayText = L_CriteriaFieldParts1[2];
                                                                L_RuleZero1.Criteria[Information.UBound(L_RuleZero1.Criteria, 1)].DisplayTextEnglish = L_RuleZero1.Criteria[Information.UBound(L_RuleZero1.Criteria, 1)].DisplayText;
                                                            }
                                                        } // L_Ci
                                                    } // W0
                                                }
                                            }

                                            // Table rules are saved as each row is finished, with
                                            // no pending-rule step as in the text path.
                                            CheckAndSaveExpertRule(L_SelectiveFrom, L_RuleZero1, L_OtherResultsCriteria,
                                                                    L_OrganismModifierInOR, L_RuleV02_CritB, L_RuleV02_CritA,
                                                                    ref L_NewRule, L_AbxCriterion, L_IsolatesCriterion, ref TheExpertRules,
                                                                    TheExpertRuleType, TheFileType);
                                        }
                                    }
                                }

                                break;
                            }
                    }
                }

                // Prepare expert rule criteria for display
                TranslateExpertRules(ref TheExpertRules);

                // Interpretation Rules
                if (TheExpertRuleType == "MODIFY ANTIBIOTIC INTERPRETATIONS")
                {
                    // The X5 flags, set to their defaults and then changed by INTERPRETATION RULE
                    // lines, are passed on together with the rule array.
                    DefineAbxInterpretationRules(ref TheExpertRules, ref X5);
                }
            }
        }
    }
}
