/*
 * Writes the global laboratory state to a sectioned text configuration file and then reloads it; a
 * second routine seeds a default laboratory when no file exists. SaveConfigurationFile builds the
 * file name from the country and laboratory codes and writes the general settings. It then writes
 * one bracketed section after another, from wards and antibiotics through report format, expert
 * rules and encryption settings. Its data comes from Globals arrays that are read from index 1.
 * Only after the writer is disposed does it call ReadConfigurationFile, so the in-memory state is
 * rebuilt from the file just written. CreateNewLabDefault fills the same globals with default
 * values instead of reading a file.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.IO;
using System.Linq;
using System.Text;
using TorroTec;
using TorroTec.Configuration;
using TorroTec.Results.Isolates.Modification;

namespace CALNEVIO;

internal static partial class modConfigurationRoutines
{
	/// <summary>
	/// Written in place of an empty report heading, so each heading slot still gives a key line and
	/// keeps its position.
	/// </summary>
	private const string BlankLine = "{Blank line}";
	/// <summary>
	/// Writes all sections in a fixed order through one writer, then reloads the file;
	/// modifyLabMode is only handed on to ReadConfigurationFile. Besides the file, the call updates
	/// Globals.Laboratory.ConfigurationFile and may fill in CaliperPort.
	/// </summary>
	public static void SaveConfigurationFile(bool modifyLabMode = false)
	{
		// Shared by all three expert rule saves, which take it by reference, so a value one call
		// leaves in it is seen by the next.
		MacroSaveSelections expertRuleSelections = default(MacroSaveSelections);
		bool dupDrug;
		bool dupLoc;
		bool dupInst;
		bool dupDept;
		// Indexed by a boolean converted to an integer and made positive: false gives 0 and "No";
		// true converts to VB's -1, becomes 1 and gives "Yes".
		string[] FooterInc = new string[2] { "No", "Yes" };

		// Save configuration files all use Unicode encoding

		// We add a coded information for the fixed file format of the code list
		// version
		// A 20th century fixed format
		// B as A but includes new codes up to May 2011
		// C as B but includes new codes as of July 2011
		Globals.Laboratory.ConfigurationFile = MakeConfigFileName(Globals.Laboratory.CountryCode, Globals.Laboratory.LaboratoryCode);
		// A StreamWriter opened on a path replaces any existing file of that name. The config
		// folder path is joined directly to the file name, so it must end with a separator.
		var configFile = new StreamWriter(Globals.s_applicationConfigPath + Globals.Laboratory.ConfigurationFile);
		try
		{
			configFile.WriteLine("[CALNEVIO Configuration File]");
			// The encoding marker follows the title line, before any key line.
			configFile.WriteLine(ConfigurationHelper.UTF8EncodingLine);
			{
				// A ref local, so the reads below see the live Globals.Laboratory value rather
				// than a copy.
				ref var withBlock = ref Globals.Laboratory;
				configFile.WriteLine("Configuration Version = " + withBlock.ConfigFileVersion.NullSafeUpperInvariant());
				if (!string.IsNullOrWhiteSpace(withBlock.SupplementalDataFieldList))
				{
					configFile.WriteLine("Supplemental Data Field List = " + withBlock.SupplementalDataFieldList.Trim());
				} // If Not String.IsNullOrWhiteSpace
				configFile.WriteLine("Laboratory Name = " + withBlock.LaboratoryName);

				// Types are comma-joined in a fixed order, e.g. a human and food lab gives
				// "Laboratory Types = Human,Food".
				var labTypes = new System.Collections.Generic.List<string>();
				if (withBlock.HumanLab)
				{
					labTypes.Add("Human");
				} // If Globals.Laboratory.HumanLab
				if (withBlock.AnimalLab)
				{
					labTypes.Add("Animal");
				} // If Globals.Laboratory.AnimalLab
				if (withBlock.FoodLab)
				{
					labTypes.Add("Food");
				} // If Laboratory.FoodLab
				if (withBlock.EnvironmentalLab)
				{
					labTypes.Add("Environment");
				} // If Globals.Laboratory.EnvironmentalLab
				// A lab with no type flag set is saved as Human.
				if (labTypes.Count == 0)
				{
					labTypes.Add("Human");
				}
				configFile.WriteLine("Laboratory Types = " + String.Join(",", labTypes));

				// The GLASS and EGASP keys appear only when their flag is true.
				if (withBlock.GlassMode)
				{
					configFile.WriteLine($"GLASS = {withBlock.GlassMode}");
				} // If Globals.Laboratory.GlassMode
				if (withBlock.EGASP_Mode)
				{
					configFile.WriteLine($"EGASP = {withBlock.EGASP_Mode}");
				} // If Globals.Laboratory.EGASP_Mode

				// Notification values are written only when set: a year or revision of zero, or a
				// date equal to DateTime.MinValue, is left out.
				if (withBlock.LegacyBreakpointsNotificationYear > 0)
				{
					configFile.WriteLine($"Legacy breakpoints notification year = {withBlock.LegacyBreakpointsNotificationYear.ToInvariant()}");
				}
				if (withBlock.LegacyBreakpointsNotificationRevisionNumber > 0)
				{
					configFile.WriteLine($"Legacy breakpoints notification revision number = {withBlock.LegacyBreakpointsNotificationRevisionNumber.ToInvariant()}");
				}
				if (withBlock.LegacyBreakpointsNotificationDate > DateTime.MinValue)
				{
					configFile.WriteLine($"Legacy breakpoints notification date = {withBlock.LegacyBreakpointsNotificationDate.ToInvarientString(DateFormatStrings.MacroDateFormat)}");
				}
				if (withBlock.DynamicBreakpointsNotificationYear > 0)
				{
					configFile.WriteLine($"Dynamic breakpoints notification year = {withBlock.DynamicBreakpointsNotificationYear.ToInvariant()}");
				}
				if (withBlock.DynamicBreakpointsNotificationDate > DateTime.MinValue)
				{
					configFile.WriteLine($"Dynamic breakpoints notification date = {withBlock.DynamicBreakpointsNotificationDate.ToInvarientString(DateFormatStrings.MacroDateFormat)}");
				}
				// Recommendation year and date are written only while dynamic breakpoints are off.
				if (!withBlock.UseDynamicBreakpoints)
				{
					if (withBlock.DynamicBreakpointsRecommendationYear > 0)
					{
						configFile.WriteLine($"Dynamic breakpoints recommendation year = {withBlock.DynamicBreakpointsRecommendationYear.ToInvariant()}");
					}
					if (withBlock.DynamicBreakpointsRecommendationDate > DateTime.MinValue)
					{
						configFile.WriteLine($"Dynamic breakpoints recommendation date = {withBlock.DynamicBreakpointsRecommendationDate.ToInvarientString(DateFormatStrings.MacroDateFormat)}");
					}
				} // If Not Globals.Laboratory.UseDynamicBreakpoints

				// These are no longer readable but are still written for backwards ini file compatibility
				configFile.WriteLine($"Use dynamic breakpoints = {withBlock.UseDynamicBreakpoints}");

				// All engine keys are skipped when the engine config is null. The list keys are
				// pipe-joined, e.g. two breakpoint types A and B give "Breakpoint types = A|B".
				if (withBlock.AMR_EngineConfig is not null)
				{
					configFile.WriteLine($"Round half dilutions = {withBlock.AMR_EngineConfig.RoundHalfDilutions}");
					configFile.WriteLine($"Use intrinsic resistance rules = {withBlock.AMR_EngineConfig.UseIntrinsicResistanceRules}");
					if (withBlock.AMR_EngineConfig.GuidelineYear > 0)
					{
						configFile.WriteLine($"Guideline year = {withBlock.AMR_EngineConfig.GuidelineYear.ToInvariant()}");
					}
					if (withBlock.AMR_EngineConfig.PrioritizedBreakpointTypes is not null)
					{
						configFile.WriteLine($"Breakpoint types = {string.Join("|", withBlock.AMR_EngineConfig.PrioritizedBreakpointTypes)}");
					}
					if (withBlock.AMR_EngineConfig.PrioritizedSitesOfInfection is not null)
					{
						configFile.WriteLine($"Sites of infection = {string.Join("|", withBlock.AMR_EngineConfig.PrioritizedSitesOfInfection)}");
					}
					if (withBlock.AMR_EngineConfig.DisabledSitesOfInfection is not null)
					{
						configFile.WriteLine($"Disabled sites of infection = {string.Join("|", withBlock.AMR_EngineConfig.DisabledSitesOfInfection)}");
					}
					if (!string.IsNullOrEmpty(withBlock.AMR_EngineConfig.UserDefinedBreakpointsFile))
					{
						configFile.WriteLine($"User-defined breakpoints file = {withBlock.AMR_EngineConfig.UserDefinedBreakpointsFile}");
					}
				}
			}
			configFile.WriteLine();

			// WARDS
			// ==================================================

			// Check for duplicates
			string[] dupCheckString = new string[Information.UBound(Globals.s_locations, 1) + 1];
			configFile.WriteLine("[Wards]");
			// Index 0 is skipped. Each ward gets a tab-joined key of its five fields, which is
			// compared with the keys of all earlier wards. Only the first of several identical
			// wards is written; with three wards where the third repeats the first, two lines come
			// out. The check is quadratic in the ward count.
			for (int j = 1, loopTo = Information.UBound(Globals.s_locations, 1); j <= loopTo; j++)
			{
				ref var withBlock1 = ref Globals.s_locations[j];
				dupCheckString[j] = withBlock1.LocationCode 
					+ "\t" + withBlock1.LocationName 
					+ "\t" + withBlock1.LocationType 
					+ "\t" + withBlock1.PatientDepartment
					+ "\t" + withBlock1.LocationInstitution;
				dupLoc = false;
				for (int k = 1, loopTo1 = j - 1; k <= loopTo1; k++) // Check for duplicates
				{
					if ((dupCheckString[j] ?? "") == (dupCheckString[k] ?? ""))
					{                         // Check for duplicates
						dupLoc = true; // Check for duplicates
						break; // Check for duplicates
					} // Check for duplicates
				} // Check for duplicates
				if (!dupLoc)
				{                              // Check for duplicates
					{ // Check for duplicates
						ref var withBlock2 = ref Globals.s_locations[j];
						// Six encoded columns are written. The fourth is always an empty string,
						// which keeps the department and institution in the fifth and sixth
						// positions.
						string[] entries = { withBlock2.LocationCode.EncodeCommaDelimited(), 
							withBlock2.LocationName.EncodeCommaDelimited(), 
							withBlock2.LocationType.EncodeCommaDelimited(), 
							"".EncodeCommaDelimited(),
							withBlock2.PatientDepartment.EncodeCommaDelimited(),
							withBlock2.LocationInstitution.EncodeCommaDelimited()};
						string tabbedLine = String.Join("" + ConfigFileTableDelimiter, entries);
						configFile.WriteLine(tabbedLine);
					} // Check for duplicates
				} // Check for duplicates
			} // Check for duplicates
			configFile.WriteLine();

			// INSTITUTIONS
			// ==================================================

			// Check for duplicates
			string[] instCheckString = new string[Information.UBound(Globals.s_institutions, 1) + 1];
			configFile.WriteLine("[Institutions]");
			{
				var loopTo2 = Information.UBound(Globals.s_institutions, 1);
				// Uses the same first-occurrence filter as the wards, keyed on code and text only.
				// Two institutions with the same code but different text are therefore both
				// written.
				for (int j = 1; j <= loopTo2; j++)
				{
					{
						ref var withBlock3 = ref Globals.s_institutions[j];
						instCheckString[j] = withBlock3.Code + "\t" + withBlock3.Text;
						dupInst = false;
						var loopTo3 = j - 1;
						for (int k = 1; k <= loopTo3; k++) // Check for duplicates
						{
							if ((instCheckString[j] ?? "") == (instCheckString[k] ?? ""))
							{                         // Check for duplicates
								dupInst = true; // Check for duplicates
								break; // Check for duplicates
							} // Check for duplicates
						} // Check for duplicates
						if (!dupInst)
						{                              // Check for duplicates
							ref var withBlock4 = ref Globals.s_institutions[j];
							string[] entries = { withBlock4.Code.EncodeCommaDelimited(), withBlock4.Text.EncodeCommaDelimited() };
							string tabbedLine = String.Join("" + ConfigFileTableDelimiter, entries);
							configFile.WriteLine(tabbedLine);
						} // Check for duplicates
					}
				}
			}
			configFile.WriteLine();

			// DEPARTMENTS
			// ==================================================

			// Check for duplicates
			string[] deptCheckString = new string[Information.UBound(Globals.s_departments, 1) + 1];
			configFile.WriteLine("[Departments]");
			{
				var loopTo4 = Information.UBound(Globals.s_departments, 1);
				// Departments are filtered the same way, keyed on code and text.
				for (int j = 1; j <= loopTo4; j++)
				{
					{
						ref var withBlock5 = ref Globals.s_departments[j];
						deptCheckString[j] = withBlock5.Code + "\t" + withBlock5.Text;
						dupDept = false;
						var loopTo5 = j - 1;
						for (int k = 1; k <= loopTo5; k++) // Check for duplicates
						{
							if ((deptCheckString[j] ?? "") == (deptCheckString[k] ?? ""))
							{                         // Check for duplicates
								dupDept = true; // Check for duplicates
								break; // Check for duplicates
							} // Check for duplicates
						} // Check for duplicates
						if (!dupDept)
						{                              // Check for duplicates
							ref var withBlock6 = ref Globals.s_departments[j];
							string[] entries = { withBlock6.Code.EncodeCommaDelimited(), withBlock6.Text.EncodeCommaDelimited() };
							string tabbedLine = String.Join("" + ConfigFileTableDelimiter, entries);
							configFile.WriteLine(tabbedLine);
						} // Check for duplicates
					}
				}
			}

			// Lab DRUGS
			// ==================================================
			configFile.WriteLine();
			configFile.WriteLine("[Antibiotics]");
			// The code list version is always written as A here.
			configFile.WriteLine("Antibiotic Code List Version = A");
			configFile.WriteLine("Default Breakpoints = " + Globals.Laboratory.BreakpointReference);
			// DefaultTestMethod is used as an index into s_testMethodText, so it must lie within
			// that array.
			configFile.WriteLine("Default Test Method = " + Globals.s_testMethodText[Globals.Laboratory.DefaultTestMethod]);
			{
				var loopTo6 = Information.UBound(Globals.s_labDrugs, 1);
				for (int j = 1; j <= loopTo6; j++)
				{
					ref Drug withBlock7 = ref Globals.s_labDrugs[j];
					// Quote the descriptions so any commas existing will not mess up the
					// ambiguous CSV file. (Quotes will be stripped on loading)
					var drugNameCompleteEnglish = withBlock7.DrugNameCompleteEnglish.Quote();
					// Each row starts with the code, the quoted name and a comma. The rest depends
					// on the test method and the default breakpoints.
					configFile.Write(withBlock7.DrugCodeComplete + "," + drugNameCompleteEnglish + ",");
					// Disk rows have three breakpoint columns: the value below low, the low-high
					// range, and the value above high. For low 17 and high 20 this gives
					// "16,17-20,21". Both zero gives ",,".
					if (withBlock7.TestMethod == TestMethods.Disk)
					{
						if (withBlock7.LowBreakpointDefault == 0f && withBlock7.HighBreakpointDefault == 0f)
						{
							configFile.WriteLine(",,");
						}
						// Check that Search file has no gaps for non-contiguous breakpoints in new format
						else if (withBlock7.LowBreakpointDefault <= withBlock7.HighBreakpointDefault)
						{
							if (withBlock7.LowBreakpointDefault > 0f)
							{
								configFile.WriteLine((withBlock7.LowBreakpointDefault - 1f).ToInvariant().Trim() + "," + withBlock7.LowBreakpointDefault.ToInvariant().Trim() + "-" + Globals.s_labDrugs[j].HighBreakpointDefault.ToInvariant().Trim() + "," + (withBlock7.HighBreakpointDefault + 1f).ToInvariant().Trim());
							}
							else
							{
								// With low at zero only the upper column is filled, e.g. high 20
								// gives ",,21".
								configFile.WriteLine(",," + (withBlock7.HighBreakpointDefault + 1f).ToInvariant().Trim());
							} // If s_labDrugs(j).LowBreakpointDefault ...
						}
						else
						{ // If s_labDrugs(j).LowBreakpointDefault = 0 And s_labDrugs(j).HighBreakpointDefault = 0
							// When low exceeds high the middle column stays empty, e.g. low 20 and
							// high 17 give "19,,18".
							configFile.WriteLine((withBlock7.LowBreakpointDefault - 1f).ToInvariant().Trim() + ",," + (withBlock7.HighBreakpointDefault + 1f).ToInvariant().Trim());
						} // If s_labDrugs(j).LowBreakpointDefault <= s_labDrugs(j).HighBreakpointDefault
					} // If s_labDrugs(j).TestMethod = TestMethods.Disk
					else if (withBlock7.LowBreakpointDefault == 0f && withBlock7.HighBreakpointDefault == 0f)
					{
						configFile.WriteLine(",,");
					} // If s_labDrugs(j).LowBreakpointDefault = 0 And s_labDrugs(j).HighBreakpointDefault = 0
					else
					{
						configFile.WriteLine(withBlock7.LowBreakpointDefault.ToInvariant().Trim() + "," + withBlock7.HighBreakpointDefault.ToInvariant().Trim());
					} // If s_labDrugs(j).LowBreakpointDefault = 0 And s_labDrugs(j).HighBreakpointDefault = 0
				}
			}

			// SPECIES-SPECIFIC BREAKPOINTS
			// ==================================================
			configFile.WriteLine();
			configFile.WriteLine("[Antibiotic Species-Specific Breakpoints]");
			// DrugNumber indexes s_labDrugs to get the drug code, so every entry must hold a valid
			// index there.
			var loopTo7 = Information.UBound(Globals.s_configFileSpeciesSpecificBreakpoints, 1);
			for (int j = 1; j <= loopTo7; j++)
			{
				ref SpecialBreakpoint withBlock8 = ref Globals.s_configFileSpeciesSpecificBreakpoints[j];
				// Commas inside values become "|", so the row still splits into the right
				// comma-separated fields.
				configFile.Write(withBlock8.OrganismCode.NullSafeString().Replace(",", "|") + ",");
				// write drug code
				configFile.Write(Globals.s_labDrugs[withBlock8.DrugNumber].DrugCodeComplete.NullSafeString().Replace(",", "|") + ",");
				// write breakpoints
				var breakpoints = withBlock8.LowSpecial.ToInvariant().Trim().Replace(",", "|") + "," + withBlock8.HighSpecial.ToInvariant().Trim().Replace(",", "|");
				configFile.Write(breakpoints);
				// write infection-specific and breakpoint type breakpoints
				if (!string.IsNullOrWhiteSpace(withBlock8.SiteOfInfection) || !string.IsNullOrWhiteSpace(withBlock8.Host) || !string.IsNullOrWhiteSpace(withBlock8.BreakpointType))
				{
					string sisiString = string.Join("" + ConfigFileTableDelimiter, withBlock8.SiteOfInfection.NullSafeString().Replace(",", "|"), withBlock8.Host.NullSafeString().Replace(",", "|"), withBlock8.BreakpointType.NullSafeString().Replace(",", "|"));
					configFile.Write("," + sisiString);
				} // If Not String.IsNullOrWhiteSpace(specialBreakpoint.SiteOfInfection) ...
				configFile.WriteLine();
			}

			// PREDEFINED PANELS
			// ==================================================
			configFile.WriteLine();
			configFile.WriteLine("[Antibiotic Panels]");
			// The panel count comes from s_numPanels, not from the bounds of s_profileNames.
			var loopTo8 = Globals.s_numPanels;
			for (int j = 1; j <= loopTo8; j++)
			{
				// The name is padded with spaces and cut to exactly 25 characters, so longer names
				// are truncated.
				configFile.Write(Strings.Left(Globals.s_profileNames[j] + Strings.Space(25), 25) + "=  ");
				// j is passed by reference, so the loop continues from whatever value the call
				// leaves in it. The result chooses between X markers and stored numbers for the
				// whole row.
				dupDrug = IfPanelDefaultAntibioticSequence(ref j, ref Globals.s_drugPanels);
				var loopTo9 = Information.UBound(Globals.s_labDrugs, 1);
				// There is one column per lab drug, with commas between columns and none after the
				// last. Every row therefore has as many fields as s_labDrugs has entries from 1.
				for (int i = 1; i <= loopTo9; i++)
				{
					// A zero cell leaves its column empty.
					if (Globals.s_drugPanels[j, i] == 0)
					{
						configFile.Write("");
					}
					else
					{
						// The selection type decides the wrapping: core is plain, additional goes
						// in parentheses, user-defined goes in square brackets. A stored 3 marked
						// additional writes "(3)", or "(X)" when markers are used. Any other type
						// writes nothing in the column.
						if (dupDrug)
						{
							switch (Globals.s_drugPanelsSelective[j, i])
							{
								case FileSelectionType.Core:
									{
										configFile.Write("X");
										break;
									}
								case FileSelectionType.Additional:
									{
										configFile.Write("(X)");
										break;
									}
								case FileSelectionType.UserDefined:
									{
										configFile.Write("[X]");
										break;
									}
							}
						}
						else
						{
							switch (Globals.s_drugPanelsSelective[j, i])
							{
								case FileSelectionType.Core:
									{
										configFile.Write(Globals.s_drugPanels[j, i].ToString());
										break;
									}
								case FileSelectionType.Additional:
									{
										configFile.Write("(" + Globals.s_drugPanels[j, i].ToString() + ")");
										break;
									}
								case FileSelectionType.UserDefined:
									{
										configFile.Write("[" + Globals.s_drugPanels[j, i].ToString() + "]");
										break;
									}
							}
						}
					}
					if (i != Information.UBound(Globals.s_labDrugs, 1))
					{
						configFile.Write(",");
					}
				}
				configFile.WriteLine();
			}

			// ANTIBIOTIC PROFILES
			// ==================================================
			configFile.WriteLine();
			configFile.WriteLine("[Antibiotic Profiles]");
			var loopTo10 = Information.UBound(Globals.s_profileNames, 1);
			for (int i = 1; i <= loopTo10; i++)
			{
				// Profiles with no drugs are skipped. Drugs are written by code, with primary ones
				// comma-separated and the rest in parentheses after a space. Five drugs with three
				// primary give "A,B,C (D,E)"; three drugs that are all primary give "A,B,C".
				if (Globals.s_numProfileDrugsTotal[i] != 0)
				{
					configFile.Write(Globals.s_profileNames[i] + " = ");
					var loopTo11 = Globals.s_numProfileDrugsTotal[i];
					for (int k = 1; k <= loopTo11; k++)
					{
						configFile.Write(Globals.s_labDrugs[Globals.s_profileDrugs[i, k]].DrugCodeComplete);
						int drugPosition = k;
						// The primary-count test runs before the last-drug test. When all drugs
						// are primary, the last one matches it and gets neither separator nor
						// bracket.
						if (drugPosition == Globals.s_numProfileDrugsPrimary[i])
						{
							if (Globals.s_numProfileDrugsTotal[i] > Globals.s_numProfileDrugsPrimary[i])
							{
								configFile.Write(" (");
							}
						}
						else if (drugPosition == Globals.s_numProfileDrugsTotal[i])
						{
							if (Globals.s_numProfileDrugsTotal[i] > Globals.s_numProfileDrugsPrimary[i])
							{
								configFile.Write(")");
							}
						}
						else
						{
							configFile.Write(",");
						}
					}
					configFile.WriteLine();
				}
			}

			// Hardware information
			// ==================================================
			configFile.WriteLine();
			configFile.WriteLine("[Hardware]");
			configFile.Write("Caliper = ");
			if (!Globals.Laboratory.Caliper)
			{
				configFile.WriteLine("No");
			}
			else
			{
				configFile.WriteLine("Yes");
			} // If Not Globals.Laboratory.Caliper
			// An empty port is replaced in the global state, not only in the file: COM1 when the
			// caliper is on, NONE when it is off.
			if (string.IsNullOrEmpty(Globals.Laboratory.CaliperPort))
			{
				if (Globals.Laboratory.Caliper)
				{
					Globals.Laboratory.CaliperPort = "COM1";
				}
				else
				{
					Globals.Laboratory.CaliperPort = "NONE";
				} // If Globals.Laboratory.Caliper
			} // If String.IsNullOrEmpty(Globals.Laboratory.CaliperPort)
			configFile.WriteLine("Caliper Port = " + Globals.Laboratory.CaliperPort);

			// Database fields
			// =======================================================
			configFile.WriteLine();
			configFile.WriteLine("[Data fields]");
			string sHLAF = "Human-Animal-Food-Environment";
			var loopTo12 = Globals.s_numLabDataFieldsWithoutAbx;
			// Only the first s_numLabDataFieldsWithoutAbx data fields are written.
			for (int i = 1; i <= loopTo12; i++)
			{
				// The scope flags are joined with dashes and the trailing dash is removed, e.g.
				// Human and Food give "Human-Food". A field with no flags gets an empty scope
				// column.
				sHLAF = string.Empty;
				ref var withBlock9 = ref Globals.s_labDataFields[i];
				if (withBlock9.Human)
				{
					sHLAF = "Human-";
				} // If Globals.s_labDataFields(i).Human
				if (withBlock9.Animal)
				{
					sHLAF = sHLAF + "Animal-";
				} // If Globals.s_labDataFields(i).Animal
				if (withBlock9.Food)
				{
					sHLAF = sHLAF + "Food-";
				} // If Globals.s_labDataFields(i).Food
				if (withBlock9.Environment)
				{
					sHLAF = sHLAF + "Environment-";
				} // If Globals.s_labDataFields(i).Environment
				if (!string.IsNullOrEmpty(sHLAF))
				{
					sHLAF = Strings.Left(sHLAF, Strings.Len(sHLAF) - 1);
				} // If sHLAF <> "" Then
				string descriptionText = withBlock9.Description;
				string dbNameText = withBlock9.dbName;

				string quote = ",";
				descriptionText = descriptionText.Quote(quote);
				dbNameText = dbNameText.Quote(quote);

				string sForm;
				if (withBlock9.IsolateListing)
				{
					sForm = "Include";
				}
				else
				{
					sForm = "Exclude";
				}
				// Columns are description, database name, length, type, category, scope, and
				// Include or Exclude for the isolate listing.
				configFile.WriteLine(descriptionText + "," + dbNameText + "," + withBlock9.dbLength + "," + withBlock9.dbType + "," + withBlock9.Category + "," + sHLAF + "," + sForm);
			}


			// VALID ENTRY FILES
			// =======================================================
			bool fileExistsFlag = false;
			// The session's valid-entries temporary file is copied in only when it exists; without
			// it no valid-entry sections are written.
			if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.TempFileValidEntriesSession, true, ref fileExistsFlag))
			{
				string lineString;
				using (var validEntriesFile = new StreamReader(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession))
				{
					while (!validEntriesFile.EndOfStream)
					{
						lineString = validEntriesFile.ReadLine();
						// empty lines occur between sections
						if (Strings.Left(lineString.Trim(), 1) == "[")
						{
							configFile.WriteLine(string.Empty);
						} // If Strings.Left(lineString.Trim, 1) = "["

						// change "Valid Entry Method" to "List type" to simplify reading of configuration file
						lineString = lineString.Replace("Valid Entry Method", "List type");
						lineString = lineString.Replace("Valid Entry File", "File");
						lineString = lineString.Replace("Valid Code Field", "CALNEVIO code field");
						lineString = lineString.Replace("Valid Text Field", "Description field");

						if (!string.IsNullOrWhiteSpace(lineString))
						{
							configFile.WriteLine(lineString);
						}
					}
				}
			}

			// CLINICAL RESULT REPORTS
			// ==================================================
			configFile.WriteLine();
			configFile.WriteLine("[Clinical report format]");
			{
				ref ClinicalReportFormat withBlock10 = ref Globals.s_clinicalReportFormat;
				// Save parameters
				configFile.WriteLine("Number of reports per page = " + withBlock10.NumberOfReportsPerPage.ToString());
                if (!string.IsNullOrWhiteSpace(withBlock10.LogoFile))
				{
                    configFile.WriteLine($"Logo file = {withBlock10.LogoFile}");
                }
				configFile.WriteLine("Begin report = Line " + withBlock10.BeginReport.ToString());
				{
					// Headings run from index 1 to Count minus one, so slot 0 is not saved.
					var loopTo13 = (withBlock10.ReportHeading.Count() - 1);
					for (int i = 1; i <= loopTo13; i++)
					{
						var useUnicode = true;
						// The heading's font and alignment become a suffix on the key, built by
						// DefineFontDescriptionText with the Unicode flag set.
						string fontDescription = DefineFontDescriptionText(ref withBlock10.ReportHeadingFont[i], ref withBlock10.ReportHeadingAlignment[i], ref useUnicode);
						configFile.Write("Heading Text" + fontDescription + " = ");
						if (!string.IsNullOrWhiteSpace(withBlock10.ReportHeading[i]))
						{
							configFile.WriteLine(withBlock10.ReportHeading[i]);
						}
						else
						{
							configFile.WriteLine(BlankLine); // The text file cannot contain blank lines
						}
					}
				}
				// Hbl ends as the index of the last non-empty footer, or 0 if all are empty.
				// Footers after it are not written, while empty ones before it get a key with no
				// value. Footers "A", "", "B", "" write three footer lines.
				int Hbl = 0;
				configFile.WriteLine("Include Footer = " + FooterInc[Math.Abs(Conversions.ToInteger(withBlock10.ReportFooterInclude))]);
				{
					var loopTo14 = Information.UBound(withBlock10.ReportFooter, 1);
					for (int i = 1; i <= loopTo14; i++)
					{
						if (!string.IsNullOrEmpty(withBlock10.ReportFooter[i]))
						{
							Hbl = i;
						}
					}
				}
				{
					var loopTo15 = Hbl;
					for (int i = 1; i <= loopTo15; i++)
					{
						var useUnicode = true;
						string fontDescription = DefineFontDescriptionText(ref withBlock10.ReportFooterFont[i], ref withBlock10.ReportFooterAlignment[i], ref useUnicode);
						configFile.Write("Footer Text" + fontDescription + " = ");
						if (!string.IsNullOrEmpty(withBlock10.ReportFooter[i]))
						{
							configFile.WriteLine(withBlock10.ReportFooter[i].Quote("="));
						}
						else
						{
							configFile.WriteLine();
						}
					}
				}
				int FDFontAlignment;
				{
					// The data fields font has no alignment of its own, so zero is passed, and the
					// Unicode flag is off.
					FDFontAlignment = 0;
					{
						var useUnicode = false;
						configFile.WriteLine("Data Fields Font = " + DefineFontDescriptionText(ref withBlock10.DataFieldsFont, ref FDFontAlignment, ref useUnicode));
					}
				}
				{
					// Each slot holds an index into s_labDataFields. That field's database name is
					// written as one key line per slot.
					var loopTo16 = Information.UBound(withBlock10.DataFieldsClinical1, 1);
					for (int i = 1; i <= loopTo16; i++)
					{
						configFile.WriteLine("Data Fields Top Left = " + Globals.s_labDataFields[withBlock10.DataFieldsClinical1[i]].dbName);
					}
				}
				{
					var loopTo17 = Information.UBound(withBlock10.DataFieldsClinical2, 1);
					for (int i = 1; i <= loopTo17; i++)
					{
						configFile.WriteLine("Data Fields Top Right = " + Globals.s_labDataFields[withBlock10.DataFieldsClinical2[i]].dbName);
					}
				}
				{
					var loopTo18 = Information.UBound(withBlock10.DataFieldsResults, 1);
					for (int i = 1; i <= loopTo18; i++)
					{
						configFile.WriteLine("Data Fields Results = " + Globals.s_labDataFields[withBlock10.DataFieldsResults[i]].dbName);
					}
				}
				// These flags use the same Yes/No lookup as the footer flag.
				configFile.WriteLine("Measurements And Interpretations = " + FooterInc[Math.Abs(Conversions.ToInteger(withBlock10.MeasurementsAndInterpretations))]);

				// 2017-02-06: add clinical rules state to support conditional reporting
				configFile.WriteLine("Conditional antibiotic reporting = " + FooterInc[Math.Abs(Conversions.ToInteger(withBlock10.ConditionalAntibioticReporting))]);

				// 2022-03-17: add clinial state to allow users to exclude a clinical message
				configFile.WriteLine("Print clinical message = " + FooterInc[Math.Abs(Conversions.ToInteger(withBlock10.PrintClinicalMessage))]);
				configFile.WriteLine();

				// Save Expert rules parameters

				// Selective antibiotic reporting rules
				string header1 = "SELECTIVE ANTIBIOTIC REPORTING RULES";
				string legacyHeader = "";
				// Each rule set is written under its own header with an empty legacy header. All
				// three calls share the writer and the selection struct.
				modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters(ref header1, configFile, ref legacyHeader, ref expertRuleSelections, ref Globals.s_expertRulesAbxReporting);
				configFile.WriteLine();

				// Antibiotic interpretation rules
				string header2 = "ANTIBIOTIC INTERPRETATION RULES";
				string legacyHeader2 = "";
				modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters(ref header2, configFile, ref legacyHeader2, ref expertRuleSelections, ref Globals.s_expertRulesAbxInterpretation);
				configFile.WriteLine();

				// User-Defined/Alert rules
				string header3 = "ALERT RULES";
				string legacyHeader3 = "";
				modAnalysisRoutines.ExpertRules.SaveMacroExpertRulesParameters(ref header3, configFile, ref legacyHeader3, ref expertRuleSelections, ref Globals.s_expertRulesUserDefined);

				// Cluster Report specific fields
				if (!string.IsNullOrEmpty(Globals.Laboratory.ClusterWard2DaysPriorField) || !string.IsNullOrEmpty(Globals.Laboratory.ClusterSecondaryPatientIDField) || !string.IsNullOrEmpty(Globals.Laboratory.ClusterIsolateIDField) || !string.IsNullOrEmpty(Globals.Laboratory.ClusterEncounterIDField) || !string.IsNullOrEmpty(Globals.Laboratory.ClusterOriginalInstitutionCode))
				{
					configFile.WriteLine();
					configFile.WriteLine("[Additional Cluster Fields]");
					configFile.WriteLine($"Ward2DaysPrior={Globals.Laboratory.ClusterWard2DaysPriorField}");
					configFile.WriteLine($"SecondaryPatientID={Globals.Laboratory.ClusterSecondaryPatientIDField}");
					configFile.WriteLine($"IsolateID={Globals.Laboratory.ClusterIsolateIDField}");
					configFile.WriteLine($"IsolateIDVariesOnRefinalization={Globals.Laboratory.ClusterIsolateIDVariesOnRefinalization}");
					configFile.WriteLine($"EncounterID={Globals.Laboratory.ClusterEncounterIDField}");
					configFile.WriteLine($"OriginalInstitutionCode={Globals.Laboratory.ClusterOriginalInstitutionCode}");
				} // If Not String.IsNullOrEmpty(Laboratory.Ward2DaysPriorField) ...
				configFile.WriteLine();

				// Support backup and retrieval of data management options
				configFile.WriteLine("[Encryption settings]");
				// Both field lists are comma-joined, so neither may be null.
				configFile.WriteLine($"Encrypted fields = {string.Join(",", Globals.Laboratory.EncryptionSettings.EncryptedFields)}");
				configFile.WriteLine($"Deleted fields = {string.Join(",", Globals.Laboratory.EncryptionSettings.DeletedFields)}");
				// The secret word reaches the file only as the output of
				// SecretWordProtection.EncryptSecretWord.
				configFile.WriteLine($"Encrypted secret word ciphertext = {SecretWordProtection.EncryptSecretWord(Globals.Laboratory.EncryptionSettings.SecretWord)}");
				configFile.WriteLine($"Encrypted field length = {Globals.Laboratory.EncryptionSettings.EncryptedFieldLength}");
				configFile.WriteLine($"Include underscores = {Globals.Laboratory.EncryptionSettings.IncludeUnderscoresInProtectedValue}");
				configFile.WriteLine($"Hexadecimal protected value = {Globals.Laboratory.EncryptionSettings.HexadecimalProtectedValue}");
				configFile.WriteLine($"Age protection = {Globals.Laboratory.EncryptionSettings.AgeProtection}");
				configFile.WriteLine($"Date of birth protection = {Globals.Laboratory.EncryptionSettings.DateOfBirthProtection}");
				configFile.WriteLine($"Other date protection = {Globals.Laboratory.EncryptionSettings.OtherDateProtection}");
				configFile.WriteLine($"Add or subtract days = {Globals.Laboratory.EncryptionSettings.AddOrSubtractDays}");
				configFile.WriteLine($"Add days = {Globals.Laboratory.EncryptionSettings.AddDays}");
				configFile.WriteLine($"Shift days = {Globals.Laboratory.EncryptionSettings.ShiftDays}");

				// Code list settings
				configFile.WriteLine();
				configFile.WriteLine("[Code list settings]");
				configFile.WriteLine($"File origin = {Globals.Laboratory.CodeListFileOrigin}");
				// Written with invariant formatting, e.g. 65001 for UTF-8.
				configFile.WriteLine($"Code page = {Globals.Laboratory.CodeListCodePage.ToInvariant()}");
			}

		}
		finally
		{
			// Disposing flushes and closes the file, and this must happen before the reload below
			// reads it. After an exception the file is still closed, but no reload runs.
			if (configFile is not null)
			{
				((IDisposable)configFile).Dispose();
			} // If Not configFile Is Nothing Then
		}

		// Reads back the file just written, passing modifyLabMode along with true.
		ReadConfigurationFile(modifyLabMode, true);
	}

	/// <summary>
	/// Prepares a laboratory without a configuration file. It clears the file name, initializes the
	/// lab and sets code list and notification defaults. It optionally defines the core data
	/// fields, then loads expert rules, the default report format and the departments.
	/// </summary>
	public static void CreateNewLabDefault(bool glassMode = false, bool useDataDrivenFields = false)
	{
		// CreateNewLabDefault creates data and arrays required when no lab INI is
		// present - based on a stripped down version of ExpertNRLDALLread

		// Create a new lab from the default ini file

		Globals.Laboratory.ConfigurationFile = string.Empty;
		InitializeLaboratory(glassMode);
		Globals.Laboratory.CodeListFileOrigin = EncodingHelper.FileTypes.Unicode;
		// The UTF-8 code page is 65001.
		Globals.Laboratory.CodeListCodePage = System.Text.Encoding.UTF8.CodePage;

		Globals.Laboratory.LegacyBreakpointsNotificationYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
		Globals.Laboratory.LegacyBreakpointsNotificationRevisionNumber = AMR_Engine.Constants.BreakpointTableRevisionMinorChangeNumber;
		// DateTime.MaxValue is above MinValue, so a later save writes this date.
		Globals.Laboratory.LegacyBreakpointsNotificationDate = DateTime.MaxValue;

		// Setup predefined datafields data arrays
		if (!useDataDrivenFields)
		{
			modDatabaseTools.DefineCoreDataFields(ref Globals.s_labDataFields);
		}

		// Default expert rules
		modConfigurationRoutines.ReadPredefinedExpertRules();
		// ReadExpertRules takes the file name by reference. It goes through a local, and whatever
		// value comes back is copied to ConfigurationFile.
		var tmpConfigFile = Globals.Laboratory.ConfigurationFile;
		string selectiveConfigurationFormat = DataFileFormats.Text;
		string header1 = "MODIFY ANTIBIOTIC INTERPRETATIONS";
		string legacyHeader1 = "";
		var firstFlag = true;
		modAnalysisRoutines.ExpertRules.ReadExpertRules(ref Globals.s_applicationConfigPath, ref tmpConfigFile, ref selectiveConfigurationFormat, ref header1, ref Globals.s_expertRulesAbxInterpretation, ref legacyHeader1, ref firstFlag);
		Globals.Laboratory.ConfigurationFile = tmpConfigFile;

		DefineDefaultClinicalReportFormat();
		// Departments are replaced by the default list loaded from the application code path.
		Globals.s_departments = DepartmentTypes.DefaultList(Globals.s_applicationCodePath);
	}
}
