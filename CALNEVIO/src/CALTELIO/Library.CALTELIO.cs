using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using CALNEVIO;

namespace CALNEVIO.CALTELIO
{
	/// <summary>
	/// Configures the current laboratory for the study, working on the shared Globals arrays.
	/// </summary>
	internal class Library
	{
		/// <summary>
		/// Order matters: drugs are appended in this order for each test method, so their indices
		/// in the panel arrays follow it.
		/// </summary>
		private static List<string> EGASP_DrugList { get; set; } = ["CFM", "CRO", "AZM", "GEN", "CIP"];

		/// <summary>
		/// Switches the laboratory configuration to EGASP mode, adding the EGASP data fields and antibiotics.
		/// </summary>
		public static bool CreateUpdateLab_CALTELIO(Form parentForm)
		{
			string guidelineCode = "CLSI";

			using (GuidelineSelection GuidelineForm = new GuidelineSelection())
			{
				string lblString = "GUIDELINES";
				GuidelineForm.LoadForm(ref lblString);

				FormHelper.ShowModalChild(parentForm, GuidelineForm);
				GuidelineForm.RetrieveFormOptions(ref guidelineCode);
			}

			// An empty code after the dialog means the user cancelled; nothing in the lab
			// configuration has been changed at that point.
			if (!string.IsNullOrEmpty(guidelineCode))
			{
				guidelineCode = Drug.GetGuidelines(ref guidelineCode);
			}
			else
			{
				return false;
			}

			Globals.Laboratory.HumanLab = true;
			Globals.Laboratory.AnimalLab = false;
			Globals.Laboratory.FoodLab = false;
			Globals.Laboratory.EnvironmentalLab = false;
			Globals.Laboratory.EGASP_Mode = true;

			#region Load the Data Fields from the EGASP File Format

			DataField[] EGASP_Fields = new DataField[1];
			string modFileName = DataFileFormats.CALTELIO_Study;

			if (modDatabaseTools.ReadModuleFields(Globals.s_dataFieldsTable, modFileName, ref EGASP_Fields))
			{
				// Index 0 of the module field array is skipped, consistent with the 1-based arrays
				// used throughout.
				for (int k = 1, loopTo = EGASP_Fields.Length; k < loopTo; k++)
				{
					// If those data fields do not exist, they will be added
					DataField thisField = EGASP_Fields[k];

					// Field names are compared case-insensitively, so an existing field with the
					// same name in any case is not added twice.
					if (!Globals.s_labDataFields.Skip(1).Any(existingField => existingField.dbName.ToUpperInvariant() == thisField.dbName.ToUpperInvariant()))
					{
						// The count is incremented before resizing because the array holds a slot
						// 0 plus count entries.
						Globals.s_numLabDataFieldsWithoutAbx += 1;
						Array.Resize(ref Globals.s_labDataFields, Globals.s_numLabDataFieldsWithoutAbx + 1);
						Globals.s_labDataFields[Globals.s_numLabDataFieldsWithoutAbx] = thisField;

						modDatabaseTools.DefineDataField(ref Globals.s_numLabDataFieldsWithoutAbx, ref Globals.s_labDataFields, ref thisField.dbName, ref thisField.dbLength, ref thisField.dbType, ref thisField.Description, ref thisField.Category, ref thisField.CodeList.DictListType, ref thisField.CodeList.DictFilePath, ref thisField.CodeList.DictFileName, ref thisField.CodeList.DictFieldNameCalnevioCode, ref thisField.CodeList.DictFieldNameDescription, ref thisField.Human, ref thisField.Animal, ref thisField.Food, ref thisField.Environment, ref thisField.IsolateListing);
					}
				}
			}

			#endregion

			#region Setup defined drugs

			Drug[] labDrugs = Globals.s_labDrugs.ToArray()!;
			int numDrg = labDrugs.Length - 1;
			// Room is reserved for every study drug under both Disk and MIC. With 5 drugs that is
			// 10 slots, more than the 9 actually used, because CIP has no MIC entry.
			int maxDrg = numDrg + (EGASP_DrugList.Count * 2) - 1;

			Array.Resize(ref labDrugs, maxDrg + 1); // WDBOps B (included one reserved slot)

			int[,] aPanel = new int[Globals.s_numPanels + 1, maxDrg + 1]; // WDBOps B (included one reserved slot)
			int[,] aPanelS = new int[Globals.s_numPanels + 1, maxDrg + 1]; // WDBOps B (included one reserved slot)

			using (DataView antibioticsView = new DataView(Globals.s_antibioticsTable))
			{
				int thisDrugIndex = 0; // Referenced when adding the profile drugs

				foreach (Drug.TestCodes whichTest in new Drug.TestCodes[] { Drug.TestCodes.Disk, Drug.TestCodes.MIC })
				{
					foreach (string drugCode in EGASP_DrugList)
					{
						// CIP is skipped for MIC, so the MIC pass adds at most 4 drugs.
						if (whichTest == Drug.TestCodes.MIC && drugCode == "CIP")
						{
							// Cipro is not performed by MIC in EGASP
							continue;
						}

						string Potency = string.Empty;
						// Here we retrieve the disk potency from the first row of the antibiotic
						// table with the selected guideline. The potency is passed into
						// MakeDrugCodeComplete below.
						antibioticsView.RowFilter = $"[CALNEVIO_ABX_CODE] = '{drugCode.EscapeRowFilterTerm()}' AND [{guidelineCode}] = 1";
						if (antibioticsView.Count >= 1)
						{
							Potency = antibioticsView[0]["POTENCY"].NullSafeString();
						}
						// If the selected drug is not found for the selected guideline, try to
						// find it in CLSI.
						else if (guidelineCode != "CLSI")
						{
							antibioticsView.RowFilter = $"[CALNEVIO_ABX_CODE] = '{drugCode.EscapeRowFilterTerm()}' AND [CLSI] = 1";
							if (antibioticsView.Count >= 1)
							{
								Potency = antibioticsView[0]["POTENCY"].NullSafeString();
							}
						}

						bool isPanelDrug = true;
						string drugCodeComplete = modConfigurationRoutines.MakeDrugCodeComplete(drugCode, guidelineCode, whichTest, Potency, isPanelDrug);
						bool isExistingDrug = false;

						// The search runs over the original Globals array rather than labDrugs, so
						// drugs added earlier in this loop are not found by it.
						for (int i = 1, loopTo = Microsoft.VisualBasic.Information.UBound(Globals.s_labDrugs, 1); i <= loopTo; i++)
						{
							// Check to see if the drug has been added for this guideline
							if (drugCodeComplete == Globals.s_labDrugs[i].DrugCodeComplete)
							{
								isExistingDrug = true;
								thisDrugIndex = i;
								break;
							}
						}

						int drugIndex;

						if (!isExistingDrug)
						{
							numDrg += 1;
							drugIndex = numDrg;
							labDrugs[drugIndex].DrugCode = drugCode;
							labDrugs[drugIndex].DiskPotency = Potency;
							labDrugs[drugIndex].DrugGuideline = guidelineCode;
							labDrugs[drugIndex].TestMethod = whichTest;
							labDrugs[drugIndex].DrugCodeComplete = drugCodeComplete;
						}
						else
						{
							drugIndex = thisDrugIndex;
						}

						// Row 15 is written directly, so this relies on s_numPanels being at least
						// 15, otherwise the index is out of range.
						aPanel[15, drugIndex] = -1; // Set all to not reportable by default
					}
				}
			}

			// The array is trimmed to the drugs actually used, dropping the spare reserved slots.
			Array.Resize(ref labDrugs, numDrg + 1);

			// Setup panels

			// Re-dim the drug panel arrays
			int[,] oldDP = aPanel;
			// Panel rows are fixed at 21. If s_numPanels + 1 is larger, the extra rows fall
			// outside the new array and Array.Copy throws.
			aPanel = new int[21, numDrg + 1]; // EGASP has always had +4 spare panels

			if (oldDP is not null)
			{
				// Double for loop optimized copying for 2-dimensional rectangular arrays that can handle uneven dimension lengths
				for (int i = 0, loopTo = (oldDP.Length / oldDP.GetLength(1)) - 1; i <= loopTo; i++) // go through all the inner arrays
				{
					// Each row is copied on its own because the two arrays have different row
					// widths, so a single flat copy would misalign the columns.
					Array.Copy(oldDP, i * oldDP.GetLength(1), aPanel, i * aPanel.GetLength(1), Math.Min(oldDP.GetLength(1), aPanel.GetLength(1)));
				}
			}

			int[,] oldSDP = aPanelS;
			aPanelS = new int[21, numDrg + 1]; // EGASP has always had +4 spare panels

			if (oldSDP is not null)
			{
				// Double for loop optimized copying for 2-dimensional rectangular arrays that can handle uneven dimension lengths
				for (int i = 0, loopTo = (oldSDP.Length / oldSDP.GetLength(1)) - 1; i <= loopTo; i++) // go through all the inner arrays
				{
					Array.Copy(oldSDP, i * oldSDP.GetLength(1), aPanelS, i * aPanelS.GetLength(1), Math.Min(oldSDP.GetLength(1), aPanelS.GetLength(1)));
				}
			}

			// Load arrays into master storage
			Globals.s_labDrugs = labDrugs.ToArray();

			Globals.s_drugPanels = new int[aPanel.GetLength(0), aPanel.GetLength(1)];
			// A flat copy is valid here because source and destination have identical dimensions.
			Array.Copy(aPanel, Globals.s_drugPanels, aPanel.Length);

			Globals.s_drugPanelsSelective = new int[aPanelS.GetLength(0), aPanelS.GetLength(1)];
			Array.Copy(aPanelS, Globals.s_drugPanelsSelective, aPanelS.Length);

			int[,] oldPD = Globals.s_profileDrugs;
			// The existing profile rows are kept and widened to the new drug count; Array.Copy
			// throws if the old array has more than 31 rows.
			Globals.s_profileDrugs = new int[31, numDrg + 1]; // This has always been 31 panels for EGASP due to it's base and other customizations

			if (oldPD is not null)
			{
				// Double for loop optimized copying for 2-dimensional rectangular arrays that can handle uneven dimension lengths
				for (int i = 0, loopTo = (oldPD.Length / oldPD.GetLength(1)) - 1; i <= loopTo; i++) // go through all the inner arrays
				{
					Array.Copy(oldPD, i * oldPD.GetLength(1), Globals.s_profileDrugs, i * Globals.s_profileDrugs.GetLength(1), Math.Min(oldPD.GetLength(1), Globals.s_profileDrugs.GetLength(1)));
				}
			}

			// Drug details must be loaded before the first drug's guideline is read as the lab
			// default.
			modConfigurationRoutines.GetDrugInformation(ref Globals.s_labDrugs);

			if (Microsoft.VisualBasic.Information.UBound(Globals.s_labDrugs, 1) >= 1)
			{
				// Default the guideline and test method to the first drug that's loaded
				Globals.Laboratory.BreakpointReference = Globals.s_labDrugs[1].DrugGuideline;
				Globals.Laboratory.DefaultTestMethod = (int)Globals.s_labDrugs[1].TestMethod;
			}
			else
			{
				Globals.Laboratory.BreakpointReference = "CLSI";
			}

			// Breakpoints are refreshed only after BreakpointReference has been set, so they
			// follow the new default guideline.
			modConfigurationRoutines.UpdateBreakpoints();

			// Add the Expert Rule Sets
			// For WHO EGASP, that's just a single rule set at this time
			Globals.Laboratory.PredefinedExpertRuleSets = new string[] { null, ExpertRuleSets.EGASP };

			#endregion

			return true;
		}
	}
}
