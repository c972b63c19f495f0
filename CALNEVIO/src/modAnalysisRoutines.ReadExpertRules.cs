/*
 * Reads expert rules either from a text file divided into bracketed sections or from the in-memory
 * expert rules table. Each rule becomes one ExpertRule, which is handed to CheckAndSaveExpertRule
 * along with the caller's array. In the text path, lines are 'name = value (modifier)' pairs, and
 * a line whose name equals the section's heading starts a new rule after the previous one is
 * saved. In the table path, each active ALERT row is one rule; its antibiotic and other results
 * are split on AND, OR and '=' into criteria. Both paths end in TranslateExpertRules, and arrays
 * are used from index 1 with slot 0 left unused.
 */
using System;
using System.Data;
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
            /// Six slots so that indexes 1 to 5 can be used directly. Rules 1, 4 and 5 default to
            /// on, and 2 and 3 (the two ESBL rules) default to off; INTERPRETATION RULE lines may
            /// then switch them.
            /// </summary>
            private static bool[] DefaultInterpretationRuleFlags()
            {
                var flags = new bool[6];
                for (int i = 1; i < flags.Length; i++)
                {
                    flags[i] = (i != 2 && i != 3);
                }
                return flags;
            }

            // ***************************************************************************
            // EXPERT RULES: 
            // REINITIALIZERULES: If true, then erase the existing expert rules.  This option is being
            // added in July 2012 to avoid problems with CALNEVIO by adding or removing antibiotics.
            // ***************************************************************************
            public static void ReadExpertRules(ref string TheFilePath, ref string TheFileName, ref string TheFileType, ref string TheExpertRuleType, ref ExpertRule[] TheExpertRules, ref string TheRuleSet, ref bool IfReinitalizeRules)
            {
                // Working rule that text-file lines fill in. It is replaced each time a heading
                // line starts a new rule, after the previous instance has been passed to
                // CheckAndSaveExpertRule.
                var theExpertRule = new ExpertRule();
                theExpertRule.Initialize();

                int i, j, k, l;
                int parseCount;
                // True once a rule has been started, so a save is attempted only when a rule is in
                // progress. It stays false until the first heading line, so lines before any
                // heading are never saved as a rule. It is passed by reference to
                // CheckAndSaveExpertRule.
                bool theTestRule = false;
                // Number of isolate and antibiotic criteria seen for the current rule. Both are
                // cleared for each new rule or table row and passed to CheckAndSaveExpertRule.
                int isolateCriteriaCount = 0;
                int antibioticCriteriaCount = 0;
                int separatorPos;
                bool ifAntibioticsLine;
                int leftParenPos, rightParenPos;
                int dashPos;
                string theInput = string.Empty;
                string theVariableName = string.Empty;
                // Modifier text found between parentheses after a value, such as EXCLUDE or
                // INACTIVE; empty when the value has no well-formed pair.
                string theParameter = string.Empty;
                string theFullInput = string.Empty;
                string theCriteriaName = string.Empty;
                string[] theSpecies = Array.Empty<string>();
                string[] theOtherCriteria = Array.Empty<string>();
                string[] theOtherValueParts = Array.Empty<string>();
                string[] theAntibioticCriteria = Array.Empty<string>();
                string[] theAntibioticAlternatives = Array.Empty<string>();
                string[] theListValues = Array.Empty<string>();
                string theSpeciesValue = string.Empty;
                string strTest = string.Empty;
                bool theExcludeIsolate = false;
                bool theOrgSearchMethodExact;
                // Per-rule flags: the first Organisms, Isolates, Antibiotics, selective-reporting
                // or change-interpretation line of a rule replaces that array with a fresh one.
                // Later lines of the same rule append to it.
                bool ifFirstOrganisms = false;
                bool ifFirstIsolates = false;
                bool ifFirstAntibiotics = false;
                bool ifFirstSelectiveReporting = false;
                bool ifFirstChangeInterpretation = false;
                int antibioticNumber;
                string theAntibioticCode = string.Empty;
                bool theExpertRuleLogical = false;
                // On/off flags for five interpretation rules, indexed 1 to 5: MRS, ESBL-CONFIRMED,
                // ESBL-AMPC-PROBABLE, BLNAR-HFLU, and INDUCIBLE-CLINDA or MLS-DTEST sharing index
                // 5. The array is given its six slots when rules are reinitialised for
                // interpretation changes, or otherwise at the first INTERPRETATION RULE line.
                bool[] ifExpertRuleAntibiotic = Array.Empty<bool>();
                string theExpertRuleHeading = string.Empty;
                // Set only by an ANTIBIOTIC PANEL line and not cleared between rules, so every
                // rule saved afterwards gets the most recent panel value.
                string thePanelType = string.Empty;
                string theAntibioticParameter = string.Empty;
                string theAntibioticInput = string.Empty;
                bool ifHaveIsolateCriteria = false;
                bool ifHaveAntibioticCriteria = false;
                bool ifNewCriteriaSet;
                // Only the table path sets this, when a row's other results contain '='; in the
                // text path it stays false for every saved rule.
                bool ifHaveOrOperator = false;
                // Set in the table path when an AND group holds a resistance-marker parameter; in
                // the text path it stays false.
                bool ifHaveQualityControl = false;
                bool theFileCheck = false;
                bool ifFileMissing;
                string theExpertRuleLine;
                string theUpperName;
                string thePanelName;
                DateTime startDate, endDate;

                // The file counts as missing only for non-Access types, because the Access type
                // reads from the rules table instead. When the file is missing nothing is read,
                // but the existing or reinitialised array is still translated at the end.
                ifFileMissing = (!modDatabaseTools.FileExists(TheFilePath, TheFileName, false, ref theFileCheck) && (TheFileType ?? "") != (DataFileFormats.Access ?? ""));

                if (IfReinitalizeRules)
                {
                    // Start over with a one-slot array whose slot 0 is an initialised placeholder;
                    // saved rules are added after it.
                    TheExpertRules = new ExpertRule[1];
                    TheExpertRules[0] = new ExpertRule();
                    TheExpertRules[0].Initialize();

                    // Rule types other than these two need no extra state reset here.
                    switch (TheExpertRuleType ?? "")
                    {
                        case "SELECTIVE ANTIBIOTIC REPORTING RULES":
                            // One panel entry per profile, used from index 1 to s_numPanels so
                            // that it lines up with s_profileNames. SECOND-LINE ANTIBIOTICS lines
                            // later write into the entry whose index matches the panel name.
                            Globals.s_expertRulesAbxPanels = new ExpertAbxSelectivePanels[Globals.s_numPanels + 1];
                            for (i = 1, j = Information.UBound(Globals.s_expertRulesAbxPanels, 1); i <= j; i++)
                                Globals.s_expertRulesAbxPanels[i].Initialize();
                            break;

                        case "MODIFY ANTIBIOTIC INTERPRETATIONS":
                            ifExpertRuleAntibiotic = DefaultInterpretationRuleFlags();
                            break;
                    }
                }

                theExpertRule = new ExpertRule();
                theExpertRule.Initialize();

                if (!ifFileMissing)
                {
                    string theLine;
                    // The file type is compared as given, with no change of case, so it must equal
                    // the DataFileFormats value exactly. The same variable is reused later for the
                    // upper-cased rule source.
                    string strUCase = (TheFileType ?? "");
                    if (strUCase == (DataFileFormats.Text ?? ""))
                    {
                        // Path and name are joined with no separator between them, so TheFilePath
                        // is expected to end with one. The reader is disposed after the final rule
                        // has been saved.
                        using (System.IO.StreamReader inputStream = new System.IO.StreamReader(TheFilePath + TheFileName))
                        {
                            while (!inputStream.EndOfStream)
                            {
                                // Lines are trimmed, so indentation is ignored, and lines holding
                                // only whitespace count as blank and are skipped.
                                theLine = inputStream.ReadLine().Trim();

                                if (!string.IsNullOrEmpty(theLine))
                                {
                                    // Section titles are matched after upper-casing but otherwise
                                    // exactly, including the two spaces after the colon. A title
                                    // turns reading on only when it belongs to the requested rule
                                    // type. It also sets which variable name acts as the heading
                                    // that begins each rule; a title for another type turns
                                    // reading off.
                                    switch (theLine.NullSafeUpperInvariant() ?? "")
                                    {
                                        case "[EXPERT RULES:  SELECTIVE ANTIBIOTIC REPORTING]":
                                            // Rule type strings are compared exactly, including
                                            // case, so the caller must pass one of these literal
                                            // values.
                                            theExpertRuleLogical = (TheExpertRuleType == "SELECTIVE ANTIBIOTIC REPORTING RULES");
                                            theExpertRuleHeading = "ANTIBIOTIC PANEL";
                                            break;
                                        case "[EXPERT RULES:  MODIFY ANTIBIOTIC INTERPRETATIONS]":
                                            theExpertRuleLogical = (TheExpertRuleType == "MODIFY ANTIBIOTIC INTERPRETATIONS");
                                            theExpertRuleHeading = "INTERPRETATION RULE";
                                            break;
                                        case "[EXPERT RULES:  ALERTS]":
                                            // Both user-defined and pre-defined alerts are read
                                            // from this one section.
                                            theExpertRuleLogical = (TheExpertRuleType == "USER-DEFINED ALERTS" || TheExpertRuleType == "PRE-DEFINED ALERTS");
                                            theExpertRuleHeading = "EXPERT RULE DESCRIPTION";
                                            break;
                                        default:
                                            // Any other section title ends the expert rule section.
                                            if (Strings.Left(theLine, 1) == "[")
                                            {
                                                theExpertRuleLogical = false;
                                            }
                                            else if (theExpertRuleLogical)
                                            {
                                                theExpertRuleLine = theLine;
                                                // A line is an antibiotics line when its upper-cased
                                                // text begins with ANTIBIOTICS. Such a line is split
                                                // by AdjustExpertAntibioticParameterText, which
                                                // receives the name and the input by reference
                                                // together with the '=' position.
                                                ifAntibioticsLine = Strings.InStr(theExpertRuleLine.NullSafeUpperInvariant(), "ANTIBIOTICS", CompareMethod.Binary) == 1;
                                                // One-based position of the first '=', or 0 if there
                                                // is none; any later '=' characters stay in the
                                                // input.
                                                separatorPos = Strings.InStr(theExpertRuleLine, "=", CompareMethod.Binary);
                                                if (ifAntibioticsLine)
                                                {
                                                    AdjustExpertAntibioticParameterText(theExpertRuleLine, ref theVariableName, ref theInput, separatorPos);
                                                }
                                                else
                                                {
                                                    // 	Find the input, we have [VariableName = input]
                                                    if (separatorPos > 0)
                                                    {
                                                        // 	Split the input into name and variable
                                                        theVariableName = Strings.Left(theExpertRuleLine, separatorPos - 1).Trim();
                                                        // For example, 'Exclude QC = True' gives the name
                                                        // 'Exclude QC' and the input 'True'.
                                                        theInput = Strings.Mid(theExpertRuleLine, separatorPos + 1).Trim();
                                                    }
                                                    else
                                                    {
                                                        // None found.
                                                        theVariableName = theExpertRuleLine;
                                                        theInput = string.Empty;
                                                    }
                                                }

                                                // Check and remove the modifier.
                                                leftParenPos = Strings.InStr(theInput, "(", CompareMethod.Binary);
                                                rightParenPos = Strings.InStr(theInput, ")", CompareMethod.Binary);
                                                // The modifier is the text between the first '(' and
                                                // the first ')' after it. It goes to theParameter,
                                                // and the input keeps only what came before '(',
                                                // dropping anything after ')'. For example, 'bl, ur
                                                // (Exclude)' gives the input 'bl, ur' and the
                                                // parameter 'Exclude'. theFullInput keeps the
                                                // untouched value, which only EXPERT RULE SHORT
                                                // uses.
                                                theFullInput = theInput;
                                                if (leftParenPos > 0 && rightParenPos > leftParenPos)
                                                {
                                                    theParameter = Strings.Mid(theInput, leftParenPos + 1, rightParenPos - leftParenPos - 1).Trim();
                                                    theInput = Strings.Left(theInput, leftParenPos - 1).Trim();
                                                }
                                                else
                                                {
                                                    // With no well-formed pair (no '(' at all, or ')'
                                                    // before '('), the input stays whole and the
                                                    // modifier is empty, so nothing is treated as
                                                    // EXCLUDE or INACTIVE.
                                                    theParameter = string.Empty;
                                                }

                                                // Split the criteria name off 'ISOLATES:' and 'ANTIBIOTICS:' lines.
                                                if (Strings.Left(theVariableName.Trim(), Strings.Len("ISOLATES:")).NullSafeUpperInvariant() == "ISOLATES:")
                                                {
                                                    // The criterion name is whatever follows
                                                    // 'ISOLATES:', upper-cased; 'Isolates: xyz' gives
                                                    // XYZ. The name itself becomes plain ISOLATES, so
                                                    // one switch branch handles every field.
                                                    theCriteriaName = Strings.Mid(theVariableName, Strings.Len("ISOLATES:") + 1).Trim().NullSafeUpperInvariant();
                                                    theVariableName = "ISOLATES";
                                                }
                                                else if (Strings.Left(theVariableName.Trim(), Strings.Len("ANTIBIOTICS:")).NullSafeUpperInvariant() == "ANTIBIOTICS:")
                                                {
                                                    // Same split for antibiotics: the text after the
                                                    // prefix becomes the criterion name and the name
                                                    // becomes plain ANTIBIOTICS.
                                                    theCriteriaName = Strings.Mid(theVariableName, Strings.Len("ANTIBIOTICS:") + 1).Trim().NullSafeUpperInvariant();
                                                    theVariableName = "ANTIBIOTICS";
                                                }

                                                // Here in check if we hit new heading (the start of a new expert rule).
                                                if ((theVariableName.NullSafeUpperInvariant() ?? "") == (theExpertRuleHeading ?? ""))
                                                {
                                                    // Check/save the previous expert rule.
                                                    if (theTestRule && (TheExpertRuleType != "MODIFY ANTIBIOTIC INTERPRETATIONS"))
                                                    {
                                                        // A heading line saves the rule in progress before
                                                        // another one starts. For interpretation-change
                                                        // reads no save happens here, because those lines
                                                        // only switch entries in ifExpertRuleAntibiotic.
                                                        CheckAndSaveExpertRule(thePanelType, theExpertRule, ifHaveOrOperator, ifHaveQualityControl, antibioticCriteriaCount, isolateCriteriaCount, ref theTestRule, ifHaveAntibioticCriteria, ifHaveIsolateCriteria, ref TheExpertRules, TheExpertRuleType, TheFileType);
                                                    }

                                                    // Initialize to start a new expert rule.
                                                    theTestRule = true;
                                                    // The heading line itself still goes through the
                                                    // switch below, so it both starts the rule and
                                                    // supplies its first value: description, panel or
                                                    // interpretation rule. New rules default to
                                                    // user-defined, shown under the laboratory code,
                                                    // until an EXPERT RULE SET line changes that.
                                                    theExpertRule = new ExpertRule();
                                                    theExpertRule.Initialize();
                                                    theExpertRule.RuleSource = "User-defined";
                                                    theExpertRule.RuleSourceDisplay = Globals.Laboratory.LaboratoryCode;
                                                    ifFirstOrganisms = true;
                                                    ifFirstIsolates = true;
                                                    ifFirstAntibiotics = true;
                                                    ifFirstSelectiveReporting = true;
                                                    ifFirstChangeInterpretation = true;
                                                    // Counts and have-criteria flags belong to one rule
                                                    // and are cleared here; thePanelType is not cleared.
                                                    isolateCriteriaCount = 0;
                                                    antibioticCriteriaCount = 0;
                                                    ifHaveIsolateCriteria = false;
                                                    ifHaveAntibioticCriteria = false;
                                                }

                                                // Read the expert rule line.
                                                theUpperName = theVariableName.NullSafeUpperInvariant() ?? "";
                                                // Names not matched by a case fall to the default
                                                // branch, and a name matched by nothing there is
                                                // ignored without effect.
                                                switch (theUpperName)
                                                {
                                                    // These two names are recognised and skipped without
                                                    // effect.
                                                    case "EXPERT RULE DISABLED (CALNEVIO)": break;
                                                    case "EXPERT RULE DISABLED (ELRETIA)": break;

                                                    case "EXPERT RULE SETS":
                                                        parseCount = 0;
                                                        // Fills theSpecies from index 1 with the
                                                        // comma-separated list. The same buffer is reused
                                                        // for organisms, criterion values and panel
                                                        // settings.
                                                        Misc.ParseDelimitedLine(theInput, ",", true, ref parseCount, ref theSpecies, 0, true);
                                                        // NONE, in any case, as the first entry leaves the
                                                        // laboratory with no predefined rule sets: the array
                                                        // holds only the unused slot 0. Otherwise entries 1
                                                        // to n are copied, so 'A, B' fills slots 1 and 2.
                                                        if (theSpecies[1].NullSafeUpperInvariant() == "NONE")
                                                        {
                                                            Globals.Laboratory.PredefinedExpertRuleSets = new string[1];
                                                        }
                                                        else
                                                        {
                                                            Globals.Laboratory.PredefinedExpertRuleSets = new string[Information.UBound(theSpecies, 1) + 1];
                                                            for (i = 1, j = Information.UBound(theSpecies, 1); i <= j; i++)
                                                                Globals.Laboratory.PredefinedExpertRuleSets[i] = theSpecies[i];
                                                        }
                                                        break;

                                                    case "EXPERT RULE SET":
                                                        // Display source: USER-DEFINED shows the laboratory
                                                        // code, ELRETIA shows 'ARG', and anything else is
                                                        // shown as written.
                                                        theExpertRule.RuleSource = theInput;
                                                        strUCase = (theExpertRule.RuleSource.NullSafeUpperInvariant() ?? "");
                                                        if (strUCase == "USER-DEFINED")
                                                        {
                                                            theExpertRule.RuleSourceDisplay = Globals.Laboratory.LaboratoryCode;
                                                        }
                                                        else if (strUCase == "ELRETIA")
                                                        {
                                                            theExpertRule.RuleSourceDisplay = "ARG";
                                                        }
                                                        else
                                                        {
                                                            theExpertRule.RuleSourceDisplay = theExpertRule.RuleSource;
                                                        }
                                                        break;

                                                    case "EXPERT RULE DISABLED":
                                                        // Only the text TRUE, in any case, disables the
                                                        // rule; an empty value or any other value leaves it
                                                        // enabled.
                                                        theExpertRule.RuleEnabled = (theInput.NullSafeUpperInvariant() != "TRUE");
                                                        break;

                                                    case "EXPERT RULE PRIORITY":
                                                        // The priority text is looked up by code, not parsed
                                                        // as a number.
                                                        theExpertRule.RulePriority = ExpertRule.RulePriorities.LookupByCode(theInput);
                                                        break;

                                                    case "EXPERT RULE SHORT":
                                                        // Uses the full value, so text in parentheses is
                                                        // kept here instead of being stripped as a modifier.
                                                        theExpertRule.RuleDescriptionShort = theFullInput;
                                                        break;

                                                    case "EXPERT RULE DESCRIPTION":
                                                        theExpertRule.RuleDescriptionEnglish = theInput;
                                                        // The display description starts as a copy of the
                                                        // English text; TranslateExpertRules runs only after
                                                        // all rules are read.
                                                        theExpertRule.RuleDescriptionDisplay = theExpertRule.RuleDescriptionEnglish;
                                                        break;

                                                    case "ALERTS":
                                                        // Each alert is a substring test on the upper-cased
                                                        // value, so one line can set several flags. For
                                                        // example, 'Save isolate, Therapy comment' sets
                                                        // SaveIsolate and TherapyComment and clears the
                                                        // rest. The modifier was already removed, so words
                                                        // inside parentheses are not seen.
                                                        theExpertRule.QualityControlAlert = Strings.InStr(theInput.NullSafeUpperInvariant(), "QUALITY CONTROL ALERT", CompareMethod.Binary) > 0;
                                                        // The quality control problem takes the first phrase
                                                        // found in this order: RARE SUSCEPTIBLE 0, RARE
                                                        // RESISTANT 1, RARE PATTERN 2, OTHER PROBLEM 3. With
                                                        // none of them present, it keeps whatever Initialize
                                                        // set.
                                                        if (Strings.InStr(theInput.NullSafeUpperInvariant(), "RARE SUSCEPTIBLE", CompareMethod.Binary) > 0)
                                                        {
                                                            theExpertRule.QualityControlProblem = 0;
                                                        }
                                                        else if (Strings.InStr(theInput.NullSafeUpperInvariant(), "RARE RESISTANT", CompareMethod.Binary) > 0)
                                                        {
                                                            theExpertRule.QualityControlProblem = 1;
                                                        }
                                                        else if (Strings.InStr(theInput.NullSafeUpperInvariant(), "RARE PATTERN", CompareMethod.Binary) > 0)
                                                        {
                                                            theExpertRule.QualityControlProblem = 2;
                                                        }
                                                        else if (Strings.InStr(theInput.NullSafeUpperInvariant(), "OTHER PROBLEM", CompareMethod.Binary) > 0)
                                                        {
                                                            theExpertRule.QualityControlProblem = 3;
                                                        }
                                                        theExpertRule.ImportantSpecies = Strings.InStr(theInput.NullSafeUpperInvariant(), "IMPORTANT SPECIES", CompareMethod.Binary) > 0;
                                                        theExpertRule.ImportantAbxResistance = Strings.InStr(theInput.NullSafeUpperInvariant(), "IMPORTANT RESISTANCE", CompareMethod.Binary) > 0;
                                                        theExpertRule.SaveIsolate = Strings.InStr(theInput.NullSafeUpperInvariant(), "SAVE ISOLATE", CompareMethod.Binary) > 0;
                                                        theExpertRule.SendToReferenceLaboratory = Strings.InStr(theInput.NullSafeUpperInvariant(), "SEND TO REFERENCE LABORATORY", CompareMethod.Binary) > 0;
                                                        theExpertRule.InfectionControlAlert = Strings.InStr(theInput.NullSafeUpperInvariant(), "INFECTION CONTROL ALERT", CompareMethod.Binary) > 0;
                                                        theExpertRule.TherapyComment = Strings.InStr(theInput.NullSafeUpperInvariant(), "THERAPY COMMENT", CompareMethod.Binary) > 0;
                                                        theExpertRule.OtherAlert = Strings.InStr(theInput.NullSafeUpperInvariant(), "OTHER ALERT", CompareMethod.Binary) > 0;
                                                        break;

                                                    case "MICROBIOLOGIST MESSAGE":
                                                        theExpertRule.MicrobiologistMessage = theInput;
                                                        break;

                                                    case "CLINICAL REPORT MESSAGE":
                                                        theExpertRule.ClinicalReportMessage = theInput;
                                                        break;

                                                    case "SELECTIVE REPORTING ANTIBIOTICS":
                                                        // The first such line of a rule starts a new list
                                                        // holding only the unused slot 0; further lines of
                                                        // the same rule append to it.
                                                        if (ifFirstSelectiveReporting)
                                                        {
                                                            theExpertRule.AbxSelectiveReporting = new int[1];
                                                            ifFirstSelectiveReporting = false;
                                                        }
                                                        // Plain split with no quoting; each trimmed entry is
                                                        // either a keyword or an antibiotic code.
                                                        theListValues = Strings.Split(theInput, ",", -1, CompareMethod.Binary);
                                                        for (i = 0, j = Information.UBound(theListValues, 1); i <= j; i++)
                                                        {
                                                            theAntibioticCode = theListValues[i].Trim();
                                                            switch (theAntibioticCode.NullSafeUpperInvariant() ?? "")
                                                            {
                                                                // Keyword entries are stored as negative markers in
                                                                // this list: -2 for all first and second line
                                                                // antibiotics, -1 for all antibiotics.
                                                                case "ALL FIRST AND SECOND LINE ANTIBIOTICS":
                                                                    Array.Resize(ref theExpertRule.AbxSelectiveReporting, Information.UBound(theExpertRule.AbxSelectiveReporting, 1) + 1 + 1);
                                                                    theExpertRule.AbxSelectiveReporting[Information.UBound(theExpertRule.AbxSelectiveReporting, 1)] = -2;
                                                                    break;

                                                                case "ALL ANTIBIOTICS":
                                                                    Array.Resize(ref theExpertRule.AbxSelectiveReporting, Information.UBound(theExpertRule.AbxSelectiveReporting, 1) + 1 + 1);
                                                                    theExpertRule.AbxSelectiveReporting[Information.UBound(theExpertRule.AbxSelectiveReporting, 1)] = -1;
                                                                    break;

                                                                default:
                                                                    // Codes that GetAntibioticNumber does not resolve to
                                                                    // a positive number are dropped without notice. For
                                                                    // example, 'X, ALL ANTIBIOTICS' with X resolving to
                                                                    // 7 gives slots 1 and 2 holding 7 and -1.
                                                                    antibioticNumber = modAnalysisRoutines.GetAntibioticNumber(ref theAntibioticCode);
                                                                    if (antibioticNumber > 0)
                                                                    {
                                                                        Array.Resize(ref theExpertRule.AbxSelectiveReporting, Information.UBound(theExpertRule.AbxSelectiveReporting, 1) + 1 + 1);
                                                                        theExpertRule.AbxSelectiveReporting[Information.UBound(theExpertRule.AbxSelectiveReporting, 1)] = antibioticNumber;
                                                                    }
                                                                    break;
                                                            }
                                                        }
                                                        // EXCLUDE, in any case, as the modifier marks the
                                                        // list as antibiotics to leave out. A later line of
                                                        // the same rule overwrites the value set by an
                                                        // earlier one.
                                                        theExpertRule.AbxSelectiveReportingExclude = theParameter.NullSafeUpperInvariant() == "EXCLUDE";
                                                        break;

                                                    case "INTERPRETATION RULE":
                                                        // The modifier INACTIVE turns the named rule off,
                                                        // and any other modifier or none turns it on. The
                                                        // flag index is the same in both branches, and names
                                                        // not listed change nothing. INDUCIBLE-CLINDA and
                                                        // MLS-DTEST both control flag 5.
                                                        string theInterpretationRule = theInput.NullSafeUpperInvariant();
                                                        if (ifExpertRuleAntibiotic.Length == 0)
                                                            ifExpertRuleAntibiotic = DefaultInterpretationRuleFlags();
                                                        if (theParameter.NullSafeUpperInvariant() == "INACTIVE")
                                                        {
                                                            switch (theInterpretationRule ?? "")
                                                            {
                                                                case "MRS": ifExpertRuleAntibiotic[1] = false; break;
                                                                case "ESBL-CONFIRMED": ifExpertRuleAntibiotic[2] = false; break;
                                                                case "ESBL-AMPC-PROBABLE": ifExpertRuleAntibiotic[3] = false; break;
                                                                case "BLNAR-HFLU": ifExpertRuleAntibiotic[4] = false; break;
                                                                case "INDUCIBLE-CLINDA": case "MLS-DTEST": ifExpertRuleAntibiotic[5] = false; break;
                                                            }
                                                        }
                                                        else
                                                        {
                                                            switch (theInterpretationRule ?? "")
                                                            {
                                                                case "MRS": ifExpertRuleAntibiotic[1] = true; break;
                                                                case "ESBL-CONFIRMED": ifExpertRuleAntibiotic[2] = true; break;
                                                                case "ESBL-AMPC-PROBABLE": ifExpertRuleAntibiotic[3] = true; break;
                                                                case "BLNAR-HFLU": ifExpertRuleAntibiotic[4] = true; break;
                                                                case "INDUCIBLE-CLINDA": case "MLS-DTEST": ifExpertRuleAntibiotic[5] = true; break;
                                                            }
                                                        }
                                                        break;

                                                    case "CHANGE INTERPRETATION ANTIBIOTICS":
                                                        if (ifFirstChangeInterpretation)
                                                        {
                                                            // As with selective reporting, the first such line
                                                            // of a rule starts a fresh list and later lines of
                                                            // the same rule append.
                                                            theExpertRule.AbxChangeInterpretation = new int[1];
                                                            ifFirstChangeInterpretation = false;
                                                        }
                                                        theListValues = Strings.Split(theInput, ",", -1, CompareMethod.Binary);
                                                        for (i = 0, j = Information.UBound(theListValues, 1); i <= j; i++)
                                                        {
                                                            theAntibioticCode = theListValues[i].Trim();
                                                            // Antibiotic codes are tried first, and only
                                                            // unresolved entries are checked as group keywords:
                                                            // BETA-LACTAMS becomes -1 and ESBL ANTIBIOTICS
                                                            // becomes -2. These markers differ from the
                                                            // selective reporting list, where -1 means all
                                                            // antibiotics. Unresolved entries that are not
                                                            // keywords are dropped.
                                                            antibioticNumber = modAnalysisRoutines.GetAntibioticNumber(ref theAntibioticCode);
                                                            if (antibioticNumber > 0)
                                                            {
                                                                Array.Resize(ref theExpertRule.AbxChangeInterpretation, Information.UBound(theExpertRule.AbxChangeInterpretation, 1) + 1 + 1);
                                                                theExpertRule.AbxChangeInterpretation[Information.UBound(theExpertRule.AbxChangeInterpretation, 1)] = antibioticNumber;
                                                            }
                                                            else
                                                            {
                                                                switch (theAntibioticCode.NullSafeUpperInvariant() ?? "")
                                                                {
                                                                    case "BETA-LACTAMS":
                                                                        Array.Resize(ref theExpertRule.AbxChangeInterpretation, Information.UBound(theExpertRule.AbxChangeInterpretation, 1) + 1 + 1);
                                                                        theExpertRule.AbxChangeInterpretation[Information.UBound(theExpertRule.AbxChangeInterpretation, 1)] = -1;
                                                                        break;

                                                                    case "ESBL ANTIBIOTICS":
                                                                        Array.Resize(ref theExpertRule.AbxChangeInterpretation, Information.UBound(theExpertRule.AbxChangeInterpretation, 1) + 1 + 1);
                                                                        theExpertRule.AbxChangeInterpretation[Information.UBound(theExpertRule.AbxChangeInterpretation, 1)] = -2;
                                                                        break;
                                                                }
                                                            }
                                                        }
                                                        break;
                                                    default:
                                                        // Accepts either the common organism field name or
                                                        // ORGANISMS. Every value is added with the non-exact
                                                        // search method.
                                                        if (theUpperName == (CommonFields.Microbiology.Organism ?? "") || theUpperName == "ORGANISMS")
                                                        {
                                                            if (ifFirstOrganisms)
                                                            {
                                                                // The first organism line of a rule starts a fresh
                                                                // list; later lines of the same rule add to it.
                                                                theExpertRule.Organisms = new Organism[1];
                                                                ifFirstOrganisms = false;
                                                            }
                                                            parseCount = 0;
                                                            Misc.ParseDelimitedLine(theInput, ",", true, ref parseCount, ref theSpecies, 0, true);
                                                            for (i = 1, j = Information.UBound(theSpecies, 1); i <= j; i++)
                                                            {
                                                                theSpeciesValue = theSpecies[i];
                                                                theOrgSearchMethodExact = false;
                                                                modAnalysisRoutines.AddOrganismToAnalysisList(ref theExpertRule.Organisms, ref theSpeciesValue, ref strTest, ref theOrgSearchMethodExact);
                                                            }

                                                            // if only one species then use full name, else resort
                                                            // to including the organism code in the rule description
                                                            if (Information.UBound(theExpertRule.Organisms, 1) == 1)
                                                            {
                                                                theExpertRule.OrganismNames = theExpertRule.Organisms[1].Name;
                                                            }
                                                            else
                                                            {
                                                                for (i = 1, j = Information.UBound(theExpertRule.Organisms, 1); i <= j; i++)
                                                                {
                                                                    // Codes are joined with ', ', so organisms with
                                                                    // codes A, B and C give 'A, B, C'. The text is
                                                                    // appended to whatever OrganismNames already holds.
                                                                    theExpertRule.OrganismNames += theExpertRule.Organisms[i].Code;
                                                                    if (i < Information.UBound(theExpertRule.Organisms, 1))
                                                                    {
                                                                        theExpertRule.OrganismNames += ", ";
                                                                    }
                                                                }
                                                            }
                                                        }
                                                        else if (theUpperName == "ISOLATES")
                                                        {
                                                            // Every ISOLATES line is counted, even one whose
                                                            // criterion name matches no lab data field and so
                                                            // adds no criterion.
                                                            ifHaveIsolateCriteria = true;
                                                            if (ifFirstIsolates)
                                                            {
                                                                theExpertRule.Criteria = new Criteria[1];
                                                                ifFirstIsolates = false;
                                                            }
                                                            // EXCLUDE, in any case, as the modifier marks
                                                            // isolates that match this criterion for exclusion.
                                                            theExcludeIsolate = theParameter.NullSafeUpperInvariant() == "EXCLUDE";
                                                            isolateCriteriaCount++;
                                                            for (i = 1, j = Information.UBound(Globals.s_labDataFields, 1); i <= j; i++)
                                                            {
                                                                // Field names are compared exactly against the
                                                                // upper-cased criterion name, and only the first
                                                                // matching field is used because of the break below.
                                                                if ((theCriteriaName ?? "") == (Globals.s_labDataFields[i].dbName ?? ""))
                                                                {
                                                                    Array.Resize(ref theExpertRule.Criteria, Information.UBound(theExpertRule.Criteria, 1) + 1 + 1);
                                                                    // Position of the first '-', used to split age and
                                                                    // date ranges.
                                                                    dashPos = Strings.InStr(theInput, "-", CompareMethod.Binary);
                                                                    // A reference to the new last slot, so the
                                                                    // assignments below write into the array element
                                                                    // itself and not a copy.
                                                                    ref Criteria criteria = ref theExpertRule.Criteria[Information.UBound(theExpertRule.Criteria, 1)];
                                                                    criteria.VariableFieldNumber = i;
                                                                    criteria.ExcludeIsolate = theExcludeIsolate;
                                                                    string theFieldType = Globals.s_labDataFields[criteria.VariableFieldNumber].dbType ?? "";
                                                                    if (theFieldType == (FieldTypes.Text ?? ""))
                                                                    {
                                                                        string theFieldName = Globals.s_labDataFields[criteria.VariableFieldNumber].dbName ?? "";
                                                                        if (theFieldName == (CommonFields.Origin.Age ?? ""))
                                                                        {
                                                                            // Age ranges are kept as text: '2 - 17' gives
                                                                            // StartAge '2' and EndAge '17', and the display text
                                                                            // is the range as written.
                                                                            criteria.DisplayTextEnglish = theInput;
                                                                            criteria.DisplayText = criteria.DisplayTextEnglish;
                                                                            criteria.StartAge = dashPos > 0 ? Strings.Left(theInput, dashPos - 1).Trim() : theInput.Trim();
                                                                            criteria.EndAge = Strings.Mid(theInput, dashPos + 1).Trim();
                                                                        }
                                                                        else if (theFieldName == (CommonFields.Specimen.SpecimenType ?? ""))
                                                                        {
                                                                            // Specimen entries are converted through
                                                                            // GetSpecimenCodeLanguage. TextValues holds the
                                                                            // converted codes, each with a tab before it and one
                                                                            // closing tab at the end. DisplayText lists the
                                                                            // converted codes and DisplayTextEnglish lists the
                                                                            // entries as written, both comma-separated.
                                                                            parseCount = 0;
                                                                            Misc.ParseDelimitedLine(theInput, ",", true, ref parseCount, ref theSpecies, 0, true);
                                                                            for (k = 1, l = Information.UBound(theSpecies, 1); k <= l; k++)
                                                                            {
                                                                                string theLanguage = "";
                                                                                string theSpecimenCode = modAnalysisRoutines.GetSpecimenCodeLanguage(ref theLanguage, ref theSpecies[k]);
                                                                                criteria.TextValues = criteria.TextValues + "\t" + theSpecimenCode;
                                                                                criteria.DisplayText += theSpecimenCode;
                                                                                criteria.DisplayTextEnglish += theSpecies[k];
                                                                                if (k != Information.UBound(theSpecies, 1))
                                                                                {
                                                                                    criteria.DisplayText += ", ";
                                                                                    criteria.DisplayTextEnglish += ", ";
                                                                                }
                                                                            }
                                                                            criteria.TextValues += "\t";
                                                                        }
                                                                        else
                                                                        {
                                                                            // Other text fields keep the entries as written:
                                                                            // tab-bounded in TextValues, comma-separated in
                                                                            // DisplayText, with the English text a copy of it.
                                                                            parseCount = 0;
                                                                            Misc.ParseDelimitedLine(theInput, ",", true, ref parseCount, ref theSpecies, 0, true);
                                                                            for (k = 1, l = Information.UBound(theSpecies, 1); k <= l; k++)
                                                                            {
                                                                                criteria.TextValues = criteria.TextValues + "\t" + theSpecies[k];
                                                                                criteria.DisplayText += theSpecies[k];
                                                                                if (k != Information.UBound(theSpecies, 1))
                                                                                {
                                                                                    criteria.DisplayText += ", ";
                                                                                }
                                                                            }
                                                                            criteria.TextValues += "\t";
                                                                            criteria.DisplayTextEnglish = criteria.DisplayText;
                                                                        }
                                                                    }
                                                                    else if (theFieldType == (FieldTypes.Date_ ?? "") && dashPos > 0 && DateTime.TryParse(Strings.Left(theInput, dashPos - 1).Trim(), out startDate) && DateTime.TryParse(Strings.Mid(theInput, dashPos + 1).Trim(), out endDate))
                                                                    {
                                                                        // Both sides of the first '-' must parse as dates,
                                                                        // so the start date must be written without dashes.
                                                                        // If either side fails, the criterion keeps only its
                                                                        // field number and exclude flag, as do fields that
                                                                        // are neither text nor date. Both dates are shown
                                                                        // day, abbreviated month and year, joined by ' -- '.
                                                                        criteria.StartDate = startDate;
                                                                        criteria.EndDate = endDate;
                                                                        criteria.DisplayText = DateTimeExtensions.ToInvarientString(startDate, "d-MMM-yyyy") + " -- " + DateTimeExtensions.ToInvarientString(endDate, "d-MMM-yyyy");
                                                                    }
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                        else if (theUpperName == "ANTIBIOTICS")
                                                        {
                                                            ifHaveAntibioticCriteria = true;
                                                            if (ifFirstAntibiotics)
                                                            {
                                                                // Text-file rules keep all antibiotic criteria in
                                                                // the single set 0. The first antibiotics line of a
                                                                // rule gives that set empty lists, and later lines
                                                                // add to them.
                                                                theExpertRule.DrugCriteriaSets[0].DrugCriteria = new Criteria[1];
                                                                theExpertRule.DrugCriteriaSets[0].DrugCriteriaAbridged = new Criteria[1];
                                                                ifFirstAntibiotics = false;
                                                            }
                                                            theAntibioticParameter = theCriteriaName;
                                                            theAntibioticInput = theInput;
                                                            // The criterion name after 'ANTIBIOTICS:' is passed
                                                            // as the parameter and the value as the input; value
                                                            // lists are not flagged in this path.
                                                            CheckExpertRuleAntibioticCriteria(ref theExpertRule, ref theAntibioticParameter, ref theAntibioticInput, ref antibioticCriteriaCount, false);
                                                        }
                                                        else if (theUpperName == "EXCLUDE QC")
                                                        {
                                                            // Only TRUE, in any case, sets these three switches;
                                                            // any other value clears them.
                                                            theExpertRule.ExcludeQC = theInput.NullSafeUpperInvariant() == "TRUE";
                                                        }
                                                        else if (theUpperName == "EXCLUDE SCREENING ISOLATES")
                                                        {
                                                            theExpertRule.ExcludeScreening = theInput.NullSafeUpperInvariant() == "TRUE";
                                                        }
                                                        else if (theUpperName == "ISOLATES SATISFY AT LEAST ONE OF THE CRITERIA")
                                                        {
                                                            theExpertRule.UseOrOperator = theInput.NullSafeUpperInvariant() == "TRUE";
                                                        }
                                                        else if (theUpperName == "SECOND-LINE ANTIBIOTICS")
                                                        {
                                                            // The value names the panel and the modifier holds
                                                            // three comma-separated settings, such as 'Panel X
                                                            // (True, False, 3)'. The panel is matched
                                                            // case-insensitively to a profile name, and the
                                                            // settings go to the panel entry with the same
                                                            // index.
                                                            thePanelName = theInput;
                                                            parseCount = 0;
                                                            Misc.ParseDelimitedLine(theParameter, ",", true, ref parseCount, ref theSpecies, 0, true);
                                                            for (i = 1, j = Information.UBound(Globals.s_profileNames, 1); i <= j; i++)
                                                            {
                                                                if ((thePanelName.NullSafeUpperInvariant() ?? "") == (Globals.s_profileNames[i].NullSafeUpperInvariant() ?? ""))
                                                                {
                                                                    ref ExpertAbxSelectivePanels s_expertRulesAbxPanels = ref Globals.s_expertRulesAbxPanels[i];
                                                                    // The first two settings are read as booleans and
                                                                    // the third as a number rounded to an integer. A
                                                                    // count outside 1 to 5 is replaced by 2, so '(True,
                                                                    // True, 9)' stores 2.
                                                                    s_expertRulesAbxPanels.PrintSecondLineIfResistant = Conversions.ToBoolean(theSpecies[1]);
                                                                    s_expertRulesAbxPanels.PrintSecondLineIfFirstLineResistant = Conversions.ToBoolean(theSpecies[2]);
                                                                    s_expertRulesAbxPanels.NumberOfFirstLineResistant = (int)Math.Round(Conversion.Val(theSpecies[3]));
                                                                    if ((s_expertRulesAbxPanels.NumberOfFirstLineResistant < 1 || s_expertRulesAbxPanels.NumberOfFirstLineResistant > 5))
                                                                    {
                                                                        s_expertRulesAbxPanels.NumberOfFirstLineResistant = 2;
                                                                    }
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                        else if (theUpperName == "ANTIBIOTIC PANEL")
                                                        {
                                                            // This is also the heading for selective reporting
                                                            // sections, so the line both starts a rule and
                                                            // records its panel.
                                                            thePanelType = theInput;
                                                        }
                                                        break;

                                                }
                                            }
                                            break;
                                    }
                                }
                            }
                            // Check/save the very last expert rule.
                            if (theTestRule && (TheExpertRuleType != "MODIFY ANTIBIOTIC INTERPRETATIONS"))
                            {
                                // Runs after the loop so that the last rule, which no later
                                // heading would save, is also kept.
                                CheckAndSaveExpertRule(thePanelType, theExpertRule, ifHaveOrOperator, ifHaveQualityControl, antibioticCriteriaCount, isolateCriteriaCount, ref theTestRule, ifHaveAntibioticCriteria, ifHaveIsolateCriteria, ref TheExpertRules, TheExpertRuleType, TheFileType);
                            }
                        }
                    }
                    else if (strUCase == (DataFileFormats.Access ?? ""))
                    {
                        if (string.IsNullOrEmpty(TheRuleSet))
                        {
                            // An empty rule set name defaults to the CALNEVIO set. Because the
                            // argument is passed by reference, the caller receives that default
                            // too.
                            TheRuleSet = ExpertRuleSets.CALNEVIO;
                        }
                        using (var theSQLQuery = new DataView(Globals.s_expertRulesTable))
                        {
                            // Rows are filtered by rule set name, and the name is escaped for the
                            // row filter syntax so that quotes in it cannot break the expression.
                            theSQLQuery.RowFilter = string.Format("[{0}] = '{1}'", CodeLookup.ExpertRuleColumns.RuleSet.ColumnName, TheRuleSet.EscapeRowFilterTerm());

                            foreach (DataRowView theSQLQueryRow in theSQLQuery)
                            {
                                var theExpertRule2 = new ExpertRule();
                                theExpertRule2.Initialize();
                                // Each row is its own rule, so all per-rule counts and flags are
                                // reset here.
                                isolateCriteriaCount = 0;
                                antibioticCriteriaCount = 0;
                                ifHaveIsolateCriteria = false;
                                ifHaveAntibioticCriteria = false;
                                ifHaveOrOperator = false;
                                theTestRule = true;
                                theExpertRule2.RuleDescriptionEnglish = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.Description.ColumnName]);
                                theExpertRule2.RuleDescriptionDisplay = theExpertRule2.RuleDescriptionEnglish;
                                theExpertRule2.MicrobiologistMessage = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.MicrobiologyMessage.ColumnName]);
                                theExpertRule2.ClinicalReportMessage = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.ClinicalMessage.ColumnName]);
                                theExpertRule2.RuleSource = TheRuleSet;
                                theExpertRule2.RuleSourceDisplay = theExpertRule2.RuleSource;
                                theExpertRule2.OrganismNames = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.Organisms.ColumnName]);
                                string theOrganismCodes = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.OrganismCodes.ColumnName]);
                                string theAntibioticResults = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.AntibioticResults.ColumnName]);
                                string theOtherResults = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.OtherResults.ColumnName]);
                                string theInterpretation = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.Interpretation.ColumnName]);
                                // The short description is built from the row: '[' and the codes,
                                // then ': ' with the antibiotic and other results (joined by ', '
                                // when both exist), then ' -> ' with the interpretation, then ']'.
                                // For example, codes 'X', antibiotic results 'A=R', no other
                                // results and interpretation 'Y' give '[X: A=R -> Y]'.
                                theExpertRule2.RuleDescriptionShort = "[" + theOrganismCodes;
                                if (!string.IsNullOrEmpty(theAntibioticResults) || !string.IsNullOrEmpty(theOtherResults))
                                {
                                    theExpertRule2.RuleDescriptionShort += ": ";
                                    if (!string.IsNullOrEmpty(theAntibioticResults))
                                    {
                                        theExpertRule2.RuleDescriptionShort += theAntibioticResults;
                                        if (!string.IsNullOrEmpty(theOtherResults))
                                        {
                                            theExpertRule2.RuleDescriptionShort += ", " + theOtherResults;
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(theOtherResults))
                                    {
                                        theExpertRule2.RuleDescriptionShort += theOtherResults;
                                    }
                                }
                                if (!string.IsNullOrEmpty(theInterpretation))
                                {
                                    theExpertRule2.RuleDescriptionShort = theExpertRule2.RuleDescriptionShort + " -> " + theInterpretation;
                                }
                                theExpertRule2.RuleDescriptionShort += "]";
                                // Active and rule type decide below whether the row is parsed and
                                // saved at all.
                                bool ifRuleActive = DatabaseHelper.NullSafeBool(theSQLQueryRow[CodeLookup.ExpertRuleColumns.Active.ColumnName]);
                                string theRuleType = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.RuleType.ColumnName]);

                                string thePriority = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.Priority.ColumnName]);
                                theExpertRule2.RulePriority = ExpertRule.RulePriorities.LookupByCode(thePriority);

                                // the following columns are Boolean fields, indicating if the associated rule is TRUE or FALSE
                                theExpertRule2.QualityControlAlert = DatabaseHelper.NullSafeBool(theSQLQueryRow[CodeLookup.ExpertRuleColumns.QualityControl.ColumnName]);

                                // quality control type
                                string theQualityType = DatabaseHelper.NullSafeString(theSQLQueryRow[CodeLookup.ExpertRuleColumns.QualityType.ColumnName]).NullSafeUpperInvariant();
                                // Quality type codes map to problem numbers: SUSC 0, NON-SUSC 1,
                                // PATTERN 2, DISK 3, OTHER 4; any other value keeps the Initialize
                                // default. In the text path's ALERTS line, 3 stands for OTHER
                                // PROBLEM instead.
                                switch (theQualityType ?? "")
                                {
                                    case "SUSC":
                                        theExpertRule2.QualityControlProblem = 0;
                                        break;
                                    case "NON-SUSC":
                                        theExpertRule2.QualityControlProblem = 1;
                                        break;
                                    case "PATTERN":
                                        theExpertRule2.QualityControlProblem = 2;
                                        break;
                                    case "DISK":
                                        theExpertRule2.QualityControlProblem = 3;
                                        break;
                                    case "OTHER":
                                        theExpertRule2.QualityControlProblem = 4;
                                        break;
                                }
                                theExpertRule2.ImportantSpecies = DatabaseHelper.NullSafeBool(theSQLQueryRow[CodeLookup.ExpertRuleColumns.ImportantSpecies.ColumnName]);
                                theExpertRule2.ImportantAbxResistance = DatabaseHelper.NullSafeBool(theSQLQueryRow[CodeLookup.ExpertRuleColumns.ImportantResistance.ColumnName]);
                                theExpertRule2.SaveIsolate = DatabaseHelper.NullSafeBool(theSQLQueryRow[CodeLookup.ExpertRuleColumns.SaveIsolate.ColumnName]);
                                theExpertRule2.SendToReferenceLaboratory = DatabaseHelper.NullSafeBool(theSQLQueryRow[CodeLookup.ExpertRuleColumns.SendToReferenceLab.ColumnName]);
                                theExpertRule2.InfectionControlAlert = DatabaseHelper.NullSafeBool(theSQLQueryRow[CodeLookup.ExpertRuleColumns.InfectionControl.ColumnName]);
                                theExpertRule2.TherapyComment = DatabaseHelper.NullSafeBool(theSQLQueryRow[CodeLookup.ExpertRuleColumns.RxComment.ColumnName]);

                                // Parse the rule to find species and antibiotics
                                if (ifRuleActive && theRuleType.NullSafeUpperInvariant() == "ALERT")
                                {
                                    // Only active rows of type ALERT, in any case, are parsed and
                                    // saved; every other row is built above and then discarded.
                                    theExpertRule2.Organisms = new Organism[1];
                                    parseCount = 0;
                                    Misc.ParseDelimitedLine(theOrganismCodes, ",", true, ref parseCount, ref theSpecies, 0, true);
                                    for (i = 1, j = Information.UBound(theSpecies, 1); i <= j; i++)
                                    {
                                        theSpeciesValue = theSpecies[i];
                                        theOrgSearchMethodExact = false;
                                        modAnalysisRoutines.AddOrganismToAnalysisList(ref theExpertRule2.Organisms, ref theSpeciesValue, ref strTest, ref theOrgSearchMethodExact);
                                    }
                                    parseCount = 0;
                                    // Antibiotic results are split on ' AND ' into groups that
                                    // must all hold, and each group may list alternatives joined
                                    // by ' OR '.
                                    Misc.ParseDelimitedLine(theAntibioticResults, " AND ", true, ref parseCount, ref theAntibioticCriteria, 0, true);

                                    // Only a single criterion without a comma-delimited list uses the "or" operator.
                                    theExpertRule2.UseOrOperator = Information.UBound(theAntibioticCriteria, 1) == 1 && (theAntibioticCriteria[1].Contains(",") == false);

                                    // Cut the sets down to slot 0 so that each AND group's set is
                                    // added from index 1 onward.
                                    Array.Resize(ref theExpertRule2.DrugCriteriaSets, 1);
                                    ifHaveQualityControl = false;
                                    for (i = 1, j = Information.UBound(theAntibioticCriteria, 1); i <= j; i++)
                                    {
                                        // One leading '(' and one trailing ')' are stripped from a
                                        // group, so '(A=R OR B=R)' becomes 'A=R OR B=R'; inner
                                        // parentheses are kept.
                                        if (Strings.Left(theAntibioticCriteria[i], 1) == "(")
                                        {
                                            theAntibioticCriteria[i] = Strings.Mid(theAntibioticCriteria[i], 2);
                                        }
                                        if (Strings.Right(theAntibioticCriteria[i], 1) == ")")
                                        {
                                            theAntibioticCriteria[i] = Strings.Left(theAntibioticCriteria[i], Strings.Len(theAntibioticCriteria[i]) - 1);
                                        }
                                        parseCount = 0;
                                        Misc.ParseDelimitedLine(theAntibioticCriteria[i], " OR ", true, ref parseCount, ref theAntibioticAlternatives, 0, true);
                                        // Each AND group opens at most one new drug criteria set,
                                        // on its first antibiotic alternative, and its other
                                        // antibiotic alternatives join that same set. So '(A=R OR
                                        // B=R) AND C=S' yields set 1 with A and B and set 2 with
                                        // C. The quality control flag is reset per group, so the
                                        // value passed on reflects the last group.
                                        ifNewCriteriaSet = true;
                                        ifHaveQualityControl = false;
                                        for (k = 1, l = Information.UBound(theAntibioticAlternatives, 1); k <= l; k++)
                                        {
                                            separatorPos = Strings.InStr(theAntibioticAlternatives[k], "=", CompareMethod.Binary);
                                            theLine = theAntibioticAlternatives[k];
                                            // The alternative is split into parameter and value in
                                            // the same way as antibiotics lines in the text file.
                                            AdjustExpertAntibioticParameterText(theLine, ref theVariableName, ref theInput, separatorPos);
                                            theAntibioticParameter = theVariableName;
                                            theAntibioticInput = theInput;
                                            string theUpperParameter = theAntibioticParameter.NullSafeUpperInvariant() ?? "";
                                            // Resistance-marker and screening-test parameters are
                                            // treated as isolate criteria on lab data fields, not
                                            // as antibiotic results.
                                            if (theUpperParameter == (CommonFields.Microbiology.BetaLactamase ?? "") ||
                                                theUpperParameter == (CommonFields.Microbiology.ESBL ?? "") ||
                                                theUpperParameter == (CommonFields.Microbiology.MRSA ?? "") ||
                                                theUpperParameter == (CommonFields.Microbiology.VRE ?? "") ||
                                                theUpperParameter == "MECA" ||
                                                theUpperParameter == (CommonFields.Microbiology.MecA_PCR ?? "") ||
                                                theUpperParameter == (CommonFields.Microbiology.MecC_PCR ?? "") ||
                                                theUpperParameter == (CommonFields.Microbiology.MrsaScreeningTest ?? "") ||
                                                theUpperParameter == "OXA_SCREEN" ||
                                                theUpperParameter == (CommonFields.Microbiology.InducibleClindamycinResistance ?? "") ||
                                                theUpperParameter == "MLS_DTEST" ||
                                                theUpperParameter == "DTEST_ERY" ||
                                                theUpperParameter == "X_MLS" ||
                                                theUpperParameter == "X_MLS_IND" ||
                                                theUpperParameter == "PCR_MECA" ||
                                                theUpperParameter == "PBP2A_AGGL" ||
                                                theUpperParameter == (CommonFields.Microbiology.CarbapenemResistance ?? "") ||
                                                theUpperParameter == (CommonFields.Microbiology.AmpC ?? ""))
                                            {
                                                ifHaveIsolateCriteria = true;
                                                ifHaveQualityControl = true;
                                                isolateCriteriaCount++;
                                                // The first character of the value is dropped before
                                                // it is stored.
                                                theAntibioticInput = Strings.Mid(theAntibioticInput, 2);
                                                for (int fieldIndex = 1, fieldCount = Information.UBound(Globals.s_labDataFields, 1); fieldIndex <= fieldCount; fieldIndex++)
                                                {
                                                    // The field name must equal the upper-cased
                                                    // parameter. The first match gets a criterion whose
                                                    // single value is bounded by tabs.
                                                    if ((Globals.s_labDataFields[fieldIndex].dbName ?? "") == (theAntibioticParameter.NullSafeUpperInvariant() ?? ""))
                                                    {
                                                        Array.Resize(ref theExpertRule2.Criteria, Information.UBound(theExpertRule2.Criteria, 1) + 1 + 1);
                                                        ref Criteria criteria = ref theExpertRule2.Criteria[Information.UBound(theExpertRule2.Criteria, 1)];
                                                        criteria.VariableFieldNumber = fieldIndex;
                                                        // theExcludeIsolate is set only in the text path, so
                                                        // it is always false here.
                                                        criteria.ExcludeIsolate = theExcludeIsolate;
                                                        criteria.TextValues = "\t" + theAntibioticInput + "\t";
                                                        criteria.DisplayText = theAntibioticInput;
                                                        criteria.DisplayTextEnglish = criteria.DisplayText;
                                                        break;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                ifHaveAntibioticCriteria = true;
                                                // A comma in the value marks it as a list of values
                                                // for CheckExpertRuleAntibioticCriteria.
                                                bool ifHaveValueList = theAntibioticInput.Contains(",");
                                                // Antibiotic variables; must have drug criteria defined
                                                if (ifNewCriteriaSet)
                                                {
                                                    Array.Resize(ref theExpertRule2.DrugCriteriaSets, Information.UBound(theExpertRule2.DrugCriteriaSets, 1) + 1 + 1);
                                                    Array.Resize(ref theExpertRule2.DrugCriteriaSets[Information.UBound(theExpertRule2.DrugCriteriaSets, 1)].DrugCriteria, 1);
                                                    Array.Resize(ref theExpertRule2.DrugCriteriaSets[Information.UBound(theExpertRule2.DrugCriteriaSets, 1)].DrugCriteriaAbridged, 1);
                                                    ifNewCriteriaSet = false;
                                                }
                                                CheckExpertRuleAntibioticCriteria(ref theExpertRule2, ref theAntibioticParameter, ref theAntibioticInput, ref antibioticCriteriaCount, ifHaveValueList);
                                            }
                                        }
                                    }

                                    // check the other results
                                    if (!string.IsNullOrEmpty(theOtherResults))
                                    {
                                        // Other results are split on ' AND ', and their count
                                        // replaces the isolate criteria count, including any
                                        // already counted from marker parameters above.
                                        ifHaveIsolateCriteria = true;
                                        parseCount = 0;
                                        Misc.ParseDelimitedLine(theOtherResults, " AND ", true, ref parseCount, ref theOtherCriteria, 0, true);
                                        isolateCriteriaCount = Information.UBound(theOtherCriteria, 1);
                                        ifHaveOrOperator = false;

                                        // Parts are parsed into criteria only when the text holds
                                        // an '=' somewhere. Each part is then split on '=' into a
                                        // field name and a comma list of values.
                                        if (Strings.InStr(theOtherResults, "=", CompareMethod.Binary) > 0)
                                        {
                                            ifHaveOrOperator = true;
                                            for (i = 1, j = Information.UBound(theOtherCriteria, 1); i <= j; i++)
                                            {
                                                parseCount = 0;
                                                Misc.ParseDelimitedLine(theOtherCriteria[i], "=", true, ref parseCount, ref theOtherValueParts, 0, true);
                                                for (k = 1, l = Information.UBound(Globals.s_labDataFields, 1); k <= l; k++)
                                                {
                                                    // Field names are compared case-insensitively, and
                                                    // every matching field gets a criterion because the
                                                    // loop does not stop at the first. Values become
                                                    // tab-bounded: 'F=a,b' gives TextValues of a tab, a,
                                                    // a tab, b and a tab, with DisplayText 'a,b'.
                                                    if ((Globals.s_labDataFields[k].dbName.NullSafeUpperInvariant() ?? "") == (theOtherValueParts[1].NullSafeUpperInvariant() ?? ""))
                                                    {
                                                        Array.Resize(ref theExpertRule2.Criteria, Information.UBound(theExpertRule2.Criteria, 1) + 1 + 1);
                                                        theExpertRule2.Criteria[Information.UBound(theExpertRule2.Criteria, 1)].VariableFieldNumber = k;
                                                        var strWC2 = string.Join("\t", theOtherValueParts[2].Split(','));
                                                        theExpertRule2.Criteria[Information.UBound(theExpertRule2.Criteria, 1)].TextValues = "\t" + strWC2 + "\t";
                                                        theExpertRule2.Criteria[Information.UBound(theExpertRule2.Criteria, 1)].DisplayText = theOtherValueParts[2];
                                                        theExpertRule2.Criteria[Information.UBound(theExpertRule2.Criteria, 1)].DisplayTextEnglish = theExpertRule2.Criteria[Information.UBound(theExpertRule2.Criteria, 1)].DisplayText;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    // Each parsed row is saved as soon as it is built, with the
                                    // counts and flags gathered for it above.
                                    CheckAndSaveExpertRule(thePanelType, theExpertRule2, ifHaveOrOperator, ifHaveQualityControl, antibioticCriteriaCount, isolateCriteriaCount, ref theTestRule, ifHaveAntibioticCriteria, ifHaveIsolateCriteria, ref TheExpertRules, TheExpertRuleType, TheFileType);
                                }
                            }
                        }
                    }
                }

                // Runs for every read, including when the file was missing or no rule matched.
                TranslateExpertRules(ref TheExpertRules);

                // Check current "changed antibiotic interpretation" rules
                // and then change the expert rule array accordingly. The
                // array that has been read in from the text file is used 
                // as a basis for what antibiotics and what rules the 
                // user has saved. The default for each rule is defined,
                // and the rules defined in the expert rules text file are
                // used to change these defaults.
                if (TheExpertRuleType == "MODIFY ANTIBIOTIC INTERPRETATIONS")
                {
                    // Receives the flags after any INTERPRETATION RULE lines have switched them
                    // from their defaults.
                    DefineAbxInterpretationRules(ref TheExpertRules, ref ifExpertRuleAntibiotic);
                }
            }
        }
    }
}
