/*
 * Builds the printed clinical microbiology report for one record. It finds the organism and
 * specimen type to pick a drug panel, prints the top section and the configured result fields, and
 * inserts the antibiotic table where the organism field appears. It then prints optional
 * expert-rule alert messages and a footer. Drug results come from the on-screen text boxes, or,
 * when not printing from screen, from the current IDataReader row, where raw and expert
 * interpretations are recomputed. Selective reporting chooses which drugs reach the table from the
 * panel category of each drug, a count of non-susceptible first-line drugs and expert reporting
 * rules. The panel number, drug arrays and the applicable-rules array pass between the methods by
 * ref, so later steps see what earlier steps changed.
 */
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using TorroTec;
using static CALNEVIO.modReports;

namespace CALNEVIO
{
    internal static partial class modReports
    {
        /// <summary>
        /// A const in a partial class is visible to every part of modReports, not only this file.
        /// </summary>
        private const string ModuleName = "modReports";
        // s_printStatus, s_screenStatus, s_exportStatus and s_studyName are declared in modReports.LineListingFields.cs
        
        public const int ShowAllPrecision = -1;
        public const int PercentagePrecision = 1;
        public const int RatioPrecision = 2;
        public const int FiveDecimalPrecision = 5;

        /// <summary>
        /// Decides, for each drug index from 1 to UBound(TheDrugs), whether the drug appears in the
        /// report, and hands the result back through IfIncludeAntibioticInReport. It runs three
        /// passes: the panel category of each drug, then the first-line resistance threshold, then
        /// the expert reporting rules. Each pass may overwrite the one before, so the expert rules
        /// have the last word. Globals.s_expertRulesAbxPanels is indexed by TheCurrentPanelNumber
        /// even when TheDrugPanelsSelective has no row for it, so it needs an entry there.
        /// TheCurrentDrugs must be at least as long as TheDrugs.
        /// </summary>
        public static void GetSelectiveAntibioticsForReportFromDataReader(ref ExpertRule[] TheExpertRules, ref bool[] IfIncludeAntibioticInReport, ref bool IfPrintFromScreen, ref DataField[] TheDataFields, ref DataFieldOtherInfo[] TheDataFieldsOtherInfo, IDataReader reader, Dictionary<string, object> recordValues, 
                                                                  ref Organism TheOrganism, ref Drug[] TheDrugs, ref CurrentDrug[] TheCurrentDrugs, ref int TheCurrentPanelNumber, ref int[,] TheDrugPanelsSelective)
        {
            int x, y, zz;
            bool[] IfReportAntibiotic;
            ExpertRule TheRule;
            int NumberFirstLineResistant;
            bool[] DummyRulesPromote;
            // Receives the indices of the applicable reporting rules from
            // GetApplicableExpertRules. The loops below read it from index 1, so an array of
            // length one means no rule applies and the expert pass changes nothing.
            int[] TheApplicableExpertRulesSelective = new int[1];

            DummyRulesPromote = new bool[1];
            TheRule = new ExpertRule();
            TheRule.Initialize();

            string ExpertRuleType = "DATA ENTRY";
            bool dummyNeedDrugInterpretation = false;
            // Uses the "DATA ENTRY" rule type with the reporting rules passed in. The reader and
            // recordValues are passed through unchanged, so the rule selection sees the same
            // record this method is deciding for.
            modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref ExpertRuleType, ref TheExpertRules, ref TheApplicableExpertRulesSelective, ref TheRule, ref IfPrintFromScreen, ref TheDataFields, ref TheDataFieldsOtherInfo, reader, recordValues,
                                                                     TheOrganism, ref TheCurrentPanelNumber, ref TheDrugs, ref TheCurrentDrugs, ref dummyNeedDrugInterpretation, ref DummyRulesPromote);

            // Sized one past the upper bound so that index zz matches the drug index. Slot 0 is
            // never set and stays false.
            IfReportAntibiotic = new bool[Information.UBound(TheDrugs, 1) + 1];

            // NumberFirstLineResistant is the number of drugs in the first part of the panel that are non-susceptible (R or I or NS)
            NumberFirstLineResistant = 0;

            // First pass. Category 0 drugs are always reported and counted toward first-line
            // resistance. Category 1 drugs are reported only when the panel allows it and the drug
            // itself is non-susceptible. Category 2 drugs are never reported. The raw
            // interpretation is checked first, and the expert one only when the raw one is not
            // non-susceptible, so each drug adds at most one to the count.
            for (zz = 1; zz <= Information.UBound(TheDrugs, 1); zz++)
            {
                // When the panel table has no row for the current panel, every drug is treated
                // like category 0: it is reported and counted as first line.
                if (TheDrugPanelsSelective.GetLength(0) > TheCurrentPanelNumber)
                {
                    // A category value other than 0, 1 or 2 matches no case and leaves the drug at
                    // its default false.
                    switch (TheDrugPanelsSelective[TheCurrentPanelNumber, zz])
                    {
                        case 0:
                            {
                                // Always: NORMAL

                                IfReportAntibiotic[zz] = true;

                                string RawInterpretation;
                                string TheInterpretationExpert;

                                RawInterpretation = TheCurrentDrugs[zz].TestInterpretationRaw ?? "";
                                // The comparisons are exact and case-sensitive: "NS?" counts as
                                // non-susceptible, while "R?", "S" or a lower-case "r" do not.
                                if (RawInterpretation == "R" || RawInterpretation == "I" || RawInterpretation == "NS" || RawInterpretation == "NS?")
                                {
                                    NumberFirstLineResistant++;
                                }
                                else
                                {
                                    TheInterpretationExpert = TheCurrentDrugs[zz].TestInterpretationExpert ?? "";
                                    if (TheInterpretationExpert == "R" || TheInterpretationExpert == "I" || TheInterpretationExpert == "NS" || TheInterpretationExpert == "NS?")
                                    {
                                        NumberFirstLineResistant++;
                                    }
                                }

                                break;
                            }

                        case 1:
                            {
                                // Promote second line antibiotic if it is resistant or non-susceptible

                                if (Globals.s_expertRulesAbxPanels[TheCurrentPanelNumber].PrintSecondLineIfResistant)
                                {
                                    {
                                        // The raw interpretation decides first. The expert
                                        // interpretation is consulted only when the raw one is not
                                        // R, I, NS or NS?, so either source alone is enough to
                                        // promote the drug.
                                        string RawInterpretation = TheCurrentDrugs[zz].TestInterpretationRaw ?? "";
                                        if (RawInterpretation == "R" || RawInterpretation == "I" || RawInterpretation == "NS" || RawInterpretation == "NS?")
                                        {
                                            IfReportAntibiotic[zz] = true;
                                        }
                                        else
                                        {
                                            string ExpertInterpretation = TheCurrentDrugs[zz].TestInterpretationExpert ?? "";
                                            if (ExpertInterpretation == "R" || ExpertInterpretation == "I" || ExpertInterpretation == "NS" || ExpertInterpretation == "NS?")
                                            {
                                                IfReportAntibiotic[zz] = true;
                                            }
                                            else
                                            {
                                                IfReportAntibiotic[zz] = false;
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    // With PrintSecondLineIfResistant off, second-line drugs start
                                    // hidden. Only the threshold pass or an expert rule below can
                                    // switch them on.
                                    IfReportAntibiotic[zz] = false;
                                }
                                break;
                            }

                        case 2:
                            {
                                // Never: RESERVE 

                                IfReportAntibiotic[zz] = false;
                                break;
                            }
                    }
                }
                else
                {
                    IfReportAntibiotic[zz] = true;

                    // Count First Line resistant counting drugs in current database
                    string RawInterpretation = TheCurrentDrugs[zz].TestInterpretationRaw ?? "";
                    if (RawInterpretation == "R" || RawInterpretation == "I" || RawInterpretation == "NS" || RawInterpretation == "NS?")
                    {
                        NumberFirstLineResistant++;
                    }
                    else
                    {
                        string ExpertInterpretation = TheCurrentDrugs[zz].TestInterpretationExpert ?? "";
                        if (ExpertInterpretation == "R" || ExpertInterpretation == "I" || ExpertInterpretation == "NS" || ExpertInterpretation == "NS?")
                        {
                            NumberFirstLineResistant++;
                        }
                    }
                }
            }

            // Check if ALL Second Line should be displayed
            if (Globals.s_expertRulesAbxPanels[TheCurrentPanelNumber].PrintSecondLineIfFirstLineResistant)
            {
                // If the number of resistant (including NS) in first line is bigger than a certain number
                // then show all the second line, independently of the resistance to antibiotics in the second line
                // There is also the check "PrintSecondLineIfResistant" that is only meant to do so if there is resistance in the same category within the panel

                if (NumberFirstLineResistant >= Globals.s_expertRulesAbxPanels[TheCurrentPanelNumber].NumberOfFirstLineResistant)
                {
                    for (zz = 1; zz <= Information.UBound(TheDrugs, 1); zz++)
                    {
                        if (TheDrugPanelsSelective.GetLength(0) > TheCurrentPanelNumber)
                        {
                            // Only category 1 drugs are switched on here; category 2 drugs stay
                            // off.
                            if (TheDrugPanelsSelective[TheCurrentPanelNumber, zz] == 1)
                            {
                                IfReportAntibiotic[zz] = true;
                            }
                        }
                        else
                        {
                            // Without a panel row every drug was already on in the first pass, so
                            // this only keeps it on.
                            IfReportAntibiotic[zz] = true;
                        }
                    }
                }
            }

            // Apply expert rule based antibiotic reporting
            for (zz = 1; zz <= Information.UBound(TheDrugs, 1); zz++)
            {
                {
                    // Expert-rule pass. For each drug, every applicable rule whose
                    // AbxSelectiveReporting list contains the drug index forces the drug on, or
                    // off when the rule's AbxSelectiveReportingExclude flag is set. Drugs that no
                    // rule names keep the value from the passes above.
                    int loopTo = Information.UBound(TheApplicableExpertRulesSelective, 1);
                    for (x = 1; x <= loopTo; x++)
                    {
                        // The rule is reached through the index stored in
                        // TheApplicableExpertRulesSelective. Both the rule-index list and the
                        // AbxSelectiveReporting drug list are read from index 1.
                        ref ExpertRule argTheRule = ref TheExpertRules[TheApplicableExpertRulesSelective[x]];
                        int loopTo1 = Information.UBound(argTheRule.AbxSelectiveReporting, 1);
                        for (y = 1; y <= loopTo1; y++)
                        {
                            if (argTheRule.AbxSelectiveReporting[y] == zz)
                            {
                                if (!argTheRule.AbxSelectiveReportingExclude)
                                {
                                    IfReportAntibiotic[zz] = true;
                                    // This break only leaves the inner drug-list loop, so the next
                                    // applicable rule can still overwrite the value. When several
                                    // rules name the same drug, the last one in
                                    // TheApplicableExpertRulesSelective wins. For example, if rule
                                    // A includes drug 5 and rule B, listed after it, excludes drug
                                    // 5, the drug ends up false.
                                    break;
                                }
                                else
                                {
                                    IfReportAntibiotic[zz] = false;
                                    break;
                                }
                            }
                        }
                    }
                }
            }

            // ToArray gives the caller a new array of the same length, replacing its reference,
            // instead of writing into the array it passed in.
            IfIncludeAntibioticInReport = IfReportAntibiotic.ToArray();
        }

        /// <summary>
        /// Returns true and fills TheFoundFont when a printer or screen font matches
        /// TheRequestedFont. The size, charset and style flags are copied from the request, and
        /// only the name comes from the match. An empty or null requested name returns false at
        /// once and leaves TheFoundFont untouched.
        /// </summary>
        public static bool LookForPrinterOrScreenFont(ref string ThePrinterOrScreen, ref FontInfo TheRequestedFont, ref FontInfo TheFoundFont, ref bool CancelPrinter)
        {
            int z = 0;
            string PrinterOrScreenString;
            bool LookForPrinterOrScreenFontRet;

            if (string.IsNullOrEmpty(TheRequestedFont.TheFontName))
            {
                LookForPrinterOrScreenFontRet = false;
                return LookForPrinterOrScreenFontRet;
            }

            LookForPrinterOrScreenFontRet = false;
            PrinterOrScreenString = string.Empty;

            if (z > 0)
            {
                int x = 0;

                {
                    int loopTo = z - 1;

                    // Look for fonts in printers and preview dialog boxes (c = "")
                    for (x = 0; x <= loopTo; x++)
                    {
                        // When CancelPrinter is set, the search stops before the next candidate is
                        // tested.
                        if (CancelPrinter)
                        {
                            break;
                        }

                        bool FoundFont = false;
                        string switchValue = TheRequestedFont.TheFontName ?? "";

                        // Names are compared after NullSafeUpperInvariant. "LINEPRINTER" accepts
                        // three spellings: joined, with an underscore, or with a space. "COURIER"
                        // rejects candidates that also contain "INTERNATIONAL". "GOTHIC-NOT@"
                        // matches without any check. Any other name matches when it appears
                        // anywhere inside the candidate string.
                        switch (switchValue)
                        {
                            case "LINEPRINTER":
                                {
                                    if (Strings.InStr(PrinterOrScreenString.NullSafeUpperInvariant(), @"LINEPRINTER", Microsoft.VisualBasic.CompareMethod.Binary) != 0 | Strings.InStr(PrinterOrScreenString.NullSafeUpperInvariant(), @"LINE_PRINTER", Microsoft.VisualBasic.CompareMethod.Binary) != 0 | Strings.InStr(PrinterOrScreenString.NullSafeUpperInvariant(), @"LINE PRINTER", Microsoft.VisualBasic.CompareMethod.Binary) != 0)
                                    {
                                        LookForPrinterOrScreenFontRet = true;
                                        FoundFont = true;
                                    }

                                    break;
                                }

                            case "COURIER":
                                {
                                    if (Strings.InStr(PrinterOrScreenString.NullSafeUpperInvariant(), @"COURIER", Microsoft.VisualBasic.CompareMethod.Binary) != 0 && Strings.InStr(PrinterOrScreenString.NullSafeUpperInvariant(), @"INTERNATIONAL", Microsoft.VisualBasic.CompareMethod.Binary) == 0)
                                    {
                                        LookForPrinterOrScreenFontRet = true;
                                        FoundFont = true;
                                    }

                                    break;
                                }

                            case "GOTHIC-NOT@": // regular Gothic
                                {
                                    LookForPrinterOrScreenFontRet = true;
                                    FoundFont = true;
                                    break;
                                }

                            default:
                                {
                                    if (Strings.InStr(PrinterOrScreenString.NullSafeUpperInvariant(), TheRequestedFont.TheFontName.NullSafeUpperInvariant(), Microsoft.VisualBasic.CompareMethod.Binary) != 0)
                                    {
                                        LookForPrinterOrScreenFontRet = true;
                                        FoundFont = true;
                                    }

                                    break;
                                }
                        }

                        // The first match ends the search, so an earlier candidate wins over a
                        // later one that would also match.
                        if (FoundFont)
                        {
                            break;
                        }
                    }
                }
            }

            if (LookForPrinterOrScreenFontRet)
            {
                // The stored name is the matched candidate string, not the requested name. A
                // request for "COURIER" therefore returns the full candidate text that contained
                // it.
                TheFoundFont.TheFontName = PrinterOrScreenString;
                TheFoundFont.TheFontSize = TheRequestedFont.TheFontSize;
                TheFoundFont.TheFontCharSet = TheRequestedFont.TheFontCharSet;
                TheFoundFont.TheFontBold = TheRequestedFont.TheFontBold;
                TheFoundFont.TheFontItalic = TheRequestedFont.TheFontItalic;
                TheFoundFont.TheFontUnderline = TheRequestedFont.TheFontUnderline;
            }

            return LookForPrinterOrScreenFontRet;
        }

        /// <summary>
        /// Prints one clinical report for the current record. It first resolves the drug panel from
        /// the organism and specimen type of the record. It then prints the top section, the result
        /// section with the antibiotic table and alerts, and, when ReportFooterInclude is set, the
        /// footer. The three calls run in the order their sections appear on the page.
        /// </summary>
        public static void PrintClinicalReportFromReader(ref ClinicalReportFormat TheClinicalReportFormat, ref bool ThePrintFromScreen, IDataReader reader, ref DataField[] TheClinicalReportFields, ref DataFieldOtherInfo[] TheClinicalReportFieldsOtherInfo, 
                                                         ref Drug[] TheClinicalReportDrugs, ref CurrentDrug[] TheClinicalReportCurrentDrugs, ref SpecialBreakpoint[] TheClinicalReportSpeciesBreakpoints, ref CurrentDrug[] TheClinicalReportAdditionalBreakpoints, ref string[] TheTextBoxContents, ref DataEntryForm.TextBoxList textBoxes, 
                                                         ref int TheFirstAntibioticTextBoxNumber, ref ExpertRule[] TheExpertRulesAlerts, ref ExpertRule[] TheExpertRulesAbxReporting, ref ExpertRule[] TheExpertRulesAbxInterpretation, ref int[,] TheDrugPanelsSelective, ref int TheCurrentPanelNumber, 
                                                         PrintDataContainer printerData)
        {
            string StudyNumberString = string.Empty;
            Organism TheOrganism;
            TheOrganism = new Organism();
            TheOrganism.Initialize();
            string SpecimenNumericCode = string.Empty;
            int FoundFields = 0;

            // Get the Organism code and the specimen type
            {
                // The scan stops as soon as both the organism and the numeric specimen type have
                // been read. If either field is missing from the list, TheCurrentPanelNumber keeps
                // the value the caller passed in.
                for (int iField = 1, loopTo1 = TheClinicalReportFields.Length - 1; iField <= loopTo1; iField++)
                {
                    ref DataField argDataField1 = ref TheClinicalReportFields[iField];
                    string switchValue = argDataField1.dbName ?? "";
                    if (switchValue == (CommonFields.Microbiology.Organism ?? ""))
                    {
                        FoundFields++;
                        // The reader column is looked up by the field's dbName, so the reader must
                        // expose a column of that name. The value is trimmed before use.
                        TheOrganism.Code = DatabaseHelper.NullSafeString(reader[argDataField1.dbName]).Trim();
                    }
                    else if (switchValue == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""))
                    {
                        FoundFields++;
                        SpecimenNumericCode = DatabaseHelper.NullSafeString(reader[argDataField1.dbName]).Trim();
                    }

                    if (FoundFields == 2)
                    {
                        // GetPanel runs only when the organism code matches an entry in
                        // s_allOrganismsTable. An unknown code leaves the panel number unchanged.
                        if (CodeLookup.MatchOrganism(ref TheOrganism, Globals.s_allOrganismsTable))
                        {
                            modDatabaseTools.GetPanel(ref TheCurrentPanelNumber, ref TheOrganism, ref SpecimenNumericCode);
                        }

                        break;
                    }
                }
            }

            ExpertRule dummyRule;
            dummyRule = new ExpertRule();
            dummyRule.Initialize();

            ExpertRule dummyEmptyRule;
            dummyEmptyRule = new ExpertRule();
            dummyEmptyRule.Initialize();

            {
                ExpertRule argEmr = dummyEmptyRule;
                argEmr.Initialize();
            }

            // The default is written back through the ref parameter, so the caller's format keeps
            // 2 after this call.
            if (TheClinicalReportFormat.NumberOfReportsPerPage == 0)
            {
                TheClinicalReportFormat.NumberOfReportsPerPage = 2;       // two copies is a default
            }

            PrintTopOfReportFromDataReader(TheClinicalReportFormat, printerData, TheFirstAntibioticTextBoxNumber, TheClinicalReportDrugs, TheTextBoxContents, reader, TheClinicalReportFields, textBoxes, ThePrintFromScreen, StudyNumberString, TheOrganism, TheClinicalReportCurrentDrugs, TheClinicalReportSpeciesBreakpoints, TheClinicalReportAdditionalBreakpoints);
            // The bottom section receives the organism resolved above. When it reaches the
            // organism field, it rebuilds the organism from that field before printing the
            // antibiotic table.
            PrintBottomOfReportFromDataReader(printerData, TheClinicalReportFormat, ThePrintFromScreen, textBoxes, TheFirstAntibioticTextBoxNumber, TheClinicalReportDrugs, TheTextBoxContents, reader, TheClinicalReportFields, TheOrganism, TheClinicalReportCurrentDrugs, TheClinicalReportSpeciesBreakpoints, TheClinicalReportAdditionalBreakpoints, TheExpertRulesAlerts, TheCurrentPanelNumber, TheExpertRulesAbxInterpretation, TheExpertRulesAbxReporting, TheClinicalReportFieldsOtherInfo, TheDrugPanelsSelective);
            if (TheClinicalReportFormat.ReportFooterInclude)
            {
                // Print address,...
                ClinicalReportPrintNewFooter(printerData, TheClinicalReportFormat);
            }
        }

        /// <summary>
        /// Prints the drug table two results per line, left and right column. When not printing
        /// from screen, results come from the reader. Penicillin for spn and oxacillin for sau,
        /// sep, scn and sap get special handling. printAntibiotic marks the drugs to print.
        /// </summary>
        private static void PrintAntibioticResultsFromDataReader(PrintDataContainer printerData, bool ifSelectiveAntibioticReporting, bool thePrintFromScreen, Drug[] theClinicalReportDrugs, ref int[] applicableExpertRules, ExpertRule[] theExpertRulesAlerts, ExpertRule[] theExpertRulesAbxInterpretation, ExpertRule[] theExpertRulesAbxReporting, DataField[] theClinicalReportFields, DataFieldOtherInfo[] theClinicalReportFieldsOtherInfo, CurrentDrug[] theClinicalReportCurrentDrugs, IDataReader reader, Organism organism, int theCurrentPanelNumber, int[,] theDrugPanelsSelective)
        {
            // Index variables and per-table state. MICString is reassigned for every measurement
            // it prints, so no value carries over from one drug to the next.
            int drugNumber;
            int ResultCount;
            int x;
            string MICString = string.Empty;
            // Matches exactly one digit, such as "8", but not "16" or "0.5". A result that matches
            // gets a leading space below, so single digits line up with two-digit values.
            Regex onlyNumbers = new Regex(@"^\d$", RegexOptions.Compiled);
            int[] TheApplicableExpertRulesInterpretation = Array.Empty<int>();

            // Printing
            float ImaginaryPageSize;
            float printColumn;
            float printColumn2;
            float printColumn3;
            float printColumnFinalPCategory;

            // Penicillin and Oxacillin
            bool isPeniciFound_CLSI;
            bool isPeniciFound_EUCAST;
            bool isOxacFound_CLSI;
            bool isOxacFound_EUCAST;

            // Interpretative categories where this separation must be made
            HashSet<string> interpretationCategoryPosSep;
            ExpertRule TheRule;
            TheRule = new ExpertRule();
            TheRule.Initialize();
            ExpertRule dummy_Rule;
            dummy_Rule = new ExpertRule();
            dummy_Rule.Initialize();
            bool[] IfIncludeAntibioticInReport = Array.Empty<bool>();

            // One flag per drug index, with slot 0 unused. Every drug starts printable, and only
            // selective reporting below can turn one off.
            bool[] printAntibiotic = new bool[Information.UBound(theClinicalReportDrugs, 1) + 1];

            // By default, don't exclude any drug from being printed in the report
            {
                int loopTo = Information.UBound(theClinicalReportDrugs, 1);
                for (x = 1; x <= loopTo; x++)
                {
                    printAntibiotic[x] = true;
                }
            }

            if (Globals.s_ifUseExpertRulesDataEntry) // Check if Expert Rules should be applied at all; maybe they are disabled!
            {
                // applicableExpertRules belongs to the caller and is replaced here. Afterwards the
                // caller's array holds the applicable alert rules when expert rules are on, or is
                // left as it was when they are off.
                applicableExpertRules = new int[1];

                string ExpertRuleType;
                TheApplicableExpertRulesInterpretation = new int[1];
                ExpertRuleType = "DATA ENTRY";

                bool dummy_bool = true;
                bool dummyNeedDrugInterpretation = false;
                modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref ExpertRuleType, ref theExpertRulesAlerts, ref applicableExpertRules, ref dummy_Rule, ref dummy_bool, ref theClinicalReportFields, ref theClinicalReportFieldsOtherInfo, reader, null, organism, ref theCurrentPanelNumber, ref theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, ref dummyNeedDrugInterpretation, ref IfIncludeAntibioticInReport);

                ExpertRuleType = "DATA ENTRY";

                dummy_bool = true;
                dummyNeedDrugInterpretation = false;
                // The interpretation rules found here feed GetExpertInterpretation below. With
                // expert rules off this list stays empty and no expert interpretation is
                // recomputed.
                modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref ExpertRuleType, ref theExpertRulesAbxInterpretation, ref TheApplicableExpertRulesInterpretation, ref TheRule, ref dummy_bool, ref theClinicalReportFields, ref theClinicalReportFieldsOtherInfo, reader, null, organism, ref theCurrentPanelNumber, ref theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, ref dummyNeedDrugInterpretation, ref IfIncludeAntibioticInReport);
            }

            // When printing from the database, each drug's result string is read from the column
            // named by DrugCodeComplete. It is converted to a value according to TestMethod and
            // interpreted against the drug's low and high breakpoints, and the presence of an SDD
            // range is passed as a flag. When printing from screen, the values already in
            // theClinicalReportCurrentDrugs are used as they are.
            if (!thePrintFromScreen)
            {
                // Take antibiotic results (test results and interpretations from database)
                {
                    int loopTo1 = Information.UBound(theClinicalReportDrugs, 1);
                    for (drugNumber = 1; drugNumber <= loopTo1; drugNumber++)
                    {
                        ref CurrentDrug arg_TheDrug = ref theClinicalReportCurrentDrugs[drugNumber];
                        arg_TheDrug.TestResultString = DatabaseHelper.NullSafeString(reader[theClinicalReportDrugs[drugNumber].DrugCodeComplete]);
                        arg_TheDrug.TestResultValue = modAnalysisRoutines.GetDrugResultValue(ref arg_TheDrug.TestResultString, theClinicalReportDrugs[drugNumber].TestMethod);
                        arg_TheDrug.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref arg_TheDrug.TestResultValue, ref arg_TheDrug.TestResultString, theClinicalReportDrugs[drugNumber].TestMethod, ref arg_TheDrug.LowBreakPoint, ref arg_TheDrug.HighBreakPoint, arg_TheDrug.BreakpointType, !string.IsNullOrEmpty(arg_TheDrug.SDD_Range));

                        if (Globals.s_ifUseExpertRulesDataEntry)
                        {
                            // Recomputed only when expert rules are on. Otherwise
                            // TestInterpretationExpert keeps its earlier value, and the printing
                            // below uses the raw interpretation instead.
                            arg_TheDrug.TestInterpretationExpert = modAnalysisRoutines.ExpertRules.GetExpertInterpretation(theExpertRulesAbxInterpretation, TheApplicableExpertRulesInterpretation, theClinicalReportDrugs, theClinicalReportCurrentDrugs, drugNumber);
                        }
                    }
                }
            }

            // Selective reporting needs both flags set. It replaces printAntibiotic with its own
            // array, so drugs it leaves false are skipped below.
            if (Globals.s_ifUseExpertRulesDataEntry & ifSelectiveAntibioticReporting)
            {
                GetSelectiveAntibioticsForReportFromDataReader(ref theExpertRulesAbxReporting, ref printAntibiotic, ref thePrintFromScreen, ref theClinicalReportFields, ref theClinicalReportFieldsOtherInfo, reader, null, ref organism, ref theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, ref theCurrentPanelNumber, ref theDrugPanelsSelective);
            }

            ResultCount = 0;

            // Two categories of antibiotics only: 3 columns in the middle of the page
            ImaginaryPageSize = printerData.PageSize.Width - printerData.LeftMargin - printerData.RightMargin;
            printColumn = ImaginaryPageSize * 0.33f;
            printColumn2 = ImaginaryPageSize * 0.03f;
            printColumn3 = ImaginaryPageSize * 0.13f;
            printColumnFinalPCategory = ImaginaryPageSize * 0.49f;

            isPeniciFound_CLSI = false;
            isPeniciFound_EUCAST = false;

            isOxacFound_CLSI = false;
            isOxacFound_EUCAST = false;

            // Organism codes for which oxacillin gets the same special handling as penicillin for
            // "spn". This set ignores case, while the "spn" comparisons below are case-sensitive.
            interpretationCategoryPosSep = new HashSet<string>(new[] { "sau", "sep", "scn", "sap" }, StringComparer.InvariantCultureIgnoreCase);

            {
                int loopTo2 = Information.UBound(theClinicalReportDrugs, 1);
                for (drugNumber = 1; drugNumber <= loopTo2; drugNumber++)
                {
                    // Drugs excluded by selective reporting are skipped entirely, including the
                    // penicillin and oxacillin bookkeeping below.
                    if (printAntibiotic[drugNumber])
                    {
                        string TheResult;
                        string TheInterpretation;

                        ref CurrentDrug arg_TheDrug = ref theClinicalReportCurrentDrugs[drugNumber];

                        // Steptococcus pneumoniae, penicillin report: EUCAST and R+S+I in academic institution.

                        // "Penicillin":
                        if (organism.Code == "spn" && theClinicalReportDrugs[drugNumber].DrugCode == "PEN")
                        {
                            // A penicillin entry with TestMethod 0 is skipped: it is not printed
                            // and does not count as found.
                            if (theClinicalReportDrugs[drugNumber].TestMethod == 0)
                            {
                                continue;
                            }
                            else if (Globals.s_ifUseExpertRulesDataEntry
                                     & !string.IsNullOrEmpty(arg_TheDrug.TestInterpretationExpert)
                                     || !Globals.s_ifUseExpertRulesDataEntry
                                     & !string.IsNullOrEmpty(arg_TheDrug.TestInterpretationRaw))
                            {
                                // Penicillin counts as found for its guideline only when the
                                // interpretation that will be printed is non-empty: the expert one
                                // when rules are on, the raw one otherwise. A guideline other than
                                // CLSI or EUCAST marks nothing. An entry can count as found even
                                // when its result string is blank and it is therefore not printed.
                                if (theClinicalReportDrugs[drugNumber].DrugGuideline == "CLSI")
                                {
                                    isPeniciFound_CLSI = true;
                                }
                                else if (theClinicalReportDrugs[drugNumber].DrugGuideline == "EUCAST")
                                {
                                    isPeniciFound_EUCAST = true;
                                }
                            }
                        }

                        // (non, non, E) x ("Oxacillin")
                        else if (interpretationCategoryPosSep.Contains(organism.Code) & theClinicalReportDrugs[drugNumber].DrugCode == "OXA")
                        {
                            // Oxacillin follows the same rule as penicillin, for the organism
                            // codes in interpretationCategoryPosSep.
                            if (theClinicalReportDrugs[drugNumber].TestMethod == 0)
                            {
                                continue;
                            }
                            else
                            {
                                if (Globals.s_ifUseExpertRulesDataEntry
                                    && !string.IsNullOrEmpty(arg_TheDrug.TestInterpretationExpert)
                                    || !Globals.s_ifUseExpertRulesDataEntry
                                    && !string.IsNullOrEmpty(arg_TheDrug.TestInterpretationRaw))
                                {
                                    if (theClinicalReportDrugs[drugNumber].DrugGuideline == "CLSI")
                                    {
                                        isOxacFound_CLSI = true;
                                    }
                                    else if (theClinicalReportDrugs[drugNumber].DrugGuideline == "EUCAST")
                                    {
                                        isOxacFound_EUCAST = true;
                                    }
                                }
                            }
                        }

                        // The interpretation printed is the expert one when expert rules are on,
                        // and the raw one otherwise.
                        TheResult = arg_TheDrug.TestResultString;
                        if (!Globals.s_ifUseExpertRulesDataEntry)
                        {
                            TheInterpretation = arg_TheDrug.TestInterpretationRaw;
                        }
                        else
                        {
                            TheInterpretation = arg_TheDrug.TestInterpretationExpert;
                        }

                        // This result is only printed if there is a value in the database
                        if (!string.IsNullOrWhiteSpace(TheResult))
                        {
                            // Results are printed two per line. An even ResultCount opens a new
                            // line and fills the left column, and an odd count fills the right
                            // column. For example, counts 0, 1 and 2 give line one left, line one
                            // right, then line two left.
                            if (ResultCount % 2 == 0)
                            {
                                printerData.NewLine();
                            }

                            // The offsets 1, 34 and 37 place the name, the interpretation and the
                            // measurement within one result's column. ResultCount is passed so
                            // that the same offsets serve both columns. The last argument is the
                            // width allowed for the text.
                            float percentage = PrintDataContainer.TwoColumnPagePercentage(1f, ResultCount);
                            printerData.AddStringAtPercentPageWidth(theClinicalReportDrugs[drugNumber].DrugName, percentage, null, printColumn);

                            percentage = PrintDataContainer.TwoColumnPagePercentage(34f, ResultCount);
                            printerData.AddStringAtPercentPageWidth(TheInterpretation, percentage, null, printColumn2);

                            // Add MIC or zone measurements (include mm or mcg/ml after number)
                            if (Globals.s_clinicalReportFormat.MeasurementsAndInterpretations)
                            {
                                string TheMICstring = TheResult.Trim();
                                // Results that are already category codes are not repeated as
                                // measurements. These are S, I, R, NS, their "?" forms and a bare
                                // "?".
                                switch (TheMICstring)
                                {
                                    case "NS":
                                    case "R?":
                                    case "S?":
                                    case "NS?":
                                    case "?":
                                    case "I":
                                    case "R":
                                    case "S":
                                        {
                                            break;
                                        }

                                    default:
                                        {
                                            MICString = TheResult.Trim();
                                            if (onlyNumbers.IsMatch(MICString))
                                            {
                                                MICString = " " + MICString;
                                            }

                                            // s_mic is indexed by the drug's test method. A 0
                                            // there appends " mm", and any other value appends "
                                            // mcg/ml". For example, "8" from an MIC method prints
                                            // as " 8 mcg/ml", and "16" prints as "16 mcg/ml".
                                            if (Globals.s_mic[(int)theClinicalReportDrugs[drugNumber].TestMethod] == 0)
                                            {
                                                MICString += " mm";
                                            }
                                            else
                                            {
                                                MICString += " mcg/ml";
                                            }

                                            percentage = PrintDataContainer.TwoColumnPagePercentage(37f, ResultCount);
                                            printerData.AddStringAtPercentPageWidth(MICString, percentage, null, printColumn3);

                                            break;
                                        }
                                }
                            }

                            // Only printed results advance the count, so a skipped drug or a blank
                            // result leaves no gap in the two-column layout.
                            ResultCount++;
                        }
                    }
                }
            }

            // Steptococcus pneumoniae, penicillin report: EUCAST and R+S+I in academic institution.
            // Staphylococcus aureus y Staphylococcus epidermidis, oxacillin report: EUCAST and R+S+I in academic institution.
            if (organism.Code == "spn" && (!isPeniciFound_CLSI || !isPeniciFound_EUCAST) || interpretationCategoryPosSep.Contains(organism.Code) && (!isOxacFound_CLSI || !isOxacFound_EUCAST))
            {
                {
                    // Runs when penicillin for "spn", or oxacillin for the codes in the set, was
                    // not found under CLSI or under EUCAST. It searches for another drug row, by
                    // DrugCodeComplete, and prints that row's interpretation under the translated
                    // name Penicillin or Oxacillin. At most one such line is printed: the first
                    // matching drug with a non-blank interpretation.
                    int loopTo3 = Information.UBound(theClinicalReportDrugs, 1);
                    for (drugNumber = 1; drugNumber <= loopTo3; drugNumber++) // Search only those drugs that might NOT have been found before
                    {
                        string TheInterpretation = string.Empty;
                        string TheDrug = string.Empty;

                        if (organism.Code == "spn") // Steptococcus pneumoniae, penicillin
                        {
                            // The drug definition is reached through the current drug's
                            // DrugNumber, not the loop index. These rows are not filtered by
                            // printAntibiotic.
                            ref CurrentDrug arg_TheClinicalReportCurrentDrug = ref theClinicalReportCurrentDrugs[drugNumber];

                            // Steptococcus pneumoniae; "Penicillin"; total absence of: EUCAST and (R+S+I)

                            if ((!isPeniciFound_CLSI
                                 && theClinicalReportDrugs[arg_TheClinicalReportCurrentDrug.DrugNumber].DrugCodeComplete == "OXA_ND1")
                                ||
                                (!isPeniciFound_EUCAST
                                 && theClinicalReportDrugs[arg_TheClinicalReportCurrentDrug.DrugNumber].DrugCodeComplete == "OXA_ED1"))
                            {
                                TheDrug = DynamicTranslator.Antibiotic("Penicillin");

                                if (!Globals.s_ifUseExpertRulesDataEntry)
                                {
                                    TheInterpretation = arg_TheClinicalReportCurrentDrug.TestInterpretationRaw;
                                }
                                else
                                {
                                    TheInterpretation = arg_TheClinicalReportCurrentDrug.TestInterpretationExpert;
                                }
                            }
                        }
                        else // Staphylococcus aureus and Staphylococcus epidermidis; oxacillin
                        {
                            ref CurrentDrug arg_TheClinicalReportCurrentDrug1 = ref theClinicalReportCurrentDrugs[drugNumber];
                            // The same choice applies to the oxacillin organisms, using FOX_ND30
                            // for a missing CLSI result and FOX_ED30 for a missing EUCAST result.
                            if ((!isOxacFound_CLSI
                                 && theClinicalReportDrugs[arg_TheClinicalReportCurrentDrug1.DrugNumber].DrugCodeComplete == "FOX_ND30")
                                ||
                                (!isOxacFound_EUCAST
                                 && theClinicalReportDrugs[arg_TheClinicalReportCurrentDrug1.DrugNumber].DrugCodeComplete == "FOX_ED30"))
                            {
                                TheDrug = DynamicTranslator.Antibiotic("Oxacillin");

                                if (!Globals.s_ifUseExpertRulesDataEntry)
                                {
                                    TheInterpretation = arg_TheClinicalReportCurrentDrug1.TestInterpretationRaw;
                                }
                                else
                                {
                                    TheInterpretation = arg_TheClinicalReportCurrentDrug1.TestInterpretationExpert;
                                }
                            }
                        }

                        // TheInterpretation stays empty for drugs that match no code, so only a
                        // matching drug with an interpretation is printed.
                        if (!string.IsNullOrWhiteSpace(TheInterpretation))
                        {
                            // Continues the two-column layout of the main table. ResultCount is
                            // not advanced, because the loop ends right after this line is
                            // printed.
                            if (ResultCount % 2 == 0)
                            {
                                printerData.NewLine();
                            }

                            float percentage = PrintDataContainer.TwoColumnPagePercentage(1f, ResultCount);
                            printerData.AddStringAtPercentPageWidth(TheDrug, percentage, null, printColumn);

                            percentage = PrintDataContainer.TwoColumnPagePercentage(34f, ResultCount);
                            // The interpretation width is the gap between the final-category
                            // column and the name column, 16 percent of the printable width. That
                            // is wider than the 3 percent used for interpretations above.
                            printerData.AddStringAtPercentPageWidth(TheInterpretation, percentage, null, printColumnFinalPCategory - printColumn);

                            // Even when both the CLSI and the EUCAST result are missing, the first
                            // matching drug ends the search.
                            break;
                        }
                    }
                }
            }

            // Ends the last line of the table, whether it holds one result or two.
            printerData.NewLine();
        }

        /// <summary>
        /// Prints the configured result fields in DataFieldsResults order. The antibiotic table
        /// goes right after the organism field, or after all fields when none of them is the
        /// organism. When PrintClinicalMessage is set, the alert messages of the applicable expert
        /// rules follow.
        /// </summary>
        private static void PrintBottomOfReportFromDataReader(PrintDataContainer printerData, ClinicalReportFormat theClinicalReportFormat, bool thePrintFromScreen, DataEntryForm.TextBoxList textBoxes,
                                                             int theFirstAntibioticTextBoxNumber, Drug[] theClinicalReportDrugs, string[] theTextBoxContents, IDataReader reader,
                                                             DataField[] theClinicalReportFields, Organism organism, CurrentDrug[] theClinicalReportCurrentDrugs, SpecialBreakpoint[] theClinicalReportSpeciesBreakpoints,
                                                             CurrentDrug[] theClinicalReportAdditionalBreakpoints, ExpertRule[] theExpertRulesAlerts, int theCurrentPanelNumber, 
                                                             ExpertRule[] theExpertRulesAbxInterpretation, ExpertRule[] theExpertRulesAbxReporting, 
                                                             DataFieldOtherInfo[] theClinicalReportFieldsOtherInfo, int[,] theDrugPanelsSelective)
        {
            bool isOrganismPrintedBefore;
            int temp_var_MCtr;
            string TheContents = string.Empty;
            string TheFieldString = string.Empty;

            // Shared with PrintAntibioticResultsFromDataReader, which fills it with alert rules
            // when expert rules are on. The message section resets it before its own lookup.
            int[] applicableExpertRules = new int[1];

            isOrganismPrintedBefore = false;

            {
                int loopTo = Information.UBound(theClinicalReportFormat.DataFieldsResults, 1);
                for (int TheFieldCtr = 1; TheFieldCtr <= loopTo; TheFieldCtr++)
                {
                    // Each entry of DataFieldsResults is an index into theClinicalReportFields,
                    // read from slot 1.
                    temp_var_MCtr = theClinicalReportFormat.DataFieldsResults[TheFieldCtr];

                    // *****************
                    // get field contents
                    // *****************

                    if (thePrintFromScreen)
                    {
                        int test = Information.UBound(theClinicalReportDrugs, 1);
                        // Maps the field to a text box index, passing the drug upper bound. The
                        // index is converted to a string and read back with Val. A negative index
                        // means the field has no text box, and it prints as empty.
                        string attempt = GetTextBoxNumberFromFieldNumber(theClinicalReportFormat.DataFieldsResults[TheFieldCtr], textBoxes, theFirstAntibioticTextBoxNumber, test).ToString();

                        // Contents are taken from a text box only when the field maps to a
                        // non-negative text box index. Otherwise TheContents is empty.
                        if (Conversion.Val(attempt) >= 0.0 )
                        {
                            TheContents = theTextBoxContents[Convert.ToInt32(attempt)];
                        }
                        else
                        {
                            TheContents = string.Empty;
                        }
                    }
                    else
                    {
                        // From the database, the text comes from DataFieldContentsText for this
                        // field index and the current reader row.
                        TheContents = DataFieldContentsText(temp_var_MCtr, reader, theClinicalReportFields);
                    }

                    // *****************
                    // Create field with contents
                    // *****************
                    string TheDataFieldDescription = DynamicTranslator.DataField(theClinicalReportFields[temp_var_MCtr].Description);
                    // Fills TheFieldString through ref with the value to print. The field is
                    // printed only when that value comes back non-empty.
                    ClinicalReportAdjustFieldValues(reader, TheContents, ref TheFieldString, organism, temp_var_MCtr, theClinicalReportFields, theClinicalReportDrugs, theClinicalReportCurrentDrugs, theClinicalReportSpeciesBreakpoints, theClinicalReportAdditionalBreakpoints, thePrintFromScreen);

                    if (!string.IsNullOrEmpty(TheFieldString))
                    {
                        // The organism line puts " = " between label and value, while other fields
                        // use five spaces.
                        if ((theClinicalReportFields[temp_var_MCtr].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                        {
                            printerData.AddString(TheDataFieldDescription + " = " + TheFieldString, PrintDataContainer.Justification.Left,
                                                  Globals.s_clinicalReportFormat.DataFieldsFont.Font, -1f);
                        }
                        else
                        {
                            string TheLine = TheDataFieldDescription + "     " + TheFieldString;
                            printerData.AddString(TheLine, PrintDataContainer.Justification.Left, Globals.s_clinicalReportFormat.DataFieldsFont.Font, -1f);
                        }

                        printerData.NewLine();
                    }

                    // *****************
                    // print antibiotic table at this point in report, indicated when organism data field is printed
                    // *****************
                    if ((theClinicalReportFields[temp_var_MCtr].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
                    {
                        // read again in case expert rules in data entry have changed the interpretation
                        organism.Initialize();
                        // The organism is rebuilt from this field's contents, matched in
                        // s_allOrganismsTable and given its type, so the table uses the organism
                        // code stored in this field. Unlike the lookup in
                        // PrintClinicalReportFromReader, the contents are not trimmed here.
                        organism.Code = TheContents;
                        CodeLookup.MatchOrganism(ref organism, Globals.s_allOrganismsTable);
                        int otv = organism.TypeValue;
                        string ots = organism.TypeString;
                        CodeLookup.GetOrganismType(ref otv, ref ots);
                        organism.TypeValue = otv;
                        organism.TypeString = ots;

                        PrintAntibioticResultsFromDataReader(printerData, theClinicalReportFormat.ConditionalAntibioticReporting, thePrintFromScreen, theClinicalReportDrugs, ref applicableExpertRules, theExpertRulesAlerts, theExpertRulesAbxInterpretation, theExpertRulesAbxReporting, theClinicalReportFields, theClinicalReportFieldsOtherInfo, theClinicalReportCurrentDrugs, reader, organism, theCurrentPanelNumber, theDrugPanelsSelective);
                        printerData.NewLine();
                        // A second organism field in the layout would print the table again. The
                        // flag only prevents the fallback printing below.
                        isOrganismPrintedBefore = true;
                    }
                }
            }

            // *****************
            // Print the antibiotic table if no organism field was printed
            // *****************

            if (!isOrganismPrintedBefore)
            {
                // Without an organism field in the layout, the table follows all the fields and
                // uses the organism passed in.
                PrintAntibioticResultsFromDataReader(printerData, theClinicalReportFormat.ConditionalAntibioticReporting, thePrintFromScreen, theClinicalReportDrugs, ref applicableExpertRules, theExpertRulesAlerts, theExpertRulesAbxInterpretation, theExpertRulesAbxReporting, theClinicalReportFields, theClinicalReportFieldsOtherInfo, theClinicalReportCurrentDrugs, reader, organism, theCurrentPanelNumber, theDrugPanelsSelective);
                printerData.NewLine();
            }
            
            if (theClinicalReportFormat.PrintClinicalMessage)
            {
                bool[] DummyRulesPromote = Array.Empty<bool>();
                // Starts from a fresh one-slot array, so alert rules found while printing the
                // table are not mixed into this lookup.
                applicableExpertRules = new int[1];

                ExpertRule TheRule;
                TheRule = new ExpertRule();
                TheRule.Initialize();

                // Print all applicable expert rules: ALERT and progress messages
                string ruleType = "DATA ENTRY";
                bool PrintFromScreen = true;
                bool needToCalculateDrugInterpretations = true;
                // Passes PrintFromScreen as true whatever the real source is, and asks for drug
                // interpretations to be calculated. The indices it returns drive the message
                // printing next.
                modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref ruleType, ref theExpertRulesAlerts, ref applicableExpertRules, ref TheRule, ref PrintFromScreen, ref theClinicalReportFields, ref theClinicalReportFieldsOtherInfo, reader, null, organism, ref theCurrentPanelNumber, ref theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, ref needToCalculateDrugInterpretations, ref DummyRulesPromote);

                // Messages are printed in the order the rule indices were returned.
                PrintExpertRuleComments(printerData, theExpertRulesAlerts, applicableExpertRules);
            }
        }

        /// <summary>
        /// Prints the text of each applicable alert rule whose priority is Medium or High. Low
        /// rules, and rules with any other priority value, print nothing. Rule indices are read
        /// from slot 1 of applicableExpertRules.
        /// </summary>
        private static void PrintExpertRuleComments(PrintDataContainer printerData, ExpertRule[] theExpertRulesAlerts, int[] applicableExpertRules)
        {
            {
                int loopTo = Information.UBound(applicableExpertRules, 1);
                for (int a = 1; a <= loopTo; a++)
                {
                    int RulePriorityValue = theExpertRulesAlerts[applicableExpertRules[a]].RulePriority.Value;
                    if (RulePriorityValue != ExpertRule.RulePriorities.Low.Value) // Low priority rules are not printed
                    {
                        if (RulePriorityValue == ExpertRule.RulePriorities.Medium.Value
                            ||
                            RulePriorityValue == ExpertRule.RulePriorities.High.Value)
                        {
                            bool printedSomething = false;

                            // Print briefer, coded message which should be displayed in the screen (clinicalrecords.ExpertRuleComment)

                            if (!string.IsNullOrWhiteSpace(theExpertRulesAlerts[applicableExpertRules[a]].RuleDescriptionDisplay))
                            {
                                // Each message is translated and indented four spaces. The short
                                // display text comes before the longer clinical message, and a
                                // rule may print either one, both or neither.
                                printerData.AddString("    " + DynamicTranslator.ExpertRule(theExpertRulesAlerts[applicableExpertRules[a]].RuleDescriptionDisplay), PrintDataContainer.Justification.Left);
                                printerData.NewLine();
                                printedSomething = true;
                            }

                            // Print longer message for clinicians only (report only (clinicalrecords.ExpertRuleAlert)

                            if (!string.IsNullOrWhiteSpace(theExpertRulesAlerts[applicableExpertRules[a]].ClinicalReportMessage))
                            {
                                printerData.AddString("    " + DynamicTranslator.ExpertRule(theExpertRulesAlerts[applicableExpertRules[a]].ClinicalReportMessage), PrintDataContainer.Justification.Left);
                                printerData.NewLine();
                                printedSomething = true;
                            }

                            // A blank line is added only after a rule that printed at least one
                            // message, so rules without text leave no empty gap.
                            if (printedSomething)
                            {
                                printerData.NewLine();
                            }
                        }
                    }
                }
            }
        }
    }
}
