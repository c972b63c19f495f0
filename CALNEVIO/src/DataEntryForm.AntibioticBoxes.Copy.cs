/*
 * Drives the antibiotic result text boxes of the data entry form. On entry it builds a list of
 * lines about the focused drug and binds it to CodeValueListBox: name, guideline, potency, then
 * either its breakpoints or its QC range, then any BacTrack alert text. On leaving it checks and
 * normalises the typed result and stores its string and numeric value on the drug's
 * DataEntryCurrentDrugs entry. It then interprets the value against the drug's breakpoints and
 * recomputes the alert codes in Globals.s_bactrackComment, which the next entry into a box reads
 * back. The per-drug arrays are indexed from 1, so a box at list position n maps to slot n + 1.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using COL_Ext;
using DocumentFormat.OpenXml.Spreadsheet;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.FileIO;
using Parakeet;

using CALNEVIO;
using CALNEVIO.Code;
using CALNEVIO.icons;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static CALNEVIO.Globals;
using static CALNEVIO.modAppDomainRoutines;
using static CALNEVIO.modCommonCode;
using static CALNEVIO.modCommonDataBaseRoutines;
using static CALNEVIO.modConfigurationRoutines;
using static CALNEVIO.modLoadDataRoutines;
using static CALNEVIO.modMiscellaneousRoutines;
using static CALNEVIO.modPublicMemoryRoutines;
using static CALNEVIO.modPublicStatisticRoutines;
using static CALNEVIO.modUpgradeRoutines;

using AMR_Engine;
using System.Dynamic;
using TorroTec.Antibiotic_Parser;
using CalnevioResources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
	internal partial class DataEntryForm
		: FormTemplate
	{
		/// <summary>
		/// Builds the help list shown beside the antibiotic box that just took focus. It reads the
		/// alert code left in Globals.s_bactrackComment by earlier leave handling, so the text
		/// reflects the results entered so far.
		/// </summary>
		private void AntibioticsTextBox_Enter(object eventSender, EventArgs eventArgs)
		{
			//Three numbers for each antiobiotic: (1) Position in each array, (2) position along row of antiobiotics, and (3) position in row of exisititng entries
			var instanceTxt = (TextBox)eventSender;
			int localIndex = _antibioticTextBoxes.IndexOf(instanceTxt);
			// The drug arrays start at slot 1 while _antibioticTextBoxes starts at 0, so the first
			// box (index 0) reads drug slot 1.
			int datacolIndex = localIndex + 1;
			//These are the items to be listed below the antibiotic in the listbox
			var localBactrackItems = new List<string>();
			// Entering a box starts a fresh MDG-style entry; the leave handler only rewrites the
			// box when this text begins with "+".
			MadagascarEntry = string.Empty;
            TextBoxGotFocus();
			// The leading blank item and the single-space prefixes indent the drug details under a
			// gap in the list.
			localBactrackItems.Add(string.Empty);
			localBactrackItems.Add(" " + DataEntryDrugs[datacolIndex].DrugName);
			localBactrackItems.Add(" " + DataEntryDrugs[datacolIndex].DrugGuideline);
			if (!string.IsNullOrEmpty(DataEntryDrugs[datacolIndex].DiskPotency))
			{
				localBactrackItems.Add(" " + DataEntryDrugs[datacolIndex].DiskPotency);
			}

			// A normal isolate shows interpretive breakpoints; a QC strain shows the expected QC
			// range instead.
			if (!QCStrainFound)
			{
				//Show the ranges
				var edc = DataEntryCurrentDrugs[datacolIndex];

				localBactrackItems.Add(string.Empty);

				localBactrackItems.Add(CalnevioResources.Breakpoints);

				// The drug's own breakpoint is shown when its type is blank, Human, ECOFF or
				// Intrinsic, or whenever the origin is not Human. Any other type on a human origin
				// falls back to the laboratory default below. The comparison ignores case, so
				// "ecoff" also matches.
				if (string.IsNullOrWhiteSpace(edc.BreakpointType) ||
				    edc.BreakpointType.ToLowerInvariant() == "Human".ToLowerInvariant() ||
				    edc.BreakpointType.ToLowerInvariant() == "ECOFF".ToLowerInvariant() ||
				    edc.BreakpointType.ToLowerInvariant() == "Intrinsic".ToLowerInvariant() ||
				    OriginType.ToLowerInvariant() != "Human".ToLowerInvariant())
				{
					// use breakpoint tyep specife breakpoitns

					var result = FormatBreakpointText(edc, DataEntryDrugs[datacolIndex].TestMethod);

					localBactrackItems.Add(result);
				}
				else
				{
					//use standard
					if (!Laboratory.UseDynamicBreakpoints)
					{
						//Dynamic default breakpoints of otherwise specified breakpoint no available
						var defaultBreakpoint = Globals.s_labDrugs[edc.DrugNumber];

						// A default whose limits are both zero or less counts as not configured,
						// and then no breakpoint line is added.
						if (defaultBreakpoint.HighBreakpointDefault > 0 || defaultBreakpoint.LowBreakpointDefault > 0)
						{
							// display limits
							var edcDefault = edc;
							// Type, host, site, intermediate and SDD fields are blanked so that
							// FormatBreakpointText prints only the default limits, with no type or
							// site label after the tab.
							edcDefault.BreakpointType = string.Empty;
							edcDefault.Host = string.Empty;
							edcDefault.SiteOfInfection = string.Empty;
							edcDefault.HighBreakPoint = defaultBreakpoint.HighBreakpointDefault;
							edcDefault.IntermediateRange = string.Empty;
							edcDefault.SDD_Range = string.Empty;
							edcDefault.LowBreakPoint = defaultBreakpoint.LowBreakpointDefault;

							var result = FormatBreakpointText(edcDefault, DataEntryDrugs[datacolIndex].TestMethod);

							localBactrackItems.Add(result);
						}
					}

				}

				// Additional breakpoints are scanned from slot 1 to the array's upper bound. They
				// can belong to any drug, so each one is matched against this column.
				for (int cnt = 1, loopTo = Information.UBound(DataEntryAdditionalBreakpoints, 1); cnt <= loopTo; cnt++)
				{
					var edcOtherBreakpoints = DataEntryAdditionalBreakpoints[cnt];
					// This uses the same type rule as the primary breakpoint. Entries with a blank
					// type are never skipped, and when the origin is not Human nothing is skipped.
					if (!string.IsNullOrWhiteSpace(edcOtherBreakpoints.BreakpointType))
					{
						if (!(edcOtherBreakpoints.BreakpointType.ToLowerInvariant() == "Human".ToLowerInvariant() ||
						      edcOtherBreakpoints.BreakpointType.ToLowerInvariant() == "ECOFF".ToLowerInvariant() ||
						      edcOtherBreakpoints.BreakpointType.ToLowerInvariant() == "Intrinsic".ToLowerInvariant() ||
						      OriginType.ToLowerInvariant() != "Human".ToLowerInvariant()))
						{
							continue;
						}
					}

					//This is the test for what is shown
					//We have two use two varables, When we have more than one drug to display it goes
					//to the last two drug when we clicked in the row only the last two drug displad
					int edcOtherBreakpointDrugNumber = edcOtherBreakpoints.DrugNumber;
					// Only additional breakpoints whose DrugNumber equals this drug's 1-based slot
					// are listed, so several lines may be added for one drug.
					if (edcOtherBreakpointDrugNumber == datacolIndex)
					{
						var result = FormatBreakpointText(edcOtherBreakpoints, DataEntryDrugs[datacolIndex].TestMethod);
						localBactrackItems.Add(result);
					}
				}
			}
			else
			{
				localBactrackItems.Add(string.Empty);
				// The field number is cast from the enum. A negative value would mean the patient
				// number field is not placed on this form, so the line is left out.
				if (Convert.ToInt16(TextBoxFieldNumber.PatientNumber) >= 0)
				{
					localBactrackItems.Add($" {_standardTextBoxes[Convert.ToInt16(TextBoxFieldNumber.PatientNumber)].Text}");
				}

				// A LowQCBreakpoint below zero means the drug has no QC range (the leave handler
				// uses -1 for this).
				if (DataEntryCurrentDrugs[datacolIndex].LowQCBreakpoint >= 0)
				{
					//bactrack
					localBactrackItems.Add($" {CalnevioResources.QCRange}");
					// A high limit of zero or less means the range is open at the top. For
					// example, low 16 and high 0 shows " >= 16", while low 0.25 and high 1 shows "
					// 0.25 - 1".
					if (DataEntryCurrentDrugs[datacolIndex].HighQCBreakpoint > 0)
					{
                        localBactrackItems.Add(string.Format(" {0} - {1}", DataEntryCurrentDrugs[datacolIndex].LowQCBreakpoint, DataEntryCurrentDrugs[datacolIndex].HighQCBreakpoint));
					}
					else
					{
                        localBactrackItems.Add(string.Format(" >= {0}", DataEntryCurrentDrugs[datacolIndex].LowQCBreakpoint));
					}
				}
				else
				{
					localBactrackItems.Add($" {CalnevioResources.NoQCRangeForThisAntibiotic}");
				}
			}

			//Bactrack
			if (Globals.s_bactrackComment[localIndex + 1] != 0)
			{
				localBactrackItems.Add(string.Empty);
				// The code was set by AntibioticsTextBox_Leave, and zero means no alert.
				// localIndex + 1 and datacolIndex refer to the same slot.
				switch (Globals.s_bactrackComment[datacolIndex])
				{
					case (int)BacTrackType.Unusual:
                        localBactrackItems.Add(CalnevioResources.UnusualAntibiotic);
						localBactrackItems.Add("");
						localBactrackItems.Add(DataEntryDrugs[datacolIndex].DrugCodeDisplay);
                        localBactrackItems.Add(CalnevioResources.ThisAntibioticHasNotBeenTestedBefore);
						break;

					case (int)BacTrackType.NonSusceptible:
						// When every earlier isolate was susceptible (100%), this is the first
						// non-susceptible result; otherwise the result is only marked infrequent.
						if (Globals.s_bacTrackPerctSusceptibleLookup[datacolIndex] == 100)
						{
                            localBactrackItems.Add(CalnevioResources.FirstTimeNonSusceptible);
						}
						else
						{
                            localBactrackItems.Add(CalnevioResources.NonSusceptibleInfrequent);
						}
                        // The percentage is rounded to one decimal place, so 95.46 is shown as
                        // 95.5.
                        localBactrackItems.Add(CalnevioResources.PercentSusceptible + " = " + Math.Round(Globals.s_bacTrackPerctSusceptibleLookup[localIndex + 1], 1).ToInvariant(""));
						// The organism box text is appended so the count reads as tests of that
						// organism.
						if (Convert.ToInt32(TextBoxFieldNumber.Organism) >= 0)
						{
                            localBactrackItems.Add(CalnevioResources.NumberOfTests + " = " + Globals.s_numTestedByDrugLookup[localIndex + 1] + " " + _standardTextBoxes[Convert.ToInt32(TextBoxFieldNumber.Organism)].Text);
						}
						break;

					case (int)BacTrackType.Susceptible:
						// Mirrors the non-susceptible case: 0% susceptible so far makes a
						// susceptible result a first occurrence.
						if (Globals.s_bacTrackPerctSusceptibleLookup[datacolIndex] == 0)
						{
                            localBactrackItems.Add(CalnevioResources.FirstTimeSusceptible);
						}
						else
						{
                            localBactrackItems.Add(CalnevioResources.SusceptibleInfrequent);
						}
                        localBactrackItems.Add(CalnevioResources.PercentSusceptible + " = " + Math.Round(Globals.s_bacTrackPerctSusceptibleLookup[localIndex + 1], 1).ToInvariant(""));
						if (Convert.ToInt32(TextBoxFieldNumber.Organism) >= 0)
						{
                            localBactrackItems.Add(CalnevioResources.NumberOfTests + " = " + Globals.s_numTestedByDrugLookup[localIndex + 1] + " " + _standardTextBoxes[Convert.ToInt32(TextBoxFieldNumber.Organism)].Text);
						}
						break;

					case (int)BacTrackType.OutsideQCRange:
                        localBactrackItems.Add(" " + CalnevioResources.TheResultIsOutOfTheQCRange);
						break;
				}

				// Each alert except a QC failure ends with the note that the result is infrequent
				// in this laboratory.
				if (Globals.s_bactrackComment[datacolIndex] != (int)BacTrackType.OutsideQCRange)
				{
					localBactrackItems.Add(string.Empty);
					localBactrackItems.Add(CalnevioResources.InYourLaboratoryThisIsAnInfrequentResult);
				}
			}

			// The same list object is kept in Tag as well as bound as the data source.
			CodeValueListBox.Tag = localBactrackItems;
			//Needed for preserving resource strings in VMwareXP
			CodeValueListBox.DataSource = localBactrackItems;

		}

		/// <summary>
		/// Format text breakpoinst with optional interpretation type host and site
		/// </summary>
		/// <param name="thisDrug"></param>
		/// <returns></returns>
		private string FormatBreakpointText(CurrentDrug thisDrug, Drug.TestCodes testMethod)
		{
			// Breakpoint limits come first, followed by a tab and then the labels. For example,
			// type "Human", a blank host and site "Urine" give " <limits>\tHuman, Urine".
			var result = $" {FormatBreakpoints(thisDrug.LowBreakPoint, thisDrug.HighBreakPoint, testMethod, thisDrug.BreakpointType, !string.IsNullOrEmpty(thisDrug.SDD_Range))}\t";

			List<string> optionaltext = new List<string>();
			if (!String.IsNullOrWhiteSpace(thisDrug.BreakpointType))
			{
				optionaltext.Add(thisDrug.BreakpointType);
			}
			if (!String.IsNullOrWhiteSpace(thisDrug.Host))
			{
				optionaltext.Add(thisDrug.Host);
			}
			if (!String.IsNullOrWhiteSpace(thisDrug.SiteOfInfection))
			{
				optionaltext.Add(thisDrug.SiteOfInfection);
			}

			result += String.Join(", ", optionaltext);

			// The result is whitespace only when the formatted limits are blank and no type, host
			// or site is set. Only then is the "none" resource shown in brackets.
			if (string.IsNullOrWhiteSpace(result))
			{
                result = string.Format("({0})", CalnevioResources.None);
			}

			return result;
		}

		/// <summary>
		/// Produces one tab-separated row for an AMR_Engine breakpoint. The row holds guideline,
		/// type, host, site and organism code and type, followed by the values that apply.
		/// </summary>
		private string Format_AMR_EngineBreakpoint(Breakpoint bp)
		{
			// When either the R or S limit is set, all four interpretive limits (R, I, SDD, S) are
			// written. Otherwise the ECOFF value is used if set, and if neither is set the text
			// "Method not recommended" takes the place of any value.
			if (bp.R != 0 || bp.S != 0) //AMR_Engine Breakpoint class implicitly converted to decimal is 0 when all breakpoints are blank
			{
				return string.Join("\t", bp.GUIDELINES, bp.BREAKPOINT_TYPE, bp.HOST, bp.SITE_OF_INFECTION, bp.ORGANISM_CODE, bp.ORGANISM_CODE_TYPE, bp.R, bp.I, bp.SDD, bp.S);
			}
			else if (bp.ECV_ECOFF != 0) //AMR_Engine Breakpoint class implicitly converted to decimal is 0 when all breakpoints are blank
			{
				return string.Join("\t", bp.GUIDELINES, bp.BREAKPOINT_TYPE, bp.HOST, bp.SITE_OF_INFECTION, bp.ORGANISM_CODE, bp.ORGANISM_CODE_TYPE, bp.ECV_ECOFF);
			}
			else
			{
				return string.Join("\t", bp.GUIDELINES, bp.BREAKPOINT_TYPE, bp.HOST, bp.SITE_OF_INFECTION, bp.ORGANISM_CODE, bp.ORGANISM_CODE_TYPE, "Method not recommended");
			}
		}

		/// <summary>
		/// Commits the result typed into an antibiotic box and reinterprets it. It then refreshes
		/// the alert codes and the box background and interpretation display.
		/// </summary>
		private void AntibioticsTextBox_Leave(object eventSender, EventArgs eventArgs)
		{
			var instanceTxt = (TextBox)eventSender;
			//Two numbers for each antiobiotic, position in each array and position along row of antiobiotics
			//=======================
			int localIndex = _antibioticTextBoxes.IndexOf(instanceTxt);
			int datacolIndex;
			string locInterpretation = string.Empty;
			string inputValue;

			// A count of 1 or less means no drug beyond slot 0, so nothing is stored or
			// interpreted.
			if (DataEntryDrugs.Count() > 1) // if there is a drug
			{
				// For the MDG laboratory code, an entry starting with "+" has commas turned into
				// decimal points and is converted to a whole number before being put in the box.
				// For example, "+18" becomes "18".
				if (!string.IsNullOrEmpty(MadagascarEntry) && Strings.Left(MadagascarEntry, 1) == "+" && Globals.Laboratory.LaboratoryCode == "MDG")
				{
					_antibioticTextBoxes[localIndex].Text = Conversions.ToShort(MadagascarEntry.Replace(",", ".")).ToString();
					MadagascarEntry = string.Empty;
				}

				datacolIndex = localIndex + 1;
				inputValue = _antibioticTextBoxes[localIndex].Text;
				float drugTestResultValue;
				var testMethodCode = (int)DataEntryDrugs[datacolIndex].TestMethod;
				string raw_test_result = inputValue;

				// CheckValidAntibioticResult may rewrite inputValue by reference. On a rejected
				// value the box and its label are cleared and focus is put back, so the user stays
				// on the box and nothing is stored.
				if (!CheckValidAntibioticResult(ref inputValue, testMethodCode))
				{
					_antibioticTextBoxes[localIndex].Text = string.Empty;
					_antibioticInterpretationLabels[localIndex].Text = string.Empty;
					((TextBox)eventSender).Focus();
					return;
				}

				// Shows the normalised form in the box only when validation changed the text.
				if (raw_test_result != inputValue)
				{
					_antibioticTextBoxes[localIndex].Text = inputValue;
					//Finding value removed: we accept whatever result given and does not fix value now (see bug  66591)
					//picklist takes care of making sure wrong result do not get entered in the first place because each result must be in picklist
				}

				// A ref to the array slot means the assignments below, and the ref arguments to
				// the analysis routines, update the stored drug entry itself.
				ref var refEntryCurrentDrug = ref DataEntryCurrentDrugs[datacolIndex];
				refEntryCurrentDrug.TestResultString = _antibioticTextBoxes[localIndex].Text;
				// GetDrugResultValue can rewrite TestResultString by reference, so the box is
				// refreshed from it after the call.
				drugTestResultValue = modAnalysisRoutines.GetDrugResultValue(ref refEntryCurrentDrug.TestResultString, DataEntryDrugs[datacolIndex].TestMethod);
				_antibioticTextBoxes[localIndex].Text = refEntryCurrentDrug.TestResultString;
				refEntryCurrentDrug.TestResultValue = drugTestResultValue;

				// A numeric value of zero skips interpretation, which leaves locInterpretation
				// empty and clears TestInterpretationRaw below.
				if (drugTestResultValue != 0)
				{
					// Origin "h" with a drug code not starting "X_" applies the breakpoint-type
					// rule used in the enter handler. Other origins or "X_" drugs take the
					// unfiltered path further down.
					if (DataEntryOrigin == "h" && !DataEntryDrugs[datacolIndex].DrugCodeComplete.StartsWith("X_"))
					{
						if(String.IsNullOrWhiteSpace(refEntryCurrentDrug.BreakpointType) ||
						    refEntryCurrentDrug.BreakpointType.ToLowerInvariant() == "Human".ToLowerInvariant() ||
						    refEntryCurrentDrug.BreakpointType.ToLowerInvariant() == "ECOFF".ToLowerInvariant() ||
						    refEntryCurrentDrug.BreakpointType.ToLowerInvariant() == "Intrinsic".ToLowerInvariant() ||
						    OriginType.ToLowerInvariant() != "Human".ToLowerInvariant())
						{
							
							// The final flag tells GetRawInterpretation whether an SDD range is
							// defined for this breakpoint.
							locInterpretation = modAnalysisRoutines.GetRawInterpretation(ref drugTestResultValue, ref refEntryCurrentDrug.TestResultString, DataEntryDrugs[datacolIndex].TestMethod, ref refEntryCurrentDrug.LowBreakPoint, ref refEntryCurrentDrug.HighBreakPoint, refEntryCurrentDrug.BreakpointType, !string.IsNullOrEmpty(refEntryCurrentDrug.SDD_Range));
						}
						else
						{
							//use standard
							if (!Laboratory.UseDynamicBreakpoints)
							{
								//Dynamic default breakpoints of otherwise specified breakpoint no available
								var defaultBreakpoint = Globals.s_labDrugs[datacolIndex];
								// Interprets against the laboratory default only if one of its
								// limits is above zero; otherwise the primary interpretation stays
								// empty.
								if (defaultBreakpoint.HighBreakpointDefault > 0 || defaultBreakpoint.LowBreakpointDefault > 0)
								{
									locInterpretation = modAnalysisRoutines.GetRawInterpretation(ref drugTestResultValue,
									                                                             ref refEntryCurrentDrug.TestResultString,
									                                                             DataEntryDrugs[datacolIndex].TestMethod,
									                                                             ref defaultBreakpoint.LowBreakpointDefault, ref defaultBreakpoint.HighBreakpointDefault,
									                                                             string.Empty, false);
								}
							}
						}

						// Each matching additional breakpoint adds one more interpretation.
						// Results are joined with commas, so "S" followed by "R" gives "S,R".
						for (int cnt = 1, loopTo = Information.UBound(DataEntryAdditionalBreakpoints, 1); cnt <= loopTo; cnt++)
						{
							ref var refAdditionalBreakpoint = ref DataEntryAdditionalBreakpoints[cnt];
							if (refAdditionalBreakpoint.DrugNumber == datacolIndex)
							{
								//there may be many (HAQ can display 4)
								if (!string.IsNullOrWhiteSpace(refAdditionalBreakpoint.BreakpointType) &&
								    !(refAdditionalBreakpoint.BreakpointType.ToLowerInvariant() == "Human".ToLowerInvariant() ||
								      refAdditionalBreakpoint.BreakpointType.ToLowerInvariant() == "ECOFF".ToLowerInvariant() ||
								      refAdditionalBreakpoint.BreakpointType.ToLowerInvariant() == "Intrinsic".ToLowerInvariant() ||
								      OriginType.ToLowerInvariant() != "Human".ToLowerInvariant()))
								{
									continue;
								}

								// A comma is added only when something is already present, so an
								// empty primary result does not start the list with a comma.
								if (!String.IsNullOrEmpty(locInterpretation))
								{
									locInterpretation += ",";
								}

								locInterpretation += modAnalysisRoutines.GetRawInterpretation(ref drugTestResultValue,
								                                                              ref refAdditionalBreakpoint.TestResultString,
								                                                              DataEntryDrugs[datacolIndex].TestMethod,
								                                                              ref refAdditionalBreakpoint.LowBreakPoint, ref refAdditionalBreakpoint.HighBreakPoint,
								                                                              refAdditionalBreakpoint.BreakpointType, !string.IsNullOrEmpty(refAdditionalBreakpoint.SDD_Range));
							}
						}
					}
					else
					{
						// Here the primary breakpoint is always used, whatever its type, and every
						// additional breakpoint for this drug is appended with no type filter.
						locInterpretation = modAnalysisRoutines.GetRawInterpretation(ref drugTestResultValue,
							ref refEntryCurrentDrug.TestResultString,
							DataEntryDrugs[datacolIndex].TestMethod,
							ref refEntryCurrentDrug.LowBreakPoint, ref refEntryCurrentDrug.HighBreakPoint,
							refEntryCurrentDrug.BreakpointType, !string.IsNullOrEmpty(refEntryCurrentDrug.SDD_Range));
						for (int cnt = 1, loopTo1 = Information.UBound(DataEntryAdditionalBreakpoints, 1); cnt <= loopTo1; cnt++)
						{
							ref var refAdditionalBreakpoint = ref DataEntryAdditionalBreakpoints[cnt];
							if (refAdditionalBreakpoint.DrugNumber == datacolIndex)
							{
								//there may be many (HAQ can display 4)
								if (!String.IsNullOrEmpty(locInterpretation))
								{
									locInterpretation += ",";
								}

								//procedure fast and by ref
								locInterpretation += modAnalysisRoutines.GetRawInterpretation(ref drugTestResultValue,
								                                                              ref refAdditionalBreakpoint.TestResultString,
								                                                              DataEntryDrugs[datacolIndex].TestMethod,
								                                                              ref refAdditionalBreakpoint.LowBreakPoint, ref refAdditionalBreakpoint.HighBreakPoint,
								                                                              refAdditionalBreakpoint.BreakpointType, !string.IsNullOrEmpty(refAdditionalBreakpoint.SDD_Range));
							}
						}
					}
				}

				// Saves the combined text, which may be empty, so that the BacTrack loop below can
				// read it for this drug.
				refEntryCurrentDrug.TestInterpretationRaw = locInterpretation;

				if (!QCStrainFound)
				{
					// Only this drug's alert is reset to 0 first. The loop then re-checks every
					// drug that has a result, but it only ever sets codes, so an alert on another
					// drug that meets no condition keeps its earlier value.
					if (UsingBacTrack)
					{
						Globals.s_bactrackComment[datacolIndex] = 0;
						// The loop runs from slot 1 to the upper bound inclusive, so the last drug
						// is included.
						for (int d = 1, loopTo2 = Information.UBound(DataEntryCurrentDrugs, 1); d <= loopTo2; d++) //do not exclue first or last
						{
							if (!string.IsNullOrEmpty(DataEntryCurrentDrugs[d].TestResultString))
							{
								// The divisor is cast to double so the percentage keeps its
								// fraction. For example, 3 tests out of 200 isolates give 1.5%,
								// which is Unusual when the threshold is 2 or more. The Unusual
								// check comes first and takes priority over the interpretation
								// checks.
								if (Globals.s_numTestedByDrugLookup[d] / (double)Globals.s_numIsolatesByOrganismRISLookup * 100d <= Globals.s_analysisAlerts.BacTrackUncommonPerct[(int)Globals.IntervalType.PerctAboveBelow])
								{
									Globals.s_bactrackComment[d] = (int)BacTrackType.Unusual;
								}
								else
								{
									// A null interpretation is treated as empty, so it matches no
									// case and leaves the alert unchanged.
									var matchExpr = DataEntryCurrentDrugs[d].TestInterpretationRaw ?? "";
									switch (matchExpr)
									{
										case "I?":
										case "NS":
										case "R?":
										case "SDD":
										case "NS?":
										case "SDD?":
										case "I":
										case "R":
											// Every non-susceptible form, with or without "?", is
											// flagged when 90% or more of earlier results were
											// susceptible.
											if (Globals.s_bacTrackPerctSusceptibleLookup[d] >= 90)
											{
												Globals.s_bactrackComment[d] = (int)BacTrackType.NonSusceptible;
											}
											break;

										case "S?":
										case "S":
											// A susceptible result is flagged when 10% or fewer of
											// earlier results were susceptible.
											if (Globals.s_bacTrackPerctSusceptibleLookup[d] <= 10)
											{
												Globals.s_bactrackComment[d] = (int)BacTrackType.Susceptible;
											}
											break;
									}
								}
							}
						}
					}
				}
				else if (DataEntryCurrentDrugs[datacolIndex].LowQCBreakpoint >= 0 && drugTestResultValue > 0) //-1 no QC range
				{
					// Below the low limit is out of range, and above the high limit is out of
					// range only when the high limit is positive. For example, with low 0.25 and
					// high 1, a value of 2 is flagged; with high 0, any value of at least 0.25
					// passes.
					if (drugTestResultValue < DataEntryCurrentDrugs[datacolIndex].LowQCBreakpoint || (DataEntryCurrentDrugs[datacolIndex].HighQCBreakpoint > 0 && drugTestResultValue > DataEntryCurrentDrugs[datacolIndex].HighQCBreakpoint))
					{
						Globals.s_bactrackComment[datacolIndex] = (int)BacTrackType.OutsideQCRange;
					}
					else
					{
						Globals.s_bactrackComment[datacolIndex] = 0;
					}
				}
				else
				{
					Globals.s_bactrackComment[datacolIndex] = 0;
				}

				// Passes 0 instead of this drug's slot when expert rules are on. A local variable
				// is used because the parameter is passed by ref.
				if (Globals.s_ifUseExpertRulesDataEntry)
				{
					int localIndexForAll = 0;
					AdjustAntibioticBackgroundAndInterpretation(ref localIndexForAll, false);
				}
				else
				{
					AdjustAntibioticBackgroundAndInterpretation(ref datacolIndex, false);
				}
			}
		}



		/// <summary>
		/// Copies the organism name into the serotype field of the form. It stops after the first
		/// field whose database name matches Serotype in any case.
		/// </summary>
		private void CheckSalmonella(ref string locOrganismName)
		{
			for (int i = 1, loopTo = Information.UBound(DataEntryFields, 1); i <= loopTo; i++)
			{
				if (DataEntryFields[i].dbName.NullSafeUpperInvariant() ==
					CommonFields.Microbiology.Serotype)
				{
					for (int cnt = 1, loopTo1 = DataEntryFieldList.Count; cnt <= loopTo1; cnt++)
					{
						// Controls are linked to their field by Tag, compared using Visual Basic
						// object equality with the field index i.
						if (Conversions.ToBoolean(Operators.CompareObjectEqual(DataEntryFieldList[cnt].Tag, i, false)))
						{
							// The name is cut to the control's MaxLength, so "Salmonella
							// Typhimurium" in a 10-character box becomes "Salmonella".
							DataEntryFieldList[cnt].Text = Strings.Left(locOrganismName, DataEntryFieldList[cnt].MaxLength);
						}
					}

					break;
				}
			}
		}

	}

}
