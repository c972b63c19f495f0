/*
 * Prints one clinical report for a single isolate record read from an IDataReader.
 * PrintClinicalReportFromReader first finds the organism and specimen type to choose the current
 * drug panel. It then prints the top section, the bottom section and an optional footer. The
 * bottom section lists the result data fields. When it reaches the organism field it prints the
 * antibiotic results in two columns: measurements are read into the shared CurrentDrug array,
 * interpreted raw or by expert rules, and filtered by panel and expert-rule selective reporting.
 * Medium and high priority alert rules that apply add their messages at the end. The panel number
 * must be set before selective reporting, and drug interpretations must be filled before
 * resistances are counted, because both read the same shared arrays and Globals settings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using CALNEVIO;
using Microsoft.VisualBasic;
using static Microsoft.VisualBasic.CompilerServices.Operators;
using Microsoft.VisualBasic.CompilerServices;
using DataTable = System.Data.DataTable;
using TextBox = System.Windows.Forms.TextBox;
using TorroTec;
using static TorroTec.String_Ext;
using static TorroTec.DynamicTranslator;
using static TorroTec.DatabaseHelper;
using static TorroTec.CodeLookup;

namespace CALNEVIO
{
        internal static partial class modReports
		{
			
			
			private const string ModuleName = "modReports";
			
			
			private static string s_printStatus;
			
			
			private static string s_screenStatus;
			
			
			private static string s_exportStatus;
			
			
			private static string s_studyName;



            /// <summary>
            /// Precision arguments for PrintDataContainer.AddString; every text line printed in
            /// this module passes ShowAllPrecision (-1).
            /// </summary>
            public const int ShowAllPrecision = -1;
            public const int PercentagePrecision = 1;
            public const int RatioPrecision = 2;
            public const int FiveDecimalPrecision = 5;


            /// <summary>
            /// Decides which drugs appear on the report. Each drug gets a per-panel code from
            /// TheDrugPanelsSelective: 0 always prints, 1 prints only when resistant, 2 never
            /// prints. Drugs with code 0 are counted as first-line resistant when their raw or
            /// expert interpretation is R, I, NS or NS?. If the panel asks for it and that count
            /// reaches its threshold, every code-1 drug is turned on. Finally, applicable expert
            /// rules force single drugs in or out. Example: threshold 2, drug A code 0 raw R, drug
            /// B code 0 raw S but expert I, drug C code 1 raw S: the count reaches 2, so C is
            /// printed even though it is susceptible.
            /// </summary>
            public static void GetSelectiveAntibioticsForReportFromDataReader(ref ExpertRule[] TheExpertRules, ref bool[] IfIncludeAntibioticInReport, ref bool IfPrintFromScreen, ref TorroTec.DataField[] TheDataFields, ref DataFieldOtherInfo[] TheDataFieldsOtherInfo, IDataReader reader, Dictionary<string, object> recordValues, ref TorroTec.Organism TheOrganism, ref TorroTec.Drug[] TheDrugs, ref CurrentDrug[] TheCurrentDrugs, ref int TheCurrentPanelNumber, ref int[,] TheDrugPanelsSelective)
			{
				// Single-element placeholders; the rule lookup below fills ApplicableExpertRules
				// with rule indexes starting at position 1, and slot 0 is never read.
				int[] ApplicableExpertRules = new int[1];
				bool[] FitsExpertRuleDefinitions = new bool[1];
				// One slot per drug number, 1..UBound, so drug numbers index it directly; every
				// slot starts false, so codes other than 0, 1 and 2 leave the drug excluded.
				bool[] TempIfIncludeAntibioticInReport = new bool[Information.UBound(TheDrugs, 1) + 1];
				int NumberOfFirstLineResistantAbx = 0;
				ExpertRule ExpertRuleTempFlag = default(ExpertRule);
				ExpertRuleTempFlag.Initialize();
				string TempRuleUsageString = "DATA ENTRY";
				bool TempIfIncludeAntibioticInReport2 = false;
				
				// Collects the expert rules that match this record. The selective-reporting
				// override loop at the end relies on ApplicableExpertRules from this call.
				modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref TempRuleUsageString, ref TheExpertRules, ref ApplicableExpertRules, ref ExpertRuleTempFlag, ref IfPrintFromScreen, ref TheDataFields, ref TheDataFieldsOtherInfo, reader, recordValues, TheOrganism, ref TheCurrentPanelNumber, ref TheDrugs, ref TheCurrentDrugs, ref TempIfIncludeAntibioticInReport2, ref FitsExpertRuleDefinitions);
				
				int loopTo = Information.UBound(TheDrugs, 1);
				// Although named RuleNumber, this index runs over drug numbers, not rules.
				for (int RuleNumber = 1; RuleNumber <= loopTo; RuleNumber++)
				{
					// The panel table has a row only for panel numbers below its first dimension;
					// with no row, every drug is included and counted as first-line (the else
					// branch).
					if (TheDrugPanelsSelective.GetLength(0) > TheCurrentPanelNumber)
					{
						switch (TheDrugPanelsSelective[TheCurrentPanelNumber, RuleNumber])
						{
							case 0: // ALWAYS PRINT
                                TempIfIncludeAntibioticInReport[RuleNumber] = true;
                                // The raw interpretation is checked first, and the expert one only
                                // when the raw one is not resistant, so each drug adds at most 1
                                // to the count.
                                switch (TheCurrentDrugs[RuleNumber].TestInterpretationRaw ?? "")
                                {
                                    case "R":
                                    case "I":
                                    case "NS":
                                    case "NS?":
                                        {
                                            NumberOfFirstLineResistantAbx++;
                                            break;
                                        }

                                    default:
                                        {
                                            switch (TheCurrentDrugs[RuleNumber].TestInterpretationExpert ?? "")
                                            {
                                                case "R":
                                                case "I":
                                                case "NS":
                                                case "NS?":
                                                    {
                                                        NumberOfFirstLineResistantAbx++;
                                                        break;
                                                    }
                                            }

                                            break;
                                        }
                                }

                                break;
                            case 1: // PRINT IF RESISTANT
                                // A code-1 drug is shown on its own resistance only when the panel
                                // enables PrintSecondLineIfResistant; otherwise it stays hidden
                                // unless the first-line count below promotes it.
                                if (Globals.s_expertRulesAbxPanels[TheCurrentPanelNumber].PrintSecondLineIfResistant)
                                {
                                    switch (TheCurrentDrugs[RuleNumber].TestInterpretationRaw ?? "")
                                    {
                                        case "R":
                                        case "I":
                                        case "NS":
                                        case "NS?":
                                            {
                                                TempIfIncludeAntibioticInReport[RuleNumber] = true;
                                                break;
                                            }

                                        default:
                                            {
                                                switch (TheCurrentDrugs[RuleNumber].TestInterpretationExpert ?? "")
                                                {
                                                    case "R":
                                                    case "I":
                                                    case "NS":
                                                    case "NS?":
                                                        {
                                                            TempIfIncludeAntibioticInReport[RuleNumber] = true;
                                                            break;
                                                        }

                                                    default:
                                                        {
                                                            TempIfIncludeAntibioticInReport[RuleNumber] = false;
                                                            break;
                                                        }
                                                }

                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    TempIfIncludeAntibioticInReport[RuleNumber] = false;
                                }

                                break;
                            // Code 2 cannot be turned back on by the first-line count below, only
                            // by an including expert rule.
                            case 2: // NEVER PRINT
                                TempIfIncludeAntibioticInReport[RuleNumber] = false;
                                break;
                        }
                    }
                    else
                    {
                        // Same counting as code 0, used when the current panel has no row in the
                        // table.
                        TempIfIncludeAntibioticInReport[RuleNumber] = true;
                        switch (TheCurrentDrugs[RuleNumber].TestInterpretationRaw ?? "")
                        {
                            case "R":
                            case "I":
                            case "NS":
                            case "NS?":
                                {
                                    NumberOfFirstLineResistantAbx++;
                                    break;
                                }

                            default:
                                {
                                    switch (TheCurrentDrugs[RuleNumber].TestInterpretationExpert ?? "")
                                    {
                                        case "R":
                                        case "I":
                                        case "NS":
                                        case "NS?":
                                            {
                                                NumberOfFirstLineResistantAbx++;
                                                break;
                                            }
                                    }

                                    break;
                                }
                        }
                    }
                }
                
                //IF RESISTANT TO THIS NUMBER OF FIRST LINE AB OR MORE, THEN PRINT ALL DRUGS, OTHERWISE PRINT ACCORDING TO FLAG
                if (Globals.s_expertRulesAbxPanels[TheCurrentPanelNumber].PrintSecondLineIfFirstLineResistant & NumberOfFirstLineResistantAbx >= Globals.s_expertRulesAbxPanels[TheCurrentPanelNumber].NumberOfFirstLineResistant)
                {
                    // Only code-1 drugs are promoted here; code-2 drugs stay excluded.
                    int loopTo1 = Information.UBound(TheDrugs, 1);
                    for (int i = 1; i <= loopTo1; i++)
                    {
                        if (TheDrugPanelsSelective.GetLength(0) > TheCurrentPanelNumber)
                        {
                            if (TheDrugPanelsSelective[TheCurrentPanelNumber, i] == 1)
                            {
                                TempIfIncludeAntibioticInReport[i] = true;
                            }
                        }
                        else
                        {
                            TempIfIncludeAntibioticInReport[i] = true;
                        }
                    }
                }

				// NO MATTER WHAT ELSE, SPECIFIC RULES TELLING TO EXCLUDE ANTIBIOTIC OVERRIDE THESE CHANGES
				int loopTo2 = Information.UBound(TheDrugs, 1);
				// Every applicable rule that lists a drug number in AbxSelectiveReporting sets
				// that drug's flag from AbxSelectiveReportingExclude. When several rules name the
				// same drug, the last one in ApplicableExpertRules order decides.
				for (int RuleNumber = 1; RuleNumber <= loopTo2; RuleNumber++)
				{
					int loopTo3 = Information.UBound(ApplicableExpertRules, 1);
					for (int RuleNumberTwo = 1; RuleNumberTwo <= loopTo3; RuleNumberTwo++)
					{
						var argTheRule = TheExpertRules[ApplicableExpertRules[RuleNumberTwo]];
                        int loopTo4 = Information.UBound(argTheRule.AbxSelectiveReporting, 1);
						for (int ii = 1; ii <= loopTo4; ii++)
						{
                            if (argTheRule.AbxSelectiveReporting[ii] == RuleNumber)
							{
								if (!argTheRule.AbxSelectiveReportingExclude)
								{
									TempIfIncludeAntibioticInReport[RuleNumber] = true;
								}
								else
								{
									TempIfIncludeAntibioticInReport[RuleNumber] = false;
								}
							}
						}
					}
				}
				// ToArray hands the caller a new array rather than the working array.
				IfIncludeAntibioticInReport = TempIfIncludeAntibioticInReport.ToArray();
			}

			/// <summary>
			/// Looks for a font whose name fits the requested one and returns true when found. On
			/// success TheFoundFont takes the candidate name plus the requested size, bold, italic
			/// and underline; on failure TheFoundFont is left as it was. An empty requested name
			/// returns false at once.
			/// </summary>
			public static bool LookForPrinterOrScreenFont(ref string ThePrinterOrScreen, ref TorroTec.FontInfo TheRequestedFont, ref TorroTec.FontInfo TheFoundFont, ref bool CancelPrinter)
			{
				int NumberOfFonts = 0;
				string TheFontName = string.Empty;
				bool ReturnValue;
                if (string.IsNullOrEmpty(TheRequestedFont.TheFontName))
                {
                    return false;
                }
                ReturnValue = false;
                TheFontName = "";
				if (NumberOfFonts > 0)
				{
					for (int FontNumber = 0, loopTo = NumberOfFonts - 1; FontNumber <= loopTo; FontNumber += 1)
					{
                        // A cancelled print job stops the search, and the result stays false
                        // unless a match was already recorded.
                        if (CancelPrinter)
                        {
                            break;
                        }

                        bool NextLoop = false;
                        switch (TheRequestedFont.TheFontName)
						{
							case "LINEPRINTER":
								{
									// LINEPRINTER accepts any name containing LINEPRINTER,
									// LINE_PRINTER or LINE PRINTER. Both sides are upper-cased
									// before the binary compare, so the test ignores case, and
									// InStr returns 0 when the text is absent.
									if (Strings.InStr(TheFontName.NullSafeUpperInvariant(), "LINEPRINTER", Constants.vbBinaryCompare) != 0 || Strings.InStr(TheFontName.NullSafeUpperInvariant(), "LINE_PRINTER", Constants.vbBinaryCompare) != 0 || Strings.InStr(TheFontName.NullSafeUpperInvariant(), "LINE PRINTER", Constants.vbBinaryCompare) != 0)
									{
										ReturnValue = true;
										NextLoop = true;
									}
									break;
								}

							case "COURIER":
								{
									// Any name containing COURIER matches unless it also contains
									// INTERNATIONAL.
									if (Strings.InStr(TheFontName.NullSafeUpperInvariant(), "COURIER", Constants.vbBinaryCompare) != 0 && Strings.InStr(TheFontName.NullSafeUpperInvariant(), "INTERNATIONAL", Constants.vbBinaryCompare) == 0)
									{
										ReturnValue = true;
										NextLoop = true;
									}
									break;
								}

							case "GOTHIC-NOT@":
								{
									var favorGothic = true;
									if (favorGothic)
									{
										ReturnValue = true;
										NextLoop = true;
									}
									break;
								}

							default:
								{
									// Other requests match any candidate whose name contains the
									// requested name, ignoring case.
									if (Strings.InStr(TheFontName.NullSafeUpperInvariant(), TheRequestedFont.TheFontName.NullSafeUpperInvariant(), Constants.vbBinaryCompare) != 0)
									{
										ReturnValue = true;
										NextLoop = true;
									}

									break;
								}
						}

						if (NextLoop)
						{
							break;
						}
					}
				}

				if (ReturnValue)
				{
					TheFoundFont.TheFontName = TheFontName;
					TheFoundFont.TheFontSize = TheRequestedFont.TheFontSize;
					TheFoundFont.TheFontBold = TheRequestedFont.TheFontBold;
					TheFoundFont.TheFontItalic = TheRequestedFont.TheFontItalic;
					TheFoundFont.TheFontUnderline = TheRequestedFont.TheFontUnderline;
				}

				return ReturnValue;
			}

			/// <summary>
			/// Prints one full clinical report: panel selection from the organism and specimen
			/// type, the top section, the bottom section with fields, antibiotics and alerts, then
			/// the footer if enabled. TheCurrentPanelNumber is a ref parameter, so the panel chosen
			/// here is also returned to the caller.
			/// </summary>
			public static void PrintClinicalReportFromReader(ref ClinicalReportFormat TheClinicalReportFormat, ref bool ThePrintFromScreen, IDataReader reader, ref TorroTec.DataField[] TheClinicalReportFields, ref DataFieldOtherInfo[] TheClinicalReportFieldsOtherInfo, ref TorroTec.Drug[] TheClinicalReportDrugs, ref CurrentDrug[] TheClinicalReportCurrentDrugs, ref SpecialBreakpoint[] TheClinicalReportSpeciesBreakpoints, ref CurrentDrug[] TheClinicalReportAdditionalBreakpoints, ref string[] TheTextBoxContents, ref List<TextBox> textBoxes, ref int TheFirstAntibioticTextBoxNumber, ref ExpertRule[] TheExpertRulesAlerts, ref ExpertRule[] TheExpertRulesAbxReporting, ref ExpertRule[] TheExpertRulesAbxInterpretation, ref int[,] TheDrugPanelsSelective, ref int TheCurrentPanelNumber, PrintDataContainer printerData)
			{
				string TheClinicalMessage = string.Empty;
				var TheOrganism = new TorroTec.Organism();
				TheOrganism.Initialize();
				string specimenType = string.Empty;
				int itemFilter = 0;

				// FIRST PASS: GET ORGANISM + SPECIMEN TYPE FOR PANEL DISPATCH
				int tempLoopVar1 = TheClinicalReportFields.Length - 1;
				for (int fieldNumber = 1; fieldNumber <= tempLoopVar1; fieldNumber++)
				{
					var f = TheClinicalReportFields[fieldNumber];
					switch (f.dbName ?? "")
					{
						case var case4 when case4 == (CommonFields.Microbiology.Organism ?? ""):
							{
								// itemFilter counts matched fields, not distinct ones, so two
								// organism columns would also bring it to 2.
								itemFilter += 1;
								TheOrganism.Code = NullSafeString(reader[f.dbName]).Trim();
								break;
							}

						case var case5 when case5 == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
							{
								itemFilter += 1;
								specimenType = NullSafeString(reader[f.dbName]).Trim();
								break;
							}
					}

					if (itemFilter == 2)
					{
						// If the organism code is not found in the organism table, no panel lookup
						// happens and TheCurrentPanelNumber keeps the value it was given.
						if (!MatchOrganism(ref TheOrganism, Globals.s_allOrganismsTable))
						{
							break;
						}

						modDatabaseTools.GetPanel(ref TheCurrentPanelNumber, ref TheOrganism, ref specimenType);
						break;
					}
				}

				var alertRule       = default(ExpertRule);
				var abxSelectRule   = default(ExpertRule);
				var abxInterpRule   = default(ExpertRule);
				alertRule.Initialize();
				abxSelectRule.Initialize();
				abxInterpRule.Initialize();

				// A zero reports-per-page setting becomes 2; the format is passed by ref, so the
				// caller's format keeps this value.
				if (TheClinicalReportFormat.NumberOfReportsPerPage == 0) TheClinicalReportFormat.NumberOfReportsPerPage = 2;

				PrintTopOfReportFromDataReader(TheClinicalReportFormat, printerData, TheFirstAntibioticTextBoxNumber, TheClinicalReportDrugs, TheTextBoxContents, reader, TheClinicalReportFields, textBoxes, ThePrintFromScreen, TheClinicalMessage, TheOrganism, TheClinicalReportCurrentDrugs, TheClinicalReportSpeciesBreakpoints, TheClinicalReportAdditionalBreakpoints);

				// The bottom section uses the panel number chosen above for selective reporting.
				PrintBottomOfReportFromDataReader(printerData, TheClinicalReportFormat, ThePrintFromScreen, textBoxes, TheFirstAntibioticTextBoxNumber, TheClinicalReportDrugs, TheTextBoxContents, reader, TheClinicalReportFields, TheOrganism, TheClinicalReportCurrentDrugs, TheClinicalReportSpeciesBreakpoints, TheClinicalReportAdditionalBreakpoints, TheExpertRulesAlerts, TheCurrentPanelNumber, TheExpertRulesAbxInterpretation, TheExpertRulesAbxReporting, TheClinicalReportFieldsOtherInfo, TheDrugPanelsSelective);

				if (TheClinicalReportFormat.ReportFooterInclude)
				{
					ClinicalReportPrintNewFooter(printerData, TheClinicalReportFormat);
				}
			}

			/// <summary>
			/// Prints the antibiotic block. Every drug defaults to printed. When expert rules are
			/// on, it finds the applicable alert and interpretation rules. For a non-screen print
			/// it reads each drug's result from the reader and interprets it. It then applies
			/// selective reporting and writes a name, interpretation and optional measurement for
			/// each drug in two columns. Last, for organism spn without a penicillin result, or the
			/// listed staphylococcal codes without an oxacillin result, one substitute row may be
			/// added from another drug.
			/// </summary>
			private static void PrintAntibioticResultsFromDataReader(PrintDataContainer printerData, bool ifSelectiveAntibioticReporting, bool thePrintFromScreen, TorroTec.Drug[] theClinicalReportDrugs, ref int[] applicableExpertRules, ExpertRule[] theExpertRulesAlerts, ExpertRule[] theExpertRulesAbxInterpretation, ExpertRule[] theExpertRulesAbxReporting, TorroTec.DataField[] theClinicalReportFields, DataFieldOtherInfo[] theClinicalReportFieldsOtherInfo, CurrentDrug[] theClinicalReportCurrentDrugs, IDataReader reader, TorroTec.Organism organism, int theCurrentPanelNumber, int[,] theDrugPanelsSelective)
			{
				const int columns = 2;
				int printedColumns;
				string theTestResultPenScn = string.Empty;
				string interpretation = string.Empty;
				// Matches a result of exactly one digit, which is padded with a leading space
				// below: "8" prints as " 8 mcg/ml" while "16" prints as "16 mcg/ml".
				var reNumbers = new Regex(@"^\d$", RegexOptions.Compiled);
				int[] applicableExpertRuleInterpretations = Array.Empty<int>();
				ExpertRule ExpertRuleTempFlagAbxReporting = default(ExpertRule);
				ExpertRuleTempFlagAbxReporting.Initialize();
				ExpertRule ExpertRuleTempFlagInterpretation = default(ExpertRule);
				ExpertRuleTempFlagInterpretation.Initialize();
				var ifIncludeAntibioticInReport = Array.Empty<bool>();
				// Index 0 is unused; without selective reporting every drug with a result stays
				// printable.
				var printAntibiotic = new bool[Information.UBound(theClinicalReportDrugs, 1) + 1];
				for (int i = 1, loopTo = Information.UBound(theClinicalReportDrugs, 1); i <= loopTo; i++)
				{
					printAntibiotic[i] = true;
				}

				if (Globals.s_ifUseExpertRulesDataEntry)
				{
					// Resetting to single-element placeholders clears earlier matches before the
					// rule lookup fills them. applicableExpertRules is a ref parameter, so the
					// caller receives the alert rules found here.
					applicableExpertRules = new int[1];
					applicableExpertRuleInterpretations = new int[1];
					string TempRuleUsageString = "DATA ENTRY";
					var TempIfIncludeAntibioticInReport2 = true;
					var TempIfIncludeAbxInReport = false;
					modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref TempRuleUsageString, ref theExpertRulesAlerts, ref applicableExpertRules, ref ExpertRuleTempFlagAbxReporting, ref TempIfIncludeAntibioticInReport2, ref theClinicalReportFields, ref theClinicalReportFieldsOtherInfo, reader, null, organism, ref theCurrentPanelNumber, ref theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, ref TempIfIncludeAbxInReport, ref ifIncludeAntibioticInReport);

					string TempRuleUsageString1 = "DATA ENTRY";
					var TempIfIncludeAntibioticInReport2b = true;
					var TempIfIncludeAbxInReportb = false;
					// A second lookup against the interpretation rule set; its matches feed
					// GetExpertInterpretation for each drug below.
					modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref TempRuleUsageString1, ref theExpertRulesAbxInterpretation, ref applicableExpertRuleInterpretations, ref ExpertRuleTempFlagInterpretation, ref TempIfIncludeAntibioticInReport2b, ref theClinicalReportFields, ref theClinicalReportFieldsOtherInfo, reader, null, organism, ref theCurrentPanelNumber, ref theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, ref TempIfIncludeAbxInReportb, ref ifIncludeAntibioticInReport);
				}

                // For a screen print the CurrentDrug entries are used as they already stand and
                // nothing is re-read from the reader.
                if (!thePrintFromScreen)
                {
                    for (int DrugNumber = 1, loopTo1 = Information.UBound(theClinicalReportDrugs, 1); DrugNumber <= loopTo1; DrugNumber++)
                    {
                        // A ref local, so the assignments below write straight into
                        // theClinicalReportCurrentDrugs.
                        ref var itemz = ref theClinicalReportCurrentDrugs[DrugNumber];
                        {
                            // The reader column is the drug's DrugCodeComplete; the text is turned
                            // into a numeric value, then into an interpretation against that
                            // drug's low and high breakpoints.
                            itemz.TestResultString = DatabaseHelper.NullSafeString(reader[theClinicalReportDrugs[DrugNumber].DrugCodeComplete]);
                            itemz.TestResultValue = modAnalysisRoutines.GetDrugResultValue(ref itemz.TestResultString, theClinicalReportDrugs[DrugNumber].TestMethod);
                            // The SDD argument is true only when the drug has a non-empty
                            // SDD_Range.
                            itemz.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref itemz.TestResultValue, ref itemz.TestResultString, theClinicalReportDrugs[DrugNumber].TestMethod, ref itemz.LowBreakPoint, ref itemz.HighBreakPoint, itemz.BreakpointType, !string.IsNullOrEmpty(itemz.SDD_Range));
                        }
                        // Each drug's expert interpretation is computed right after its raw values
                        // are set.
                        if (Globals.s_ifUseExpertRulesDataEntry)
                        {
                            itemz.TestInterpretationExpert = modAnalysisRoutines.ExpertRules.GetExpertInterpretation(theExpertRulesAbxInterpretation, applicableExpertRuleInterpretations, theClinicalReportDrugs, theClinicalReportCurrentDrugs, DrugNumber);
                        }
                    }
				}

				// Selective reporting needs both expert rules and the format's
				// ConditionalAntibioticReporting flag; otherwise printAntibiotic stays all true.
				if (Globals.s_ifUseExpertRulesDataEntry & ifSelectiveAntibioticReporting)
				{
					GetSelectiveAntibioticsForReportFromDataReader(ref theExpertRulesAbxReporting, ref printAntibiotic, ref thePrintFromScreen, ref theClinicalReportFields, ref theClinicalReportFieldsOtherInfo, reader, null, ref organism, ref theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, ref theCurrentPanelNumber, ref theDrugPanelsSelective);
				}

				printedColumns = 0;
				// All widths are shares of the printable width. For a 700-unit printable width,
				// the name gets 231, the interpretation 21, the measurement 91, and the substitute
				// row's interpretation 343 - 231 = 112.
				float interpretationWidth = printerData.PageSize.Width - printerData.LeftMargin - printerData.RightMargin;
				float abxNameWidth = interpretationWidth * 0.33f;
				float interpretationWidthExtra = interpretationWidth * 0.03f;
				float abxResultWidth = interpretationWidth * 0.13f;
				float resizableNoResistanceColumnOfAntibioticWidth = interpretationWidth * 0.49f;
				// Percent offsets within a column: interpretation at 1 + 40 - 7 = 34 and
				// measurement at 4 + 40 - 7 = 37.
				const float totalWidth = 40f;
				// Record whether a usable penicillin (organism spn) or oxacillin (staphylococcal
				// codes) result was seen, separately for the CLSI and EUCAST guidelines; a missing
				// one triggers the substitute row after the loop.
				var pen_CLSI = false;
				var pen_EUCAST = false;
				var ox_CLSI = false;
				var ox_EUCAST = false;
				// This set is matched without regard to case, while the "spn" tests compare
				// exactly.
				var staphSpecies = new HashSet<string>(new[] {"sau", "sep", "scn", "sap"}, StringComparer.InvariantCultureIgnoreCase);
				for (int DrugNumber = 1, loopTo2 = Information.UBound(theClinicalReportDrugs, 1); DrugNumber <= loopTo2; DrugNumber++)
				{
					if (!printAntibiotic[DrugNumber])
					{
						continue;
					}

					CurrentDrug item;
					const float xSpacing = 1f;
					if (organism.Code == "spn" && theClinicalReportDrugs[DrugNumber].DrugCode == "PEN")
					{
						// Disk-zone penicillin results for spn are skipped entirely: they are
						// neither printed nor counted in the flags.
						if (theClinicalReportDrugs[DrugNumber].TestMethod == CurrentDrug.InstrumentType.DiskZone)
						{
							continue;
						}

						item = theClinicalReportCurrentDrugs[DrugNumber];
						// && binds tighter than ||, so this reads: (expert rules on and an expert
						// interpretation exists) or (expert rules off and a raw interpretation
						// exists).
						if (Globals.s_ifUseExpertRulesDataEntry && !string.IsNullOrEmpty(item.TestInterpretationExpert) || !Globals.s_ifUseExpertRulesDataEntry && !string.IsNullOrEmpty(item.TestInterpretationRaw))
						{
							if (theClinicalReportDrugs[DrugNumber].DrugGuideline == "CLSI")
							{
								pen_CLSI = true;
							}
							else if (theClinicalReportDrugs[DrugNumber].DrugGuideline == "EUCAST")
							{
								pen_EUCAST = true;
							}
						}
					}
					else if (staphSpecies.Contains(organism.Code) && theClinicalReportDrugs[DrugNumber].DrugCode == "OXA")
					{
						// Disk-zone oxacillin results for these organisms are skipped the same
						// way.
						if (theClinicalReportDrugs[DrugNumber].TestMethod == CurrentDrug.InstrumentType.DiskZone)
						{
							continue;
						}

						item = theClinicalReportCurrentDrugs[DrugNumber];
						if (Globals.s_ifUseExpertRulesDataEntry && !string.IsNullOrEmpty(item.TestInterpretationExpert) || !Globals.s_ifUseExpertRulesDataEntry && !string.IsNullOrEmpty(item.TestInterpretationRaw))
						{
							if (theClinicalReportDrugs[DrugNumber].DrugGuideline == "CLSI")
							{
								ox_CLSI = true;
							}
							else if (theClinicalReportDrugs[DrugNumber].DrugGuideline == "EUCAST")
							{
								ox_EUCAST = true;
							}
						}
					}

                    var testResultString = theClinicalReportCurrentDrugs[DrugNumber].TestResultString;
                    if (!Globals.s_ifUseExpertRulesDataEntry)
                    {
                        interpretation = theClinicalReportCurrentDrugs[DrugNumber].TestInterpretationRaw;
                    }
                    else
                    {
                        interpretation = theClinicalReportCurrentDrugs[DrugNumber].TestInterpretationExpert;
                    }

                    // Drugs with blank result text print nothing and do not use up a column.
                    // printedColumns counts printed entries, and an even count starts a new line:
                    // the third printed drug (count 2) opens a new line in the left column.
                    if (!string.IsNullOrWhiteSpace(testResultString))
                    {
                        if (printedColumns % columns == 0)
                        {
                            printerData.NewLine();
                        }

                        float abxNameXOffset = PrintDataContainer.TwoColumnPagePercentage(xSpacing, printedColumns);
                        printerData.AddStringAtPercentPageWidth(theClinicalReportDrugs[DrugNumber].DrugName, abxNameXOffset, null, abxNameWidth);
                        float abxInterpretationXOffset = PrintDataContainer.TwoColumnPagePercentage(1f + totalWidth - 7f, printedColumns);
                        printerData.AddStringAtPercentPageWidth(interpretation, abxInterpretationXOffset, null, interpretationWidthExtra);
                        // The measurement is printed only when the report format asks for
                        // measurements alongside interpretations.
                        if (Globals.s_clinicalReportFormat.MeasurementsAndInterpretations)
                        {
                            // A result that is already an interpretation letter or flag is not
                            // repeated as a measurement.
                            switch (testResultString.Trim() ?? "")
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
                                        string testResultOutput = testResultString.Trim();
                                        if (reNumbers.IsMatch(testResultOutput))
                                        {
                                            testResultOutput = " " + testResultOutput;
                                        }
                                        // s_mic is indexed by test method; 0 gives a zone diameter
                                        // in mm, and any other value gives an MIC in mcg/ml.
                                        if (Globals.s_mic[(int)theClinicalReportDrugs[DrugNumber].TestMethod] == 0)
                                        {
                                            testResultOutput += " mm";
                                        }
                                        else
                                        {
                                            testResultOutput += " mcg/ml";
                                        }

                                        float abxResultOffset = PrintDataContainer.TwoColumnPagePercentage(4f + totalWidth - 7f, printedColumns);
                                        printerData.AddStringAtPercentPageWidth(testResultOutput, abxResultOffset, null, abxResultWidth);
                                        break;
                                    }
                            }
                        }

                        printedColumns += 1;
                    }
                }

				// Runs when the organism lacks its key result under either guideline.
				if (organism.Code == "spn" && (!pen_CLSI || !pen_EUCAST) || staphSpecies.Contains(organism.Code) && (!ox_CLSI || !ox_EUCAST))
				{
					// item.DrugNumber picks the drug definition. interpretation is cleared on each
					// pass, so drugs that do not match leave it blank and are skipped.
					for (int i = 1, loopTo3 = Information.UBound(theClinicalReportDrugs, 1); i <= loopTo3; i++)
					{
						interpretation = string.Empty;
						if (organism.Code == "spn")
						{
							var item = theClinicalReportCurrentDrugs[i];
							if (!pen_CLSI && theClinicalReportDrugs[item.DrugNumber].DrugCodeComplete == "OXA_ND1" || !pen_EUCAST && theClinicalReportDrugs[item.DrugNumber].DrugCodeComplete == "OXA_ED1") // pen from oxscn
							{
								// The row is labelled with the translated antibiotic name, not the
								// source drug's name.
								theTestResultPenScn = Antibiotic("Penicillin");
								if (!Globals.s_ifUseExpertRulesDataEntry)
								{
									interpretation = item.TestInterpretationRaw;
								}
								else
								{
									interpretation = item.TestInterpretationExpert;
								}
							}
						}
						else
						{
							var item = theClinicalReportCurrentDrugs[i];
							// For the staphylococcal codes, FOX_ND30 stands in when the CLSI
							// oxacillin result is missing and FOX_ED30 when the EUCAST one is
							// missing.
							if (!ox_CLSI && theClinicalReportDrugs[item.DrugNumber].DrugCodeComplete == "FOX_ND30" || !ox_EUCAST && theClinicalReportDrugs[item.DrugNumber].DrugCodeComplete == "FOX_ED30")
							{
								theTestResultPenScn = Antibiotic("Oxacillin");
								if (!Globals.s_ifUseExpertRulesDataEntry)
								{
									interpretation = item.TestInterpretationRaw;
								}
								else
								{
									interpretation = item.TestInterpretationExpert;
								}
							}
						}

						// Only the first substitute with a non-blank interpretation is printed,
						// and the break ends the search. printAntibiotic is not checked for this
						// row.
						if (!string.IsNullOrWhiteSpace(interpretation))
						{
							if (printedColumns % columns == 0)
							{
								printerData.NewLine();
							}

							const float xSpacing = 1f;
							float abxNameXOffset = PrintDataContainer.TwoColumnPagePercentage(xSpacing, printedColumns);
							printerData.AddStringAtPercentPageWidth(theTestResultPenScn, abxNameXOffset, null, abxNameWidth);
							float abxInterpretationXOffset = PrintDataContainer.TwoColumnPagePercentage(1f + totalWidth - 7f, printedColumns);
							printerData.AddStringAtPercentPageWidth(interpretation, abxInterpretationXOffset, null, resizableNoResistanceColumnOfAntibioticWidth - abxNameWidth);
							break;
						}
					}

				}

				printerData.NewLine();
			}

			/// <summary>
			/// Prints each result data field listed in the format, in order. Values come from the
			/// on-screen text boxes or the reader, are turned into display text, and are printed as
			/// a label and value. The antibiotic block is printed right after the organism field,
			/// or after all fields if the organism field is not listed. The matching alert messages
			/// follow when the format enables them.
			/// </summary>
			private static void PrintBottomOfReportFromDataReader(PrintDataContainer printerData, ClinicalReportFormat theClinicalReportFormat, bool thePrintFromScreen, List<TextBox> textBoxes, int theFirstAntibioticTextBoxNumber, TorroTec.Drug[] theClinicalReportDrugs, string[] theTextBoxContents, IDataReader reader, TorroTec.DataField[] theClinicalReportFields, TorroTec.Organism organism, CurrentDrug[] theClinicalReportCurrentDrugs, SpecialBreakpoint[] theClinicalReportSpeciesBreakpoints, CurrentDrug[] theClinicalReportAdditionalBreakpoints, ExpertRule[] theExpertRulesAlerts, int theCurrentPanelNumber, ExpertRule[] theExpertRulesAbxInterpretation, ExpertRule[] theExpertRulesAbxReporting, DataFieldOtherInfo[] theClinicalReportFieldsOtherInfo, int[,] theDrugPanelsSelective)
			{
				bool organismSet;
				int i;
				string TheFieldContents = string.Empty;
				string TheFieldContentsText = string.Empty;
				int[] applicableExpertRules = new int[1];
				organismSet = false;
				int loopTo = Information.UBound(theClinicalReportFormat.DataFieldsResults, 1);
				for (int i1 = 1; i1 <= loopTo; i1++)
				{
					i = theClinicalReportFormat.DataFieldsResults[i1];
					if (thePrintFromScreen)
					{
						int NumberOfDrugs = Information.UBound(theClinicalReportDrugs, 1);
						// A field is mapped to its text box; only non-negative numbers index
						// theTextBoxContents.
						string TheTextBoxNumber = GetTextBoxNumberFromFieldNumber(theClinicalReportFormat.DataFieldsResults[i1], textBoxes, theFirstAntibioticTextBoxNumber, NumberOfDrugs).ToString();
						TheFieldContents = string.Empty;
						if (Conversions.ToDouble(TheTextBoxNumber) >= 0d)
						{
							TheFieldContents = theTextBoxContents[Conversions.ToInteger(TheTextBoxNumber)];
						}
					}
					else
					{
						TheFieldContents = DataFieldContentsText(i, reader, theClinicalReportFields);
					}

					string TheLabelToPrintFromScreen = DynamicTranslator.DataField(theClinicalReportFields[i].Description);
					// The adjusted display text goes into TheFieldContentsText; when it is empty,
					// no line is printed for the field.
					ClinicalReportAdjustFieldValues(reader, TheFieldContents, ref TheFieldContentsText, organism, i, theClinicalReportFields, theClinicalReportDrugs, theClinicalReportCurrentDrugs, theClinicalReportSpeciesBreakpoints, theClinicalReportAdditionalBreakpoints, thePrintFromScreen);
					if (!string.IsNullOrEmpty(TheFieldContentsText))
					{
						switch (theClinicalReportFields[i].dbName ?? "")
						{
							case var case1 when case1 == (CommonFields.Microbiology.Organism ?? ""):
								{
									// The organism line uses " = " between label and value; other
									// fields use five spaces.
									printerData.AddString(TheLabelToPrintFromScreen + " = " + TheFieldContentsText, PrintDataContainer.Justification.Left, Globals.s_clinicalReportFormat.DataFieldsFont.Font, modReports.ShowAllPrecision);
									break;
								}

							default:
								{
									string theOutput = TheLabelToPrintFromScreen + "     " + TheFieldContentsText;
									printerData.AddString(theOutput, PrintDataContainer.Justification.Left, Globals.s_clinicalReportFormat.DataFieldsFont.Font, modReports.ShowAllPrecision);
									break;
								}
						}

						printerData.NewLine();
					}

					// The organism is rebuilt from the unadjusted field contents, matched against
					// the organism table, and given its type before the antibiotics are printed.
					if ((theClinicalReportFields[i].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
					{
						organism.Initialize();
						organism.Code = TheFieldContents;
						CodeLookup.MatchOrganism(ref organism, Globals.s_allOrganismsTable);
						int organismType = organism.TypeValue;
						string organismTypeString = organism.TypeString;
						// The type value and text are refreshed through local copies and written
						// back to the organism.
						CodeLookup.GetOrganismType(ref organismType, ref organismTypeString);
						organism.TypeValue = organismType;
						organism.TypeString = organismTypeString;
						PrintAntibioticResultsFromDataReader(printerData, theClinicalReportFormat.ConditionalAntibioticReporting, thePrintFromScreen, theClinicalReportDrugs, ref applicableExpertRules, theExpertRulesAlerts, theExpertRulesAbxInterpretation, theExpertRulesAbxReporting, theClinicalReportFields, theClinicalReportFieldsOtherInfo, theClinicalReportCurrentDrugs, reader, organism, theCurrentPanelNumber, theDrugPanelsSelective);
						printerData.NewLine();
						organismSet = true;
					}
				}

				if (!organismSet)
				{
					// Without an organism field in the list, results are still printed using the
					// organism found in the first pass.
					PrintAntibioticResultsFromDataReader(printerData, theClinicalReportFormat.ConditionalAntibioticReporting, thePrintFromScreen, theClinicalReportDrugs, ref applicableExpertRules, theExpertRulesAlerts, theExpertRulesAbxInterpretation, theExpertRulesAbxReporting, theClinicalReportFields, theClinicalReportFieldsOtherInfo, theClinicalReportCurrentDrugs, reader, organism, theCurrentPanelNumber, theDrugPanelsSelective);
					printerData.NewLine();
				}

				if (theClinicalReportFormat.PrintClinicalMessage)
				{
					var FitsExpertRuleDefinitions = Array.Empty<bool>();
					// The alert rules are evaluated again from a fresh placeholder, after the
					// antibiotic interpretations have been set.
					applicableExpertRules = new int[1];
					var ExpertRuleTempFlag = default(ExpertRule);
					ExpertRuleTempFlag.Initialize();
					string TempRuleUsageString = "DATA ENTRY";
					var TempIfIncludeAntibioticInReport2 = true;
					var TempIfIncludeAntibioticInReportAndKnowFinishedWithPanels = true;
					modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref TempRuleUsageString, ref theExpertRulesAlerts, ref applicableExpertRules, ref ExpertRuleTempFlag, ref TempIfIncludeAntibioticInReport2, ref theClinicalReportFields, ref theClinicalReportFieldsOtherInfo, reader, null, organism, ref theCurrentPanelNumber, ref theClinicalReportDrugs, ref theClinicalReportCurrentDrugs, ref TempIfIncludeAntibioticInReportAndKnowFinishedWithPanels, ref FitsExpertRuleDefinitions);
					PrintExpertRuleComments(printerData, theExpertRulesAlerts, applicableExpertRules);
				}
			}

			/// <summary>
			/// Prints messages for matched alert rules, starting at index 1 of
			/// applicableExpertRules. Low priority rules print nothing. Medium and high rules print
			/// their translated description and clinical message, each indented four spaces and on
			/// its own line, with one blank line after a rule that printed anything. Priorities
			/// other than these three print nothing.
			/// </summary>
			private static void PrintExpertRuleComments(PrintDataContainer printerData, ExpertRule[] theExpertRulesAlerts, int[] applicableExpertRules)
			{
				int RuleNumber;
				var loopTo = Information.UBound(applicableExpertRules, 1);
				for (RuleNumber = 1; RuleNumber <= loopTo; RuleNumber++)
				{
					ref var ThisRule = ref theExpertRulesAlerts[applicableExpertRules[RuleNumber]];
                    switch (ThisRule.RulePriority.Value)
					{
						case var low when low == ExpertRule.RulePriorities.Low.Value:
							{
								break;
							}

						case var medium when medium == ExpertRule.RulePriorities.Medium.Value:
						case var high when high == ExpertRule.RulePriorities.High.Value:
							{
								bool PrintedRule = false;
                                if (!string.IsNullOrWhiteSpace(theExpertRulesAlerts[applicableExpertRules[RuleNumber]].RuleDescriptionDisplay))
                                {
                                    printerData.AddString("    " + DynamicTranslator.ExpertRule(theExpertRulesAlerts[applicableExpertRules[RuleNumber]].RuleDescriptionDisplay), PrintDataContainer.Justification.Left, null, modReports.ShowAllPrecision);
                                    printerData.NewLine();
                                    PrintedRule = true;
                                }

                                if (!string.IsNullOrWhiteSpace(theExpertRulesAlerts[applicableExpertRules[RuleNumber]].ClinicalReportMessage))
                                {
                                    printerData.AddString("    " + DynamicTranslator.ExpertRule(theExpertRulesAlerts[applicableExpertRules[RuleNumber]].ClinicalReportMessage), PrintDataContainer.Justification.Left, null, modReports.ShowAllPrecision);
                                    printerData.NewLine();
                                    PrintedRule = true;
                                }
                                if (PrintedRule)
								{
									printerData.NewLine();
								}

								break;
							}
					}
				}
			}
		}
}
