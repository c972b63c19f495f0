/*
 * Moves isolate data between a DataGridView row, the data-entry textboxes and a DataRow, and lays
 * out the antibiotic result boxes. EditCurrentRecord loads the selected grid row in a fixed order:
 * hidden fields and organism first, then organism matching, panel choice and drug breakpoint
 * setup, then refilled textboxes and recomputed interpretations. PlaceAbxTextBoxes decides which
 * antibiotic boxes are visible, and places each one through AddCurrentAbxTextBox into a
 * four-column grid per test method. The grid handlers validate in-place edits. They use the shared
 * s_blockCellCheck flag so that writing a corrected value back into a cell does not trigger
 * validation again. CopyFormDataToTable writes the form's text, antibiotic and date boxes back
 * into a DataRow.
 */
#pragma warning disable CS0162, CS0164, CS0219, CS0168

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using static TorroTec.DatabaseHelper;
using static CALNEVIO.Globals;
using static CALNEVIO.modDatabaseTools;
using static CALNEVIO.modMiscellaneous;
using static CALNEVIO.modReports;
using static CALNEVIO.modStartup;
using static CALNEVIO.modTranslation;
using static TorroTec.LabelKeys.CommonLabels;
using static TorroTec.LabelKeys.CommonCALNEVIOMessages;
using static TorroTec.LabelKeys.Monitoring;
using static TorroTec.clsFileIO_SQLite;

namespace CALNEVIO
{

internal partial class DataEntryForm
{

	/// <summary>
	/// Copies each tagged textbox into the matching column of thisRow. A textbox's Tag holds its
	/// index into DataEntryFields, and tags that evaluate below zero are skipped. Only text,
	/// antibiotic and date field types are written here; other types leave the row column
	/// untouched.
	/// </summary>
	private void CopyFormDataToTable(DataRow thisRow)
	{
		foreach (TextBox txtTag in DataEntryFieldList)
		{
			// Conversion.Val reads leading numeric text, so a non-numeric tag evaluates to 0 and
			// maps to DataEntryFields[0].
			int i = (int)Math.Round(Conversion.Val(txtTag.Tag));
			if (i >= 0)
			{
				string dbName = DataEntryFields[i].dbName;
				string dType = DataEntryFields[i].dbType;
				// Null types are compared as empty strings on both sides.
				if ((dType ?? "") == (FieldTypes.Text ?? "") || (dType ?? "") == (FieldTypes.Antibiotic ?? ""))
				{
					string tmpStr;
                    if (!Globals.s_twoByteSystem)
					{
						int cLength = DataEntryFields[i].dbLength;
						tmpStr = txtTag.Text.Trim();
						// The text is trimmed, cut to dbLength characters and trimmed again. For
						// example, "ab cdef" with length 3 becomes "ab " and then "ab".
						if (tmpStr.Length > cLength)
						{
							tmpStr = tmpStr.Substring(0, (int)cLength).Trim();
						}
					}
					else
					{
						// Two-byte systems do the same trim, cut and trim through Strings.Left.
						tmpStr = Strings.Left(txtTag.Text.Trim(), DataEntryFields[i].dbLength).Trim();
					}
					thisRow[dbName] = tmpStr;
				}
				else if ((dType ?? "") == (FieldTypes.Date_ ?? ""))
				{
					// Unparseable text, an empty box or DateTime.MinValue all store DBNull, so
					// clearing a date box clears the column.
					if (DateTime.TryParse(txtTag.Text, out DateTime ttt) && ttt != DateTime.MinValue)
					{
						thisRow[dbName] = ttt;
					}
					else
					{
						thisRow[dbName] = DBNull.Value;
					}
				}
			}
		}
	}
	        
	/// <summary>
	/// Loads the first selected grid row into the form for editing. Hidden values, organism code
	/// and patient ID must be read before organism matching, because panel choice and the drug
	/// breakpoint tables depend on them. Interpretations can only be computed after the drug table
	/// has been rebuilt. Any exception goes to SystemErrorHandler, and the cursor is restored in
	/// finally.
	/// </summary>
	private void EditCurrentRecord()
	{
		try
		{
			int i;
			int j;
			int k;
			string LabPatientID = string.Empty;
			string AntibioticActiveTextBoxName = string.Empty;
			int CurrentInterpretation;

			this.Cursor = Cursors.WaitCursor;

			// Clearing first keeps values from the previously edited record out of fields that
			// this row does not set.
			InitializeRecord(DataEntryInitMode.ClearAll);

			EditingIsolate = true;
			DataGridViewRow dgr = IsolateDisplayGrid.SelectedRows[0];
			// The loop runs i from 0 to Cells.Count - 2 and reads DataEntryFields[i + 1], so field
			// numbers are one ahead of i. For example, 10 cells give i from 0 to 8, which covers
			// fields 1 to 9.
			int numFields = dgr.Cells.Count - 2;

			// Put information from the table row into the data entry form
			int iCol, iFieldNum;

			for (i = 0; i <= numFields; i++)
			{
				// Check for hidden fields first
				if ((DataEntryFields[i + 1].Category ?? "") == (DataFieldSections.Hidden ?? ""))
				{
					string hiddenFieldName = DataEntryFields[i + 1].dbName ?? "";
					if (hiddenFieldName == (CommonFields.Hidden.Country_A ?? ""))
					{
						DataEntryCountryCode = NullSafeString(dgr.Cells[CommonFields.Hidden.Country_A].Value);
					}
					else if (hiddenFieldName == (CommonFields.Hidden.Laboratory ?? ""))
					{
						DataEntryLaboratoryCode = NullSafeString(dgr.Cells[CommonFields.Hidden.Laboratory].Value);
					}
					else if (hiddenFieldName == (CommonFields.Hidden.DateOfDataEntry ?? ""))
					{
						DataEntryEntryDate = NullSafeDate(dgr.Cells[CommonFields.Hidden.DateOfDataEntry].Value);
					}
					else if (hiddenFieldName == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""))
					{
						DataEntrySpecimenCodeNumber = NullSafeString(dgr.Cells[CommonFields.Hidden.SpecimenTypeNumeric].Value);
						// A numeric specimen code at or above the upper bound of s_specimens is
						// cleared. The translation further down then skips it, because it requires
						// a value above 0.
						if (Conversion.Val(DataEntrySpecimenCodeNumber) >= Information.UBound(s_specimens, 1))
						{
							DataEntrySpecimenCodeNumber = string.Empty;
						}
					}
					else if (hiddenFieldName == (CommonFields.Hidden.OrganismType ?? ""))
					{
						_dataEntryOrg.TypeString = NullSafeString(dgr.Cells[CommonFields.Hidden.OrganismType].Value);
					}
					else if (hiddenFieldName == (CommonFields.Hidden.Origin ?? ""))
					{
						DataEntryOrigin = NullSafeString(dgr.Cells[CommonFields.Hidden.Origin].Value);
						if (string.IsNullOrEmpty(DataEntryOrigin))
						{
							// An empty origin defaults to "h", which the antibiotic loop below
							// treats as the human branch. SetOriginType runs with the settled
							// value.
							DataEntryOrigin = "h";
						}
						SetOriginType();
					}
					else if ((DataEntryFields[i + 1].dbType ?? "") == (FieldTypes.Date_ ?? ""))
					{
						// Other hidden date fields accept either a DateTime cell or a string that
						// parses. In every other case ttt stays MinValue and the slot is left
						// unchanged.
						DateTime ttt = DateTime.MinValue;
						if (dgr.Cells[DataEntryFields[i + 1].dbName].Value != null)
						{
							if (dgr.Cells[DataEntryFields[i + 1].dbName].ValueType == typeof(DateTime))
							{
								ttt = NullSafeDate(dgr.Cells[DataEntryFields[i + 1].dbName].Value);
							}
							else if (dgr.Cells[DataEntryFields[i + 1].dbName].ValueType == typeof(string) && !DateTime.TryParse(Conversions.ToString(dgr.Cells[DataEntryFields[i + 1].dbName].Value), out ttt))
							{
								ttt = DateTime.MinValue;
							}
						}
						if (ttt != DateTime.MinValue)
						{
							// Hidden values are stored at index i, not i + 1.
							DataEntryHiddenFieldValue[i] = ttt;
						}
					}
					else
					{
						// Non-date hidden values are stored as text; a null or DBNull cell formats
						// as an empty string.
						DataEntryHiddenFieldValue[i] = string.Format("{0}", dgr.Cells[DataEntryFields[i + 1].dbName].Value);
					}
				}

				// Organism code and patient ID are picked up whether the field is hidden or not.
				if ((DataEntryFields[i + 1].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
				{
					_dataEntryOrg.Code = NullSafeString(dgr.Cells[CommonFields.Microbiology.Organism].Value);
				}
				else if ((DataEntryFields[i + 1].dbName ?? "") == (CommonFields.Origin.PatientID ?? ""))
				{
					LabPatientID = NullSafeString(dgr.Cells[CommonFields.Origin.PatientID].Value);
				}
			}


			// Fill in organism information
			CodeLookup.MatchOrganism(ref _dataEntryOrg, s_allOrganismsTable);
			// Properties cannot be passed by ref, so the type value and string are copied into
			// locals and copied back after GetOrganismType.
			int ss2 = _dataEntryOrg.TypeValue;
			string sss = _dataEntryOrg.TypeString;
			CodeLookup.GetOrganismType(ref ss2, ref sss);
			_dataEntryOrg.TypeValue = ss2;
			_dataEntryOrg.TypeString = sss;

			int argIntCurrentPanelNumber = CurrentPanelNumber;
			string argstrSpecimenCodeNumber = DataEntrySpecimenCodeNumber;
			// GetPanel may change both the panel number and the specimen code, so both are copied
			// back.
			GetPanel(ref argIntCurrentPanelNumber, ref _dataEntryOrg, ref argstrSpecimenCodeNumber);
			CurrentPanelNumber = argIntCurrentPanelNumber;
			DataEntrySpecimenCodeNumber = argstrSpecimenCodeNumber;

			ResetDrugPanelsSelective();

			CurrentDrug[] argTable_CurrentDrugs = DataEntryCurrentDrugs;
			// ResetCurrentDrugs rebuilds the current drug table for the organism and returns the
			// breakpoints it used. ExceptionLoop receives those and may update both the current
			// drugs and the additional breakpoints table.
			List<AMR_Engine.Breakpoint> resetBPs = ResetCurrentDrugs(_dataEntryOrg, DataEntryDrugs, ref argTable_CurrentDrugs, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig);
			DataEntryCurrentDrugs = argTable_CurrentDrugs;

			CurrentDrug[] argTable_CurrentDrugs2 = DataEntryCurrentDrugs;
			CurrentDrug[] argTable_AdditionalBreakpoints = DataEntryAdditionalBreakpoints;
			ExceptionLoop(_dataEntryOrg, DataEntryDrugs, ref argTable_CurrentDrugs2, DataEntrySpeciesBreakpoints, ref argTable_AdditionalBreakpoints, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig, resetBPs);
			DataEntryCurrentDrugs = argTable_CurrentDrugs2;
			DataEntryAdditionalBreakpoints = argTable_AdditionalBreakpoints;

			// refresh antibiotic panel
			AntibioticPanelsComboBox.SelectedIndex = CurrentPanelNumber;

			bool ifShowAllAntibiotics = false;
			// Lays out the antibiotic boxes for the chosen panel; passing true suppresses
			// high-priority alert message boxes while loading.
			PlaceAbxTextBoxes(ref ifShowAllAntibiotics, true);
			

			if (TextBoxFieldNumber.Organism >= 0)
			{
				_codeDescriptionLabels[TextBoxFieldNumber.Organism].Text = _dataEntryOrg.Name;
			}

			// RELOAD THE SELECTED DATA

			// Refill textboxes with data from the recordset
			foreach (TextBox txtTag in DataEntryFieldList)
			{
				// This second pass refills every tagged textbox now that the layout matches the
				// organism.
				i = (int)Math.Round(Conversion.Val(txtTag.Tag));

				if (i >= 0)
				{
					string dbName = DataEntryFields[i].dbName;
					string dbType = DataEntryFields[i].dbType;
					if ((dbType ?? "") == (FieldTypes.Text ?? "") || (dbType ?? "") == (FieldTypes.Numeric ?? "") || (dbType ?? "") == (FieldTypes.Single_ ?? "") || (dbType ?? "") == (FieldTypes.Double_ ?? ""))
					{
						// Concatenating with "" turns a null or DBNull value into an empty string.
						txtTag.Text = Conversions.ToString("" + dgr.Cells[dbName].Value);
					}
					else if ((dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
					{
						txtTag.Text = NullSafeString(dgr.Cells[dbName].Value);
					}
					else if ((dbType ?? "") == (FieldTypes.Date_ ?? ""))
					{
                        if (dgr.Cells[dbName].Value is not DBNull)
						{
							// The display format is the day without a leading zero, the
							// abbreviated month name and a four-digit year.
							txtTag.Text = NullSafeDate(dgr.Cells[dbName].Value).ToString("d-MMM-yyyy");
						}
						else
						{
							txtTag.Text = string.Empty;
						}
					}
				}
			}

			// Translate a numeric Specimen Type to its code for display (older versions used numbers)
			if (Conversion.Val(DataEntrySpecimenCodeNumber) > 0d && TextBoxFieldNumber.SpecimenType >= 0)
			{
				switch (Conversion.Val(DataEntrySpecimenCodeNumber))
				{
					case 20d:
						{
							_standardTextBoxes[TextBoxFieldNumber.SpecimenType].Text = s_specimens[s_specimenTypeNumberListPositions[18]].SpecimenCode.Trim();
							break;
						}
					case 90d:
						{
							_standardTextBoxes[TextBoxFieldNumber.SpecimenType].Text = NullSafeString(dgr.Cells[CommonFields.Specimen.SpecimenType].Value).Trim();
							break;
						}
					default:
						{
							_standardTextBoxes[TextBoxFieldNumber.SpecimenType].Text = s_specimens[s_specimenTypeNumberListPositions[(int)Math.Round(Conversion.Val(DataEntrySpecimenCodeNumber))]].SpecimenCode.Trim();
							break;
						}
				}
			}

			
			CheckQC(ref LabPatientID);

			// Antibiotics
			iCol = Information.UBound(DataEntryCurrentDrugs, 1);
			for (j = 1; j <= iCol; j++)
			{
				ref CurrentDrug tempRefParam = ref DataEntryCurrentDrugs[j];
				if (0 < Strings.Len(_antibioticTextBoxes[j - 1].Text.Trim()))
				{
					tempRefParam.TestResultString = _antibioticTextBoxes[j - 1].Text;
					// GetDrugResultValue takes the result string by ref and may normalise it, and
					// that string is later written back to the box.
					tempRefParam.TestResultValue = modAnalysisRoutines.GetDrugResultValue(ref tempRefParam.TestResultString, DataEntryDrugs[j].TestMethod);
					// A result value of 0 gets no interpretation, but its text is still written
					// back below.
					if (tempRefParam.TestResultValue != 0f)
					{
						
						// For human origin, the main interpretation is computed only when the
						// breakpoint type is Human or empty. Each additional Human breakpoint for
						// drug j then appends ",<interpretation>", so a main "S" plus one extra
						// "R" gives "S,R".
						if (DataEntryOrigin == "h")
						{
							if (tempRefParam.BreakpointType.Equals("Human", StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(tempRefParam.BreakpointType)) // For Human use the main interpretation. Note that in some cases this might be lacking in a .SIR file.
							{
								tempRefParam.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref tempRefParam.TestResultValue, ref tempRefParam.TestResultString, DataEntryDrugs[j].TestMethod, ref tempRefParam.LowBreakPoint, ref tempRefParam.HighBreakPoint, tempRefParam.BreakpointType, !string.IsNullOrEmpty(tempRefParam.SDD_Range));
							}
							// Always populate additional breakpoints
							int NumAdditionalBreakpoints = Information.UBound(DataEntryAdditionalBreakpoints, 1);
							for (i = 1; i <= NumAdditionalBreakpoints; i++)
							{
								ref CurrentDrug tempRefParam32 = ref DataEntryAdditionalBreakpoints[i];
								if (tempRefParam32.BreakpointType.Equals("Human", StringComparison.InvariantCultureIgnoreCase) && tempRefParam32.DrugNumber == j)
								{
									ref string tempRefParam33 = ref DataEntryCurrentDrugs[j].TestInterpretationRaw;
									tempRefParam33 = tempRefParam33 + "," + modAnalysisRoutines.GetRawInterpretation(ref DataEntryCurrentDrugs[j].TestResultValue, ref DataEntryCurrentDrugs[j].TestResultString, DataEntryDrugs[j].TestMethod, ref tempRefParam32.LowBreakPoint, ref tempRefParam32.HighBreakPoint, tempRefParam32.BreakpointType, !string.IsNullOrEmpty(tempRefParam32.SDD_Range));
								}
							}
						}
						else
						{
							// For Veterinary breakpoints always use alternate, as main (human) breakpoint will be blank (always overwrite).
							tempRefParam.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref tempRefParam.TestResultValue, ref tempRefParam.TestResultString, DataEntryDrugs[j].TestMethod, ref tempRefParam.LowBreakPoint, ref tempRefParam.HighBreakPoint, tempRefParam.BreakpointType, !string.IsNullOrEmpty(tempRefParam.SDD_Range));
							// But Always populate additional breakpoints (such as IE_BREAKPOINT_TYPE_CLSI_ID)
							int NumAdditionalBreakpoints = Information.UBound(DataEntryAdditionalBreakpoints, 1);
							// For other origins, every additional breakpoint of drug j is
							// appended, whatever its type.
							for (i = 1; i <= NumAdditionalBreakpoints; i++)
							{
								ref CurrentDrug tempRefParam34 = ref DataEntryAdditionalBreakpoints[i];
								if (tempRefParam34.DrugNumber == j)
								{
									ref string tempRefParam35 = ref DataEntryCurrentDrugs[j].TestInterpretationRaw;
									tempRefParam35 = tempRefParam35 + "," + modAnalysisRoutines.GetRawInterpretation(ref DataEntryCurrentDrugs[j].TestResultValue, ref DataEntryCurrentDrugs[j].TestResultString, DataEntryDrugs[j].TestMethod, ref tempRefParam34.LowBreakPoint, ref tempRefParam34.HighBreakPoint, tempRefParam34.BreakpointType, !string.IsNullOrEmpty(tempRefParam34.SDD_Range));
								}
							}
						}

					}
					// Writes back the possibly normalised result string and refreshes the drug
					// label.
					_antibioticTextBoxes[j - 1].Text = tempRefParam.TestResultString;
					_antibioticLabels[j - 1].Text = DataEntryDrugs[j].DrugCodeDisplay;
				}
				else
				{
					// An empty box clears the result string, the interpretation and the value.
					tempRefParam.TestResultString = string.Empty;
					tempRefParam.TestInterpretationRaw = string.Empty;
					tempRefParam.TestResultValue = 0f;
				}
			}


			if (Globals.s_ifUseExpertRulesDataEntry)
			{
				// With expert rules enabled for data entry, field values are reloaded from the
				// textboxes after the drug results are set.
				LoadFieldValuesFromTextBoxes();
			}

			// Text box labels
			k = 0 - 1;
			for (i = 0; i <= k; i++)
			{
				if ((DataEntryFields[Conversions.ToInteger(_standardTextBoxes[i].Tag)].dbType ?? "") == (FieldTypes.Date_ ?? ""))
				{
					AntibioticActiveTextBoxName = string.Empty;
				}
				else
				{
					CurrentInterpretation = (int)Math.Round(Conversion.Val(_standardTextBoxes[i].Tag));
					DataField[] dataFields = DataEntryFields;
					string textBoxText = _standardTextBoxes[i].Text;
					MatchOtherCodes(ref dataFields, ref CurrentInterpretation, ref textBoxText, ref AntibioticActiveTextBoxName);
					DataEntryFields = dataFields;
					_standardTextBoxes[i].Text = textBoxText;
				}
				_standardTextBoxLabels[i].Text = DynamicTranslator.DataField(AntibioticActiveTextBoxName);
			}

			if (Globals.Laboratory.GlassMode)
			{
				// Called like an event handler with null sender and arguments.
				CalculateGlassInfectionOrigin(null, null);
			}

			iFieldNum = 0;
			// Runs only after all interpretations above are set, with the alert suppression flag
			// passed as true.
			AdjustAntibioticBackgroundAndInterpretation(ref iFieldNum, true);
		}
		catch (Exception exc)
		{
			bool unused = false;
			SystemErrorHandler(exc, "EditCurrentRecord", ModuleName, false, ref unused, false);
		}
		finally
		{
			this.Cursor = Cursors.Arrow;
		}
	}
    
    /// <summary>
    /// Decides which antibiotic boxes to show and where. Panel 0, a panel with no drugs, or
    /// ifShowAllAntibiotics show every drug in file order. Otherwise only the panel's drugs are
    /// shown, in panel sequence, and the rest are hidden. Afterwards it enables and checks the
    /// test-method options, stacks the three method panels and resizes the results section.
    /// </summary>
    private void PlaceAbxTextBoxes(ref bool ifShowAllAntibiotics, bool suppressHighPriorityAlertMessageBoxes = false)
	{
		int CurrentDrugIndex;

		int ColLTR = 0;
		int RowLTR = 0;
		int TestMethod = 0;
		bool ifShowAbxPanels;
		int DrugLabelTop;
		int i;
		int MaxPanelHeight;
		bool[] ifShowTestMethod;
		int[] NumVisibleDrugs = new int[3];
		int[] LastVisibleDrug = new int[3];
		int iCurrentDrug;
		int miCurrentDrug;
		int IfFirstPassComplete;

		// Rebuilt on every call; for each test method (0 to 2) it maps a display position to a
		// drug index.
		_drugNumberInPanelSequence = new int[3, NumDrugsInFile + 1];

		DrugLabelTop = _standardTextBoxes[0].Top;

		ifShowAbxPanels = false;
		// Only a nonzero panel with at least one nonzero entry restricts which drugs are shown.
		if (CurrentPanelNumber != 0)
		{
			for (i = 1; i <= Information.UBound(DataEntryDrugs, 1); i++)
			{
				if (_dataEntryDrugPanels[CurrentPanelNumber, i] != 0)
				{
					ifShowAbxPanels = true;
					break;
				}
			}
		}

		ifShowTestMethod = new bool[3];

		if (!ifShowAbxPanels | ifShowAllAntibiotics)
		{
			for (CurrentDrugIndex = 1; CurrentDrugIndex <= Information.UBound(DataEntryDrugs, 1); CurrentDrugIndex++)
			{
				AddCurrentAbxTextBox(ref ColLTR, ref RowLTR, ref TestMethod, CurrentDrugIndex, DrugLabelTop, ref NumVisibleDrugs, ref LastVisibleDrug);
			}
			// With all drugs shown, a test method's option is enabled when any drug uses that
			// method.
			for (TestMethod = 0; TestMethod <= 2; TestMethod++)
			{
				for (i = 1; i <= Information.UBound(DataEntryDrugs, 1); i++)
				{
					if ((int)DataEntryDrugs[i].TestMethod == TestMethod)
					{
						ifShowTestMethod[TestMethod] = true;
						break;
					}
				}
			}
		}
		else
		{
			bool[] ifShownAbxTextBoxes = new bool[Information.UBound(DataEntryDrugs, 1) + 1];
			for (CurrentDrugIndex = 1; CurrentDrugIndex <= Information.UBound(DataEntryDrugs, 1); CurrentDrugIndex++)
			{
				ifShownAbxTextBoxes[CurrentDrugIndex] = false;
			}

			iCurrentDrug = Information.UBound(DataEntryDrugs, 1);
			// Panel entries hold each drug's sequence number. The outer loop walks the numbers 1,
			// 2, 3 and so on, and places the first drug holding each one. If drug 1 holds 2 and
			// drug 2 holds 1, drug 2 is placed first.
			for (miCurrentDrug = 1; miCurrentDrug <= iCurrentDrug; miCurrentDrug++)
			{
				for (CurrentDrugIndex = 1; CurrentDrugIndex <= Information.UBound(DataEntryDrugs, 1); CurrentDrugIndex++)
				{
					if (_dataEntryDrugPanels[CurrentPanelNumber, CurrentDrugIndex] == miCurrentDrug)
					{
						AddCurrentAbxTextBox(ref ColLTR, ref RowLTR, ref TestMethod, CurrentDrugIndex, DrugLabelTop, ref NumVisibleDrugs, ref LastVisibleDrug);
						ifShownAbxTextBoxes[CurrentDrugIndex] = true;
						break;
					}
				}
			}

			// Drugs not placed have their label, box and interpretation label hidden.
			for (CurrentDrugIndex = 1; CurrentDrugIndex <= Information.UBound(DataEntryDrugs, 1); CurrentDrugIndex++)
			{
				if (!ifShownAbxTextBoxes[CurrentDrugIndex])
				{
					_antibioticLabels[CurrentDrugIndex - 1].Visible = false;
					_antibioticTextBoxes[CurrentDrugIndex - 1].Visible = false;
					_antibioticInterpretationLabels[CurrentDrugIndex - 1].Visible = false;
				}
			}
			for (CurrentDrugIndex = 1; CurrentDrugIndex <= Information.UBound(DataEntryDrugs, 1); CurrentDrugIndex++)
			{
				// In panel mode, a test method is enabled when any drug with a nonzero panel entry
				// uses it.
				if (_dataEntryDrugPanels[CurrentPanelNumber, CurrentDrugIndex] != 0)
				{
					ifShowTestMethod[(int)DataEntryDrugs[CurrentDrugIndex].TestMethod] = true;
				}
			}
		}

		for (TestMethod = 0; TestMethod <= 2; TestMethod++)
		{
			_testMethodOptions[TestMethod].Enabled = ifShowTestMethod[TestMethod];
		}
		// Checks the lab's default test method when it is enabled, otherwise the first enabled
		// method. If none is enabled, nothing is checked.
		if (ifShowTestMethod[Globals.Laboratory.DefaultTestMethod])
		{
			_testMethodOptions[Globals.Laboratory.DefaultTestMethod].Checked = true;
		}
		else
		{
			for (TestMethod = 0; TestMethod <= 2; TestMethod++)
			{
				if (ifShowTestMethod[TestMethod])
				{
					_testMethodOptions[TestMethod].Checked = true;
					break;
				}
			}
		}
		for (TestMethod = 0; TestMethod <= 2; TestMethod++)
		{
			// All three options share one top, below the results frame's textbox rows plus two
			// combo-box heights.
			_testMethodOptions[TestMethod].Top = _standardTextBoxes[0].Top + _standardTextBoxes[0].Height * TextBoxesPerFrame[ResultsFrame] + AntibioticPanelsComboBox.Height * 2;
		} //end for

		// The three method panels are given the same top, left and width, so they overlay each
		// other.
		_testMethodPanels[0].Top = _standardTextBoxes[0].Top + _standardTextBoxes[0].Height * (TextBoxesPerFrame[ResultsFrame] + 3) + 5;
		MaxPanelHeight = 0;
		for (TestMethod = 0; TestMethod <= 2; TestMethod++)
		{
			Panel thisPanel = _testMethodPanels[TestMethod];
			thisPanel.Top = _testMethodPanels[0].Top;
			thisPanel.Left = _testMethodPanels[0].Left;
			thisPanel.Width = _testMethodPanels[0].Width;
            thisPanel.BorderStyle = BorderStyle.None;
			if (NumVisibleDrugs[TestMethod] != 0)
			{
				// The panel height reaches half a box below the last box placed in the panel.
				thisPanel.Height = (int)Math.Round(_antibioticTextBoxes[LastVisibleDrug[TestMethod] - 1].Top + _antibioticTextBoxes[LastVisibleDrug[TestMethod] - 1].Height * 1.5);
			}
			else
			{
				// A method with no visible drugs gets a minimal height measured from the label
				// start.
				thisPanel.Height = (int)Math.Round(DrugLabelTop + _antibioticTextBoxes[0].Height * 1.5);
			}
			if (thisPanel.Height > MaxPanelHeight)
			{
				MaxPanelHeight = thisPanel.Height;
			}
            // Force RTL on dynamically shown panels
            if (_testMethodPanels[TestMethod].RightToLeft == RightToLeft.Yes)
            {
                UpdateRightToLeftSettings(_testMethodPanels[TestMethod]);
            }
        } //end for


		// The results section grows to fit the tallest panel plus one textbox height, and section
		// 9 is moved below it.
		_dataEntrySections[ResultsFrame].Height = _testMethodPanels[0].Top + MaxPanelHeight + _standardTextBoxes[0].Height;
		_dataEntrySections[9].Top = OriginTypeComboBox.Top + _dataEntrySections[ResultsFrame].Top + _dataEntrySections[ResultsFrame].Height;

		IfFirstPassComplete = 0;
		AdjustAntibioticBackgroundAndInterpretation(ref IfFirstPassComplete, suppressHighPriorityAlertMessageBoxes);
	}
    
    /// <summary>
    /// Places one drug into the next slot of its test method's four-column grid. It updates the
    /// per-method visible count, the last visible drug and the sequence table through the ref
    /// arrays. For example, the sixth drug of a method goes to column 2, row 2, with TabIndex 4 * 1
    /// + 1 = 5.
    /// </summary>
    private void AddCurrentAbxTextBox(ref int drugCol, ref int drugRow, ref int testMethod, int currentDrugIndex, int txtAntibioticStartTop, ref int[] visibleDrugsCountByMethod, ref int[] lastVisibleDrug)
	{
		// Row spacing is 1.125 times the text height of "W" in the form font.
		int deltaVertical = (int)Math.Round(TextHeight("W", Font) * 1.125);
		testMethod = (int)DataEntryDrugs[currentDrugIndex].TestMethod;
		lastVisibleDrug[testMethod] = currentDrugIndex;
		visibleDrugsCountByMethod[testMethod]++;
		drugCol = (visibleDrugsCountByMethod[testMethod] - 1) % 4 + 1;
		drugRow = (visibleDrugsCountByMethod[testMethod] - 1) / 4 + 1;

        // Tab order runs row by row within the method: 0, 1, 2 and 3 on the first row, then 4
        // onward.
        _antibioticTextBoxes[currentDrugIndex - 1].TabIndex = 4 * (drugRow - 1) + (drugCol - 1);
        _drugNumberInPanelSequence[testMethod, visibleDrugsCountByMethod[testMethod]] = currentDrugIndex;

		int txtAntibioticWidth = _antibioticLabels[0].Width + _antibioticTextBoxes[0].Width + _antibioticInterpretationLabels[0].Width;

		//Antibiotic drug indicators (acronyms)
        Label currentLabel; 
		currentLabel = _antibioticLabels[currentDrugIndex - 1];
		currentLabel.Width = TextWidth("WWW", Font);
		currentLabel.Top = txtAntibioticStartTop + 1 + (drugRow - 1) * deltaVertical;
		// Each column starts at a quarter of the parent width, offset by a fifth of the combined
		// label, box and interpretation width of the first drug.
		currentLabel.Left = (int)Math.Round(currentLabel.Parent.Width / 4.0 * (drugCol - 1) + txtAntibioticWidth / 5.0);
		currentLabel.Text = DataEntryDrugs[currentDrugIndex].DrugCodeDisplay;
        currentLabel.Visible = true;


        //Antibiotic data entry textboxes.

        TextBox currentTextbox;
		currentTextbox = _antibioticTextBoxes[currentDrugIndex - 1];
		// The box sits 2 pixels above its label and just to the right of it; the interpretation
		// label follows just to the right of the box.
		currentTextbox.Top = _antibioticLabels[currentDrugIndex - 1].Top - 2;
		currentTextbox.Width = TextWidth("WWW", Font);
		currentTextbox.Left = _antibioticLabels[currentDrugIndex - 1].Right + 1;
        if (testMethod == 0)
        {
            currentTextbox.MaxLength = 3; // Disc diffusion Mediums limited to 3 chars
        }
        else
        {
            currentTextbox.MaxLength = 6;  // All others limited to 6 chars
        }
        currentTextbox.Visible = true;

		Label currentInterpretationLabel;
		currentInterpretationLabel = _antibioticInterpretationLabels[currentDrugIndex - 1];
		currentInterpretationLabel.Top = _antibioticLabels[currentDrugIndex - 1].Top;
		currentInterpretationLabel.Left = _antibioticTextBoxes[currentDrugIndex - 1].Right + 1;
		currentInterpretationLabel.Visible = true;
	}

	private void IsolateDisplayGrid_CellLeave(object sender, DataGridViewCellEventArgs e)
	{
		if (EditTable)
		{
			//enter/exit event
			SelectionChanged = false;
			// BeginEdit(false) enters edit mode without selecting the cell's whole text.
			IsolateDisplayGrid.BeginEdit(false);
		}
	}

	/// <summary>
	/// Validates a cell edited directly in the grid and writes back any normalised value.
	/// s_blockCellCheck stays set while the handler writes a cell, so the CellValueChanged raised
	/// by that write returns at once.
	/// </summary>
	private void IsolateDisplayGrid_CellValueChanged(object sender, DataGridViewCellEventArgs e)
	{
		// cancel check if in midst of updates
		if (s_blockCellCheck)
		{
			return;
		}
		try
		{
			string currentCellContents;
			string newCellContent;
			int dataFieldNumber;

			if (EditTable)
			{
				currentCellContents = IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value.ToString();
				newCellContent = currentCellContents;
				// GridColumnsFieldNumber maps a grid column to its DataEntryFields index.
				dataFieldNumber = GridColumnsFieldNumber[e.ColumnIndex];
				if ((DataEntryFields[dataFieldNumber].dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
				{
					int testMethod = 0;
					// The sixth character of the column's field name picks the test method (D, M
					// or E); any other character leaves testMethod at 0.
					switch ((Strings.Mid(DataEntryFields[dataFieldNumber].dbName, 6, 1) ?? ""))
					{
						case "D":
							testMethod = (int)Drug.TestCodes.Disc_Diffusion;
							break;
						case "M":
							testMethod = (int)Drug.TestCodes.MIC;
							break;
						case "E":
							testMethod = (int)Drug.TestCodes.Etest;
							break;
					}
					
					bool ifValidEntry;
                    ifValidEntry = CheckValidAntibioticResult(ref currentCellContents, testMethod);
					if (!ifValidEntry)
					{
						// This write is not wrapped in s_blockCellCheck, so the handler runs again
						// on the emptied cell.
						IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value = string.Empty;
					}
					else
					{
						// The return value is not used; the call only normalises
						// currentCellContents by ref, and the cell is rewritten only when the text
						// changed.
						modAnalysisRoutines.GetDrugResultValue(ref currentCellContents, (Drug.TestCodes)testMethod);
						if ((currentCellContents ?? "") != (newCellContent ?? ""))
						{
							s_blockCellCheck = true;
							IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value = currentCellContents;
							s_blockCellCheck = false;
						}
					}
				}
				else
				{
					DateTime startDate = default;
					DateTime endDate = default;
					bool rejectEntry = false;

					// We'll define it locally since we need to pass all refs
					bool localCheckValidEntry()
					{
						bool res = true;
						string msg = "";
						DataField[] dfs = DataEntryFields;
						string inst = DataEntryInstitution;
						string dept = DataEntryDepartment;
						string loc = DataEntryLocationType;
						string spec = DataEntrySpecimenCodeNumber;
						ListBox clv = CodeValueListBox;
						DoubleBufferedDataGridView cdg = CodeDataGridView;

						bool retVal = modAnalysisRoutines.CheckValidEntry(ref currentCellContents, ref dataFieldNumber, ref res, ref msg, ref rejectEntry, ref dfs, ref inst, ref dept, ref loc, ref spec, ref _dataEntryOrg, startDate, endDate, ref clv, ref cdg);

						DataEntryFields = dfs;
						DataEntryInstitution = inst;
						DataEntryDepartment = dept;
						DataEntryLocationType = loc;
						DataEntrySpecimenCodeNumber = spec;
						CodeValueListBox = clv;
						CodeDataGridView = cdg;

						return retVal;
					}

					if (localCheckValidEntry())
					{
						if ((currentCellContents ?? "") != (newCellContent ?? ""))
						{
							s_blockCellCheck = true;
							IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value = currentCellContents;
							s_blockCellCheck = false;
						}
						s_blockCellCheck = true;
						// Holds the flag while UpdateAssociatedFields runs, so grid changes it
						// causes are not validated again.
						UpdateAssociatedFields(currentCellContents, dataFieldNumber);
						s_blockCellCheck = false;
					}
				}
			}
		}
		catch (Exception exc)
		{
			// Any error is shown with its source in a message box, and the cursor is reset in
			// finally.
			MessageBox.Show(exc.Message.ToString() + "\r\nSource:  " + exc.Source.ToString());
		}
		finally
		{
			this.Cursor = Cursors.Arrow;
		}
	}
}

} // namespace CALNEVIO
