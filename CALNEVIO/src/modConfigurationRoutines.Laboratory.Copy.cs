/*
 * Sets up the laboratory configuration state held in `Globals`. The code derives country and
 * laboratory codes from the configuration file name, merges user-defined and predefined expert
 * rules, loads code lists for each data field, and converts a laboratory's antibiotic list to
 * EUCAST. It also re-applies the selected UI languages, fills the fixed organism profile names and
 * resets every laboratory setting to defaults. Nearly all arrays here are 1-based, with slot 0
 * left unused, so counts come from `UBound`. `InitializeLaboratory` writes profile slots 21 to 30,
 * so `s_profileNames` must already hold 31 slots, as `SetProfileNames` creates.
 */
#nullable disable warnings
using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.Properties;
using TorroTec_Resources = TorroTec.TorroTec_Resources.Resources;
using static CALNEVIO.modAnalysisRoutines;
using static CALNEVIO.modAnalysisRoutines.ExpertRules;

namespace CALNEVIO
{
	internal static partial class modConfigurationRoutines
	{
		/// <summary>
		/// Reads the codes from `Globals.Laboratory.ConfigurationFile`, not from a parameter. It
		/// returns the laboratory code and hands back the country code through `outputCountryCode`.
		/// `countryName` is overwritten only when `CountryList` has a matching code; otherwise the
		/// caller's value stays as it was.
		/// </summary>
		private static string GetCountryAndLabCodesFromConfigFileName(string configFileType, ref string outputCountryCode, ref string countryName)
		{
			// Parse the configuration file name to extract the country and laboratory codes
			var dotPosition = (Strings.InStr(Globals.Laboratory.ConfigurationFile, ".", CompareMethod.Binary));
			var countryCode = string.Empty;
			var laboratoryCode = string.Empty;
			string result;

			// `InStr` is 1-based and returns 0 when there is no dot. Any dot before position 6
			// leaves both codes empty, and so does a missing dot.
			if (dotPosition >= 6)
			{
				// The country code is the text from position 4 up to the dot, padded with spaces
				// and cut to three characters. For "abcUSA.001" the dot is at 7, so `Mid` takes
				// three characters and gives "USA". For "abcUS.X" the dot is at 6, which gives
				// "US" and then "US " after padding.
				countryCode = Strings.Left(Strings.Mid(Globals.Laboratory.ConfigurationFile, 4, dotPosition - 4) + Strings.Space(3), 3).NullSafeUpperInvariant();
				if ((configFileType == "DOS"))
				{
					// Convert the DOS country code to its corresponding Windows code
					var theLabCountryCode = Globals.Laboratory.CountryCode;
					var theLabCountryName = Globals.Laboratory.CountryName;
					// For "DOS" files, the code parsed from the name is replaced by the value
					// returned from the lab's stored country code and name. Both of those are
					// passed by reference and written back into `Globals.Laboratory`, because
					// properties cannot be passed by `ref`.
					countryCode = modLang.OldUpdateCountryCode(ref theLabCountryCode, ref theLabCountryName);
					Globals.Laboratory.CountryCode = theLabCountryCode;
					Globals.Laboratory.CountryName = theLabCountryName;
				}

				// Everything after the first dot becomes the laboratory code, upper-cased. For
				// "abcUSA.001" this is "001".
				laboratoryCode = (Strings.Mid(Globals.Laboratory.ConfigurationFile, dotPosition + 1).NullSafeUpperInvariant());
			}

			result = laboratoryCode;

			outputCountryCode = countryCode;
			// When the name was too short, `countryCode` is empty, so the lookup compares against
			// an empty code.
			var country = CountryList
				.FirstOrDefault(c => (c.Item2 ?? "") == (countryCode ?? ""));
			if (country != null)
			{
				countryName = country.Item1;
			}

			return result;
		}

		/// <summary>
		/// Rebuilds `s_expertRulesAlertCombined` as user-defined rules followed by predefined
		/// rules, both kept 1-based. It must run again whenever either source array changes,
		/// because it copies entries rather than linking to them.
		/// </summary>
		public static void ResetExpertRulesCombined()
		{
			// The upper bound becomes the sum of both upper bounds. With 3 user rules and 2
			// predefined rules, the array has length 6: index 0 is unused, 1 to 3 hold user rules
			// and 4 to 5 hold predefined rules.
			Globals.s_expertRulesAlertCombined = new ExpertRule[Information.UBound(Globals.s_expertRulesUserDefined, 1) + Information.UBound(Globals.s_expertRulesPreDefined, 1) + 1];

			// This only happens when both source arrays hold nothing beyond slot 0, as they do
			// after `InitializeLaboratory`. The single slot is then given initialized contents.
			if (Information.UBound(Globals.s_expertRulesAlertCombined, 1) == 0)
			{
				Globals.s_expertRulesAlertCombined[0] = default;
				Globals.s_expertRulesAlertCombined[0].Initialize();
			}
			else
			{
				int userDefinedCount = Information.UBound(Globals.s_expertRulesUserDefined, 1);
				for (int ruleIndex = 1; ruleIndex <= userDefinedCount; ruleIndex++)
					Globals.s_expertRulesAlertCombined[ruleIndex] = Globals.s_expertRulesUserDefined[ruleIndex];

				int preDefinedCount = Information.UBound(Globals.s_expertRulesPreDefined, 1);
				for (int ruleIndex = 1; ruleIndex <= preDefinedCount; ruleIndex++)
					Globals.s_expertRulesAlertCombined[Information.UBound(Globals.s_expertRulesUserDefined, 1) + ruleIndex] = Globals.s_expertRulesPreDefined[ruleIndex];
			}
		}

		/// <summary>
		/// Calls `RetrieveUserCodes` for every non-antibiotic data field, from 1 to
		/// `s_numLabDataFieldsWithoutAbx`. The codes, the no-codes flag and the file-not-found flag
		/// it returns are discarded here.
		/// </summary>
		private static void ReadValidCodes(ref string configFilePath, ref string configFileName)
		{
			int loopTo = Globals.s_numLabDataFieldsWithoutAbx;
			DictionaryEntry[] FieldCodes = new DictionaryEntry[1];
			for (int fieldIndex = 1; fieldIndex <= loopTo; fieldIndex++)
			{
				bool NoCodes = false;
				bool FileNotFound = false;
				// Both flags start as false again for each field, while the one `FieldCodes`
				// buffer is shared across calls.
				RetrieveUserCodes(ref fieldIndex, ref Globals.s_labDataFields, ref configFilePath, ref configFileName, ref FieldCodes, ref NoCodes, ref FileNotFound);
			}
		}

		/// <summary>
		/// Moves every non-EUCAST antibiotic of the chosen configuration to EUCAST after two Yes/No
		/// prompts. Disk tests keep their potency when the antibiotics table marks that potency as
		/// EUCAST. Otherwise a EUCAST potency from the table is proposed as a new antibiotic, and
		/// the original is listed as not recommended. MIC and ETest entries only get the guideline
		/// switched. Changes are saved only on the second Yes.
		/// </summary>
		public static bool UpdateLabEUCAST(ref string TheConfigFilePath, ref string TheConfigFileName)
		{
			string newDrugCodeComplete, potency, drugCode, newDrugNameComplete;
			string[] DrugCodes = null;
			string[] ComparableDrugNames = null;
			int[] ExceededMaximums = null;
			string ExceededMaximumsText = string.Empty;
			string MessageText;
			bool retValue = true;

			MessageText = TorroTec_Resources.ThisRoutineWillUpdateYourAntibioticConfigurationAccordingToEucastMethodsAndBreakpoints + "\r\r";
			MessageText = MessageText + TorroTec_Resources.PleaseBackupYourCurrentLaboratoryConfigurationBeforeProceeding + "\r";
			MessageText = MessageText + TorroTec_Resources.LaboratoryConfiguration + ":  " + Globals.s_applicationConfigPath + TheConfigFileName + "\r\r";
			MessageText = MessageText + TorroTec_Resources.DoYouWantToUpdateTheAntibiotics + "\r";

			// Answering No skips everything, and the method returns without reading or changing
			// the configuration.
			if ((MessageBox.Show(MessageText, TorroTec_Resources.UpdateLaboratoryToEucast, MessageBoxButtons.YesNo) == DialogResult.Yes))
			{
				// `ReadConfigurationFile` takes no path, so the chosen path and file name are
				// stored in the globals before it is called.
				Globals.s_applicationConfigPath = TheConfigFilePath;
				Globals.Laboratory.ConfigurationFile = TheConfigFileName;
				ReadConfigurationFile(false, false);
				// The three working lists start with only the unused slot 0, so an upper bound of
				// 0 means "empty" in the checks after the loop.
				Array.Resize(ref DrugCodes, 1);
				Array.Resize(ref ComparableDrugNames, 1);
				Array.Resize(ref ExceededMaximums, 1);
				var valueDataView = new DataView(Globals.s_antibioticsTable);
				int loopTo = Information.UBound(Globals.s_labDrugs, 1);
				for (int drugIndex = 1; drugIndex <= loopTo; drugIndex++)
				{
					ref var drug = ref Globals.s_labDrugs[drugIndex];
					// Drugs already on EUCAST are left alone. Test methods other than Disk, MIC
					// and ETest fall through the switch unchanged.
					if (drug.DrugGuideline != "EUCAST")
					{
						switch (Globals.s_labDrugs[drugIndex].TestMethod)
						{
							case TorroTec.Drug.TestCodes.Disk:
								{
									drugCode = Globals.s_labDrugs[drugIndex].DrugCode;
									potency = Globals.s_labDrugs[drugIndex].DiskPotency;
									// Values are escaped before going into the `DataView` filter,
									// so a quote in a code or potency does not break the
									// expression.
									valueDataView.RowFilter = $"[CALNEVIO_ABX_CODE] = '{drugCode.EscapeRowFilterTerm()}' AND [POTENCY] = '{potency.EscapeRowFilterTerm()}'";
									// When the table has no row for this code and potency, the
									// drug is not changed at all.
									if (valueDataView.Count != 0)
									{
										// The antibiotics table contains the current Drug Code + Disk Potency

										if (DatabaseHelper.NullSafeBool(valueDataView[0]["EUCAST"]))
										{
											var currentDrugCode = drug.DrugCode;
											var currentTestMethod = drug.TestMethod;
											var currentPotency = drug.DiskPotency;
											var eucastGuideline = "EUCAST";
											const bool withGuideline = true;
											var proposedEucastDrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(currentDrugCode, eucastGuideline, currentTestMethod, currentPotency, withGuideline);
											// If another lab drug already carries the EUCAST form
											// of this code, switching this one would create a
											// duplicate `DrugCodeComplete`, so it is skipped.
											// `Skip(1)` leaves out the unused slot 0.
											if (Globals.s_labDrugs.Skip(1).Any(d => (d.DrugCodeComplete ?? "") == (proposedEucastDrugCodeComplete ?? "")))
											{
												// The EUCAST drug code already exists--do nothing
												continue;
											}

											// No breakpoints have changed: just update the guideline for this drug
											drug.DrugGuideline = "EUCAST";
											var updateWithGuideline = true;
											drug.DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(drug.DrugCode, drug.DrugGuideline, drug.TestMethod, drug.DiskPotency, updateWithGuideline);
										}
										else
										{
											// The current potency is not marked EUCAST, so the
											// table is searched for any EUCAST row of the same
											// antibiotic code.
											valueDataView.RowFilter = $"[CALNEVIO_ABX_CODE] ='{drugCode.EscapeRowFilterTerm()}' AND [EUCAST] = 1";
											if (valueDataView.Count != 0)
											{
												// No EUCAST for the current disk potency
												Array.Resize(ref ExceededMaximums, Information.UBound(ExceededMaximums, 1) + 1 + 1);
												ExceededMaximums[Information.UBound(ExceededMaximums, 1)] = drugIndex;
												// The first EUCAST row found supplies the proposed
												// potency. If several EUCAST potencies exist, only
												// that one is used.
												potency = DatabaseHelper.NullSafeString(valueDataView[0]["POTENCY"]);
												var newCodeGuideline = "EUCAST";
												const bool newCodeWithGuideline = true;
												newDrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(drug.DrugCode, newCodeGuideline, drug.TestMethod, potency, newCodeWithGuideline);
												var newNameGuideline = "EUCAST";
												newDrugNameComplete = modConfigurationRoutines.MakeDrugNameComplete(ref drug.DrugName, ref newNameGuideline, ref drug.TestMethod, ref potency);

												// Be sure this new drug code does not already exist for the drug
												var isNewDrugCode = true;
												int labDrugCount = Information.UBound(Globals.s_labDrugs, 1);
												for (int otherIndex = 1; otherIndex <= labDrugCount; otherIndex++)
												{
													if ((Globals.s_labDrugs[otherIndex].DrugCodeComplete ?? "") == (newDrugCodeComplete ?? ""))
													{
														isNewDrugCode = false;
														break;
													}
												}

												if (isNewDrugCode)
												{
													var loopTo3 = Information.UBound(DrugCodes, 1);
													for (int codeIndex = 1; codeIndex <= loopTo3; codeIndex++)
													{
														if ((DrugCodes[codeIndex] ?? "") == (newDrugCodeComplete ?? ""))
														{
															isNewDrugCode = false;
															break;
														}
													}
												}

												if (isNewDrugCode)
												{
													Array.Resize(ref DrugCodes, Information.UBound(DrugCodes, 1) + 1 + 1);
													Array.Resize(ref ComparableDrugNames, Information.UBound(ComparableDrugNames, 1) + 1 + 1);
													DrugCodes[Information.UBound(DrugCodes, 1)] = newDrugCodeComplete;
													ComparableDrugNames[Information.UBound(ComparableDrugNames, 1)] = newDrugNameComplete;
												}
											}
										}
									}

									break;
								}

							case TorroTec.Drug.TestCodes.MIC:
							case TorroTec.Drug.TestCodes.ETest:
								{
									var methodDrugCode = drug.DrugCode;
									var methodTestMethod = drug.TestMethod;
									var methodPotency = drug.DiskPotency;
									var methodGuideline = "EUCAST";
									const bool methodWithGuideline = true;

									// MIC and ETest codes are also built with `DiskPotency`, so
									// whatever that field holds becomes part of the complete code.
									var proposedEucastDrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(methodDrugCode, methodGuideline, methodTestMethod, methodPotency, methodWithGuideline);
									if (!Globals.s_labDrugs.Skip(1).Any(d => (d.DrugCodeComplete ?? "") == (proposedEucastDrugCodeComplete ?? "")))
									{
										drug.DrugGuideline = "EUCAST";
										var updateWithGuideline = true;
										drug.DrugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(drug.DrugCode, drug.DrugGuideline, drug.TestMethod, drug.DiskPotency, updateWithGuideline);
									}

									break;
								}
						}
					}
				}

				ExceededMaximumsText = string.Empty;
				// Builds the warning section from the recorded indexes. It uses each drug's
				// current `DrugNameComplete`, which is unchanged because those drugs were not
				// modified.
				if (Information.UBound(ExceededMaximums, 1) > 0)
				{
					ExceededMaximumsText = TorroTec_Resources.EucastDoesNotRecommendTheUseOfTheFollowingDiskPotencies + "\r";
					ExceededMaximumsText = ExceededMaximumsText + TorroTec_Resources.CALNEVIOWillNotChangeTheBreakpointsForTheseAntibiotics + "\r\r";
					int loopTo5 = Information.UBound(ExceededMaximums, 1);
					for (int exceededIndex = 1; exceededIndex <= loopTo5; exceededIndex++)
					{
						ExceededMaximumsText = ExceededMaximumsText + Globals.s_labDrugs[ExceededMaximums[exceededIndex]].DrugNameComplete + "\r";
					}

					ExceededMaximumsText += "\r\r";
				}

				MessageText = string.Empty;
				// For each proposed code, the lab antibiotic list grows by one, and the panel and
				// profile matrices grow one column to match.
				if (Information.UBound(DrugCodes, 1) > 0)
				{
					MessageText = TorroTec_Resources.EucastRecommendsTheDiskPotenciesIndicatedBelow + "  ";
					MessageText = MessageText + TorroTec_Resources.TheseAntibioticsWillBeAddedToYourAntibioticList + "\r\r";
					int loopTo6 = Information.UBound(DrugCodes, 1);
					for (int codeIndex = 1; codeIndex <= loopTo6; codeIndex++)
					{
						Array.Resize(ref Globals.s_labDrugs, Information.UBound(Globals.s_labDrugs, 1) + 1 + 1);
						Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].Initialize();
						{
							var source = Globals.s_drugPanels;
							// `Array.Copy` treats a 2-D array as flat row-major storage, so each
							// row is copied separately at its own offset. Going from 21×5 to 21×6,
							// row 2 copies 5 values from offset 10 to offset 12, and the new last
							// column stays 0.
							Globals.s_drugPanels = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
							if (source != null)
							{
								for (int row = 0; row <= source.Length / source.GetLength(1) - 1; row++)
									Array.Copy(source, row * source.GetLength(1), Globals.s_drugPanels, row * Globals.s_drugPanels.GetLength(1), Math.Min(source.GetLength(1), Globals.s_drugPanels.GetLength(1)));
							}
						}

						{
							var source = Globals.s_drugPanelsSelective;
							// Same row-by-row widening for the selective panels, which have 21
							// rows.
							Globals.s_drugPanelsSelective = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
							if (source != null)
							{
								for (int row = 0; row <= source.Length / source.GetLength(1) - 1; row++)
									Array.Copy(source, row * source.GetLength(1), Globals.s_drugPanelsSelective, row * Globals.s_drugPanelsSelective.GetLength(1), Math.Min(source.GetLength(1), Globals.s_drugPanelsSelective.GetLength(1)));
							}
						}

						{
							var source = Globals.s_profileDrugs;
							// Same widening for the profile matrix, which has 31 rows.
							Globals.s_profileDrugs = new int[31, Information.UBound(Globals.s_labDrugs, 1) + 1];
							if (source != null)
							{
								for (int row = 0; row <= source.Length / source.GetLength(1) - 1; row++)
									Array.Copy(source, row * source.GetLength(1), Globals.s_profileDrugs, row * Globals.s_profileDrugs.GetLength(1), Math.Min(source.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
							}
						}

						// Only `DrugCodeComplete` is filled on the new entry. The rest stays as
						// `Initialize` left it.
						Globals.s_labDrugs[Information.UBound(Globals.s_labDrugs, 1)].DrugCodeComplete = DrugCodes[codeIndex];
						MessageText = MessageText + ComparableDrugNames[codeIndex] + "\r";
					}

					MessageText += "\r\r";
				}

				// Runs after the guideline changes and additions, so the new and renamed entries
				// are already in `s_labDrugs` when it is called.
				UpdateBreakpoints();
				MessageText = ExceededMaximumsText + MessageText + TorroTec_Resources.DoYouWantToSaveTheChanges;
				// Answering No here does not save, but the changes to the in-memory globals made
				// above are not reverted either.
				if ((MessageBox.Show(MessageText, TorroTec_Resources.UpdateLaboratoryToEucast, MessageBoxButtons.YesNo) == DialogResult.Yes))
				{
					SaveConfigurationFile(false);
					if (AskReviewConfiguration())
					{
						// The laboratory form is shown modally and parented to the open main form
						// when one exists; `FirstOrDefault` gives null otherwise.
						var parentForm = Application.OpenForms.OfType<CALNEVIO_MainForm>().FirstOrDefault();
						using (var frmLaboratory = new ModifyLaboratory())
							FormHelper.ShowModalChild(parentForm, frmLaboratory, false, FormStartPosition.CenterParent);
					}
				}
			}

			// `retValue` is never changed, so the method returns true in every path, including
			// when the user declines.
			return retValue;
		}

		/// <summary>
		/// Re-applies the language settings across all lookups. Code lists are reset first, then
		/// each translator gets its culture from the saved settings. The specimen list is reloaded,
		/// drug display names are rebuilt from their English names, and every expert rule set and
		/// the output format names are translated again.
		/// </summary>
		public static void SetGlobalVariablesWithLanguage()
		{
			DepartmentTypes.ResetLanguage();
			PatientTypes.ResetLanguage();
			LocationTypes.ResetLanguage();
			AnimalSpecies.ResetLanguage();
			AnimalSpeciesGroup.ResetLanguage();
			AnimalTypes.ResetLanguage();
			SexCategories.ResetLanguage();
			SpecimenReasons.ResetLanguage();
			OrganismTypeCodes.ResetLanguage();
			MarketCategories.ResetLanguage();

			// Each area has its own saved culture code, so data fields, antibiotics, countries,
			// organisms and the other areas can use different languages.
			DynamicTranslator.SetDataFieldsCulture(Properties.Settings.Default.DataFieldsCultureCode);
			DynamicTranslator.SetAntibioticsCulture(Properties.Settings.Default.AntibioticsCultureCode);
			DynamicTranslator.SetCountriesCulture(Properties.Settings.Default.CountriesCultureCode);
			DynamicTranslator.SetExpertRulesCulture(Properties.Settings.Default.ExpertRulesCultureCode);
			DynamicTranslator.SetOrganismsLanguage(Properties.Settings.Default.OrganismsCultureCode);
			DynamicTranslator.SetCodeListLanguage(Properties.Settings.Default.CodeListsCultureCode);
			DynamicTranslator.SetReportsLanguage(Properties.Settings.Default.ReportsCultureCode);
			SpecimenTranslator.SetSpecimenLanguage(Properties.Settings.Default.SpecimensCultureCode);

			// The specimen list is reloaded after `SetSpecimenLanguage`, so it is built with the
			// specimen language just set.
			CALNEVIO_Main.LoadSpecimenList();

			int loopTo = Information.UBound(Globals.s_labDrugs, 1);
			for (int drugIndex = 1; drugIndex <= loopTo; drugIndex++)
			{
				ref var drug = ref Globals.s_labDrugs[drugIndex];
				// Names are always translated from `DrugNameEnglish`, never from the current
				// `DrugName`, so switching languages repeatedly does not chain one translation
				// onto another.
				drug.DrugName = DynamicTranslator.Antibiotic(drug.DrugNameEnglish);
				drug.DrugNameComplete = modConfigurationRoutines.MakeDrugNameComplete(ref drug.DrugName, ref drug.DrugGuideline, ref drug.TestMethod, ref drug.DiskPotency);
			}

			// All five expert rule arrays are translated one by one. The combined array is
			// translated too, because it holds copies rather than references to the other two.
			ExpertRules.TranslateExpertRules(ref Globals.s_expertRulesAlertCombined);
			ExpertRules.TranslateExpertRules(ref Globals.s_expertRulesUserDefined);
			ExpertRules.TranslateExpertRules(ref Globals.s_expertRulesPreDefined);
			ExpertRules.TranslateExpertRules(ref Globals.s_expertRulesAbxReporting);
			ExpertRules.TranslateExpertRules(ref Globals.s_expertRulesAbxInterpretation);

			// Rebuilt with 17 slots, with slot 0 unused, each time this runs, so display names
			// follow the current resource language. Names taken from `NonTranslatedResources` stay
			// the same in every language.
			Globals.s_outputFormats = new OutputFormat[17];
			Globals.s_outputFormats[1].Name = TorroTec.DataFileFormats.Screen;
			Globals.s_outputFormats[1].DisplayName = TorroTec_Resources.Screen;
			Globals.s_outputFormats[2].Name = TorroTec.DataFileFormats.Text;
			Globals.s_outputFormats[2].DisplayName = TorroTec_Resources.Text;
			Globals.s_outputFormats[3].Name = TorroTec.DataFileFormats.Excel;
			Globals.s_outputFormats[3].DisplayName = Resources.NonTranslatedResources.Excel;
			Globals.s_outputFormats[4].Name = TorroTec.DataFileFormats.dBASE;
			Globals.s_outputFormats[4].DisplayName = TorroTec_Resources.dBASE;
			// Slots 4 and 5 share the `dBASE` format name and differ only by display name and
			// index, so the index, not the name, tells them apart.
			Globals.s_outputFormats[5].Name = TorroTec.DataFileFormats.dBASE;
			Globals.s_outputFormats[5].DisplayName = TorroTec_Resources.WHONETdBASE;
			Globals.s_outputFormats[6].Name = TorroTec.DataFileFormats.EARSNetCAESAR;
			Globals.s_outputFormats[6].DisplayName = Resources.NonTranslatedResources.EARSNet_CAESAR;
			Globals.s_outputFormats[7].Name = TorroTec.DataFileFormats.SaTScan;
			Globals.s_outputFormats[7].DisplayName = Resources.NonTranslatedResources.SaTScan;
			Globals.s_outputFormats[8].Name = TorroTec.DataFileFormats.Text_CALNEVIO;
			Globals.s_outputFormats[8].DisplayName = $"{TorroTec_Resources.Text} ({Resources.NonTranslatedResources.CALNEVIO})";
			Globals.s_outputFormats[9].Name = TorroTec.DataFileFormats.Access;
			Globals.s_outputFormats[9].DisplayName = Resources.NonTranslatedResources.Access;
			Globals.s_outputFormats[10].Name = TorroTec.DataFileFormats.Text_Pipe;
			Globals.s_outputFormats[10].DisplayName = $"{TorroTec_Resources.Text}-{TorroTec_Resources.VerticalBar}";
			Globals.s_outputFormats[11].Name = TorroTec.DataFileFormats.DalmeRix;
			Globals.s_outputFormats[11].DisplayName = Resources.NonTranslatedResources.DalmeRix;
			Globals.s_outputFormats[12].Name = TorroTec.DataFileFormats.Folder;
			Globals.s_outputFormats[12].DisplayName = $"{TorroTec_Resources.Folder} ({TorroTec_Resources.Japan})";
			Globals.s_outputFormats[13].Name = TorroTec.DataFileFormats.SQLite;
			Globals.s_outputFormats[13].DisplayName = Resources.NonTranslatedResources.SQLite;
			Globals.s_outputFormats[14].Name = TorroTec.DataFileFormats.CALNEVIO_SQLite;
			Globals.s_outputFormats[14].DisplayName = Resources.NonTranslatedResources.CALNEVIO_SQLite;
			Globals.s_outputFormats[15].Name = TorroTec.DataFileFormats.DHIS2;
			Globals.s_outputFormats[15].DisplayName = Resources.NonTranslatedResources.DHIS2;
			Globals.s_outputFormats[16].Name = TorroTec.DataFileFormats.PDF;
			// The PDF entry shows its format name as its display name.
			Globals.s_outputFormats[16].DisplayName = TorroTec.DataFileFormats.PDF;
		}

		/// <summary>
		/// Fills slots 1 to 20 with fixed organism-group names. Slot 0 and slots 21 to 30 stay null
		/// until `InitializeLaboratory` sets 21 to 30 to empty strings.
		/// </summary>
		public static void SetProfileNames()
		{
			Globals.s_profileNames = new string[31];
			Globals.s_profileNames[1] = "Staphylococcus sp.";
			Globals.s_profileNames[2] = "Streptococcus sp.";
			Globals.s_profileNames[3] = "Streptococcus pneumoniae";
			Globals.s_profileNames[4] = "Streptococcus viridans";
			Globals.s_profileNames[5] = "Enterococcus sp.";
			Globals.s_profileNames[6] = "Gram positive urine";
			Globals.s_profileNames[7] = "Gram negative";
			Globals.s_profileNames[8] = "Gram negative urine";
			Globals.s_profileNames[9] = "Salmonella sp.";
			Globals.s_profileNames[10] = "Shigella sp.";
			Globals.s_profileNames[11] = "Pseudomonas sp.";
			Globals.s_profileNames[12] = "Non-fermenters";
			Globals.s_profileNames[13] = "Haemophilus sp.";
			Globals.s_profileNames[14] = "Campylobacter sp.";
			Globals.s_profileNames[15] = "Neisseria gonorrhoeae";
			Globals.s_profileNames[16] = "Neisseria meningitidis";
			Globals.s_profileNames[17] = "Anaerobes";
			Globals.s_profileNames[18] = "Mycobacteria";
			Globals.s_profileNames[19] = "Fungi";
			Globals.s_profileNames[20] = "Parasites";
		}

		/// <summary>
		/// Returns the text before the first "(", trimmed. For example, "Ampicillin (10)" gives
		/// "Ampicillin", and "(x)" gives an empty string because `Left` gets length 0.
		/// </summary>
		public static string StripParenth(ref string Word)
		{
			var parenthesisPosition = (Strings.InStr(Word, "(", CompareMethod.Binary));
			if (parenthesisPosition != 0)
			{
				return Strings.Left(Word, parenthesisPosition - 1).Trim();
			}

			// Without a parenthesis the word is returned as passed, untrimmed.
			return Word;
		}

		public static void SwapValues(ref int a, ref int B)
		{
			int temp;
			temp = a;
			a = B;
			B = temp;
		}

		/// <summary>
		/// Puts the laboratory settings and all configuration arrays back to an empty default
		/// state: a human lab using dynamic breakpoints, with no drugs, locations, data fields or
		/// expert rules. `GlassConfiguration` sets only `GlassMode`. The temporary valid-entries
		/// file for the session is removed so no earlier session's codes remain.
		/// </summary>
		public static void InitializeLaboratory(bool GlassConfiguration = false)
		{
			{
				ref var withBlock = ref Globals.Laboratory;
				withBlock.ConfigFileVersion = "g";
				withBlock.CountryCode = string.Empty;
				withBlock.CountryName = string.Empty;
				withBlock.LaboratoryCode = string.Empty;
				withBlock.LaboratoryName = string.Empty;
				withBlock.HumanLab = true;
				withBlock.AnimalLab = false;
				withBlock.FoodLab = false;
				withBlock.EnvironmentalLab = false;
				withBlock.BreakpointReference = string.Empty;
				withBlock.Caliper = false;
				withBlock.CaliperPort = string.Empty;
				withBlock.DefaultTestMethod = 0;
				// Slot 0 is unused, so the only default predefined rule set is the one in slot 1.
				withBlock.PredefinedExpertRuleSets = new string[2];
				withBlock.PredefinedExpertRuleSets[1] = DataFileFormats.CALNEVIO;
				withBlock.GlassMode = GlassConfiguration;
				withBlock.EGASP_Mode = false;
				withBlock.EncryptionSettings = new LaboratoryInfo.EncryptionSettingsContainer();
				withBlock.CodeListFileOrigin = string.Empty;
				withBlock.CodeListCodePage = 0;
				withBlock.LegacyBreakpointsNotificationYear = 0;
				withBlock.LegacyBreakpointsNotificationRevisionNumber = 0;
				withBlock.LegacyBreakpointsNotificationDate = DateTime.MinValue;
				withBlock.UseDynamicBreakpoints = true;
				withBlock.DynamicBreakpointsNotificationYear = 0;
				withBlock.DynamicBreakpointsNotificationDate = DateTime.MinValue;
				withBlock.DynamicBreakpointsRecommendationYear = 0;
				withBlock.DynamicBreakpointsRecommendationDate = DateTime.MinValue;
				withBlock.AMR_EngineConfig = AMR_Engine.InterpretationConfiguration.DefaultConfiguration();
			}

			Globals.s_numPanels = 20;
			// With only slot 0 in `s_labDrugs`, each panel and profile matrix gets exactly one
			// column. `UpdateLabEUCAST` widens them as drugs are added.
			Globals.s_labDrugs = new TorroTec.Drug[1];
			Globals.s_drugPanels = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
			Globals.s_profileDrugs = new int[31, Information.UBound(Globals.s_labDrugs, 1) + 1];
			Globals.s_drugPanelsSelective = new int[21, Information.UBound(Globals.s_labDrugs, 1) + 1];
			Globals.s_expertRulesAbxPanels = new ExpertAbxSelectivePanels[21];
			Globals.s_configFileSpeciesSpecificBreakpoints = new SpecialBreakpoint[1];
			Globals.s_numProfileDrugsPrimary = new int[31];
			Globals.s_numProfileDrugsTotal = new int[31];

			// This writes into the existing `s_profileNames` without reallocating it, so the array
			// must already have at least 31 slots, as `SetProfileNames` provides.
			for (int profileIndex = 21; profileIndex <= 30; profileIndex++)
				Globals.s_profileNames[profileIndex] = string.Empty;
			// Panels 1 to 20 are initialized; slot 0 of the 21 is skipped.
			for (int panelIndex = 1; panelIndex <= Information.UBound(Globals.s_expertRulesAbxPanels, 1); panelIndex++)
				Globals.s_expertRulesAbxPanels[panelIndex].Initialize();

			Globals.s_locations = new Location[1];
			Globals.s_institutions = new TorroTec.CodeText[1];
			Globals.s_departments = new TorroTec.CodeText[1];
			Globals.s_numLabDataFieldsWithoutAbx = 0;
			Globals.s_labDataFields = new TorroTec.DataField[1];

			{
				ref var withBlock1 = ref Globals.s_clinicalReportFormat;
				withBlock1.DataFieldsClinical1 = new int[1];
				withBlock1.DataFieldsClinical2 = new int[1];
				withBlock1.DataFieldsResults = new int[1];
				withBlock1.ReportHeading = new string[1];
				withBlock1.ReportHeadingFont = new TorroTec.FontInfo[1];
				withBlock1.ReportHeadingAlignment = new int[1];
				withBlock1.ReportFooter = new string[1];
				withBlock1.ReportFooterFont = new TorroTec.FontInfo[1];
				withBlock1.ReportFooterAlignment = new int[1];
			}

			Globals.s_expertRulesAlertCombined = new ExpertRule[1];
			Globals.s_expertRulesUserDefined = new ExpertRule[1];
			Globals.s_expertRulesPreDefined = new ExpertRule[1];
			Globals.s_expertRulesAbxReporting = new ExpertRule[1];
			Globals.s_expertRulesAbxInterpretation = new ExpertRule[1];
			Globals.s_expertRuleModifyAbxInterpretationInsufficientInfo = new bool[6];
			Globals.s_disabledPredefinedExpertRulesSource = new string[1];
			Globals.s_disabledPredefinedExpertRulesDescriptionShort = new string[1];
			// Slot 0 of these rule arrays is given initialized contents, so
			// `ResetExpertRulesCombined` sees upper bounds of 0 and produces a one-slot combined
			// array.
			Globals.s_expertRulesAbxReporting[0] = default;
			Globals.s_expertRulesAbxReporting[0].Initialize();
			Globals.s_expertRulesUserDefined[0] = default;
			Globals.s_expertRulesUserDefined[0].Initialize();
			Globals.s_expertRulesPreDefined[0] = default;
			Globals.s_expertRulesPreDefined[0].Initialize();
			Globals.s_expertRulesAlertCombined[0] = default;
			Globals.s_expertRulesAlertCombined[0].Initialize();

			// Checking `File.Exists` first stops `File.Delete` from being called when the file is
			// absent.
			if (File.Exists(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession))
			{
				File.Delete(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession);
			}
		}
	}
}
