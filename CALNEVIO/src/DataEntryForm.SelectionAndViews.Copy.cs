/*
 * Handles what the data entry form does with a chosen list entry, switches between the field-entry
 * view and the isolate table view, reacts to test-method radio buttons, and takes caliper
 * readings. UpdateFieldWithSelection writes the chosen code into the current text box and then
 * acts by field type. For an organism it rebuilds, in order, the organism type, the antibiotic
 * panel, the current drugs and the breakpoints. The two view methods toggle the same panels in
 * opposite directions. TestMethodOptions_CheckedChanged resizes the results section and focuses a
 * matching drug box. ReadCaliper parses a number and writes it into the active control through
 * Invoke.
 */
using System;
using System.Windows.Forms;
using AMR_Engine;

using TorroTec;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using Strings = Microsoft.VisualBasic.Strings;
using Conversion = Microsoft.VisualBasic.Conversion;

namespace CALNEVIO
{
	partial class DataEntryForm : FormTemplate
	{

		private void UpdateFieldWithSelection(string listCode, string listDescription)
		{
			// The current text box's Tag holds the field number that indexes DataEntryFields. Val
			// reads the leading number and Round makes it whole, so a Tag of "12" selects
			// DataEntryFields[12].
			var loDataField = DataEntryFields[Conversions.ToInteger(Math.Round(Conversion.Val(DataEntryFieldList[CurrentTextBoxNumber].Tag)))];

			// no parsing for antibiotic entries
			if ((loDataField.dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
				return;
			// Antibiotic fields have already returned above, so only other fields receive the code
			// here.
			DataEntryFieldList[CurrentTextBoxNumber].Text = listCode;

			// special actions depending on type of entry
			switch (loDataField.dbName ?? "")
			{
				case var @case when @case == (CommonFields.Specimen.SpecimenType ?? ""):
					{
						// A negative field number means the field is not on the form, so
						// everything below is skipped.
						if (TextBoxFieldNumber.SpecimenType >= 0)
						{
							var textBox = _standardTextBoxes[TextBoxFieldNumber.SpecimenType];
							bool argExitFlag = false;
							// CheckValidTextBoxEntry takes the box and the description by ref. The
							// box is written back into the array, and the label shows the
							// description as that call left it.
							CheckValidTextBoxEntry(ref textBox, ref listDescription, ref argExitFlag);
							_standardTextBoxes[TextBoxFieldNumber.SpecimenType] = textBox;
							_codeDescriptionLabels[TextBoxFieldNumber.SpecimenType].Text = listDescription;
							int fieldNumber = (int)Math.Round(Conversion.Val(DataEntryFieldList[CurrentTextBoxNumber].Tag));
							TextBoxValueChanged(ref fieldNumber);
						}

						break;
					}
				case var case1 when case1 == (CommonFields.Microbiology.Organism ?? ""):
					{
						if (TextBoxFieldNumber.Organism >= 0)
						{
							var textBox1 = _standardTextBoxes[TextBoxFieldNumber.Organism];
							bool argExitFlag1 = false;
							CheckValidTextBoxEntry(ref textBox1, ref listDescription, ref argExitFlag1);
							_standardTextBoxes[TextBoxFieldNumber.Organism] = textBox1;

							// The code is padded with three spaces and cut to three characters, so
							// "SA" becomes "SA " and "ABCD" becomes "ABC".
							_dataEntryOrg.Code = Strings.Left(_standardTextBoxes[TextBoxFieldNumber.Organism].Text.Trim() + Strings.Space(3), 3);
							_dataEntryOrg.Name = DynamicTranslator.Organism(listDescription);
							_codeDescriptionLabels[TextBoxFieldNumber.Organism].Text = _dataEntryOrg.Name;

							// InStr is 1-based, so a result of 1 means the description starts with
							// "Salmonella", matched case-sensitively.
							if (Strings.InStr(listDescription, "Salmonella", Microsoft.VisualBasic.CompareMethod.Binary) == 1)
							{
								CheckSalmonella(ref listDescription);
							}

							int iType = 0;
							string strType = _dataEntryOrg.TypeString;
							// The organism type is resolved before GetPanel, which receives the
							// updated _dataEntryOrg. The properties are copied to locals because
							// properties cannot be passed by ref, and the results are copied back
							// after each call.
							CodeLookup.GetOrganismType(ref iType, ref strType);
							_dataEntryOrg.TypeString = strType;
							_dataEntryOrg.TypeValue = iType;

							int panelNumber = CurrentPanelNumber;
							string specimenCodeNumber = DataEntrySpecimenCodeNumber;
							modDatabaseTools.GetPanel(ref panelNumber, ref _dataEntryOrg, ref specimenCodeNumber);
							CurrentPanelNumber = panelNumber;
							DataEntrySpecimenCodeNumber = specimenCodeNumber;
							ResetDrugPanelsSelective();

							var currentDrugs = DataEntryCurrentDrugs;
							// ResetCurrentDrugs returns breakpoints that ExceptionLoop consumes
							// below, so the exception pass must run after it.
							var childAmrEngineBreakpoints = modDatabaseTools.ResetCurrentDrugs(_dataEntryOrg, DataEntryDrugs, ref currentDrugs, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig);
							DataEntryCurrentDrugs = currentDrugs;

							var exceptionDrugs = DataEntryCurrentDrugs;
							var additionalBreakpoints = DataEntryAdditionalBreakpoints;
							modDatabaseTools.ExceptionLoop(_dataEntryOrg, DataEntryDrugs, ref exceptionDrugs, DataEntrySpeciesBreakpoints, ref additionalBreakpoints, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig, childAmrEngineBreakpoints);
							DataEntryCurrentDrugs = exceptionDrugs;
							DataEntryAdditionalBreakpoints = additionalBreakpoints;

							// Setting the combo index last shows the panel that GetPanel chose.
							AntibioticPanelsComboBox.SelectedIndex = CurrentPanelNumber;
						}

						break;
					}
				case var case2 when case2 == (CommonFields.Location.Ward ?? ""):
					{
						if (TextBoxFieldNumber.Location >= 0)
						{
							var textBox2 = _standardTextBoxes[TextBoxFieldNumber.Location];
							bool argExitFlag2 = false;
							CheckValidTextBoxEntry(ref textBox2, ref listDescription, ref argExitFlag2);
							_standardTextBoxes[TextBoxFieldNumber.Location] = textBox2;

							// carry over other location data from composite entry
							if (TextBoxFieldNumber.Institution >= 0)
								_standardTextBoxes[TextBoxFieldNumber.Institution].Text = DataEntryInstitution;
							if (TextBoxFieldNumber.Department >= 0)
								_standardTextBoxes[TextBoxFieldNumber.Department].Text = DataEntryDepartment;
							if (TextBoxFieldNumber.LocationType >= 0)
								_standardTextBoxes[TextBoxFieldNumber.LocationType].Text = DataEntryLocationType;
						}

						break;
					}

				default:
					{
						// Every field without a special case shows the list description in the
						// label at the current text box index.
						_codeDescriptionLabels[CurrentTextBoxIndex].Text = listDescription;
						break;
					}
			}

			// any interpretive actions based on entered data
			int currentFieldNumber = Conversions.ToInteger(DataEntryFieldList[CurrentTextBoxNumber].Tag);
			// Only a positive field number updates the stored current value.
			if (currentFieldNumber > 0)
				UpdateTextBoxCurrentValue(ref currentFieldNumber, ref listCode);
			if (Globals.s_ifUseExpertRulesDataEntry)
			{
				// When expert rules are on, every selection re-runs the antibiotic background and
				// interpretation with panel number 0.
				int PanelNumber = 0;
				var argA = false;
				AdjustAntibioticBackgroundAndInterpretation(ref PanelNumber, argA);
			}
		}

		private void DataEntryFormView()
		{

			// back to the data entry form view
			_buttonPanels[0].Visible = true;
			DataEntryPanel.Visible = true;
			ValidEntriesGroupBox.Visible = true;
			_buttonPanels[1].Visible = false;
			IsolateDisplayGrid.Visible = false;
			// Focus is tried only on a patient-number box that is on the form, visible and
			// enabled.
			if (TextBoxFieldNumber.PatientNumber >= 0)
			{
				var tbox = _standardTextBoxes[TextBoxFieldNumber.PatientNumber];
				if (tbox.Visible && tbox.Enabled)
				{
					tbox.Focus();
				}

			}
		}

		private void DataEntryTableView()
		{

			// switch to the data table view
			try
			{
				var uCtl = IsolateDisplayGrid;
				uCtl.DataSource = IsolateDataTable;
				uCtl.Refresh();

				// dimensions of the display
				uCtl.Top = DataEntryCommandsPanel_1.Bottom + 8;
				uCtl.Left = 8;
				// The grid fills the client area below the commands panel with 8-pixel margins.
				// For example, a client height of 600 with a top of 100 gives a height of 492.
				uCtl.Height = ClientRectangle.Height - uCtl.Top - 8;
				uCtl.Width = ClientRectangle.Width - 16;
				uCtl.Visible = true;
				uCtl.ReadOnly = true;
				uCtl.AllowUserToDeleteRows = false;
				uCtl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;

				// update data counter
				NumberOfRecordsLabel.Text = string.Format("{0} = {1}", TorroTec.TorroTec_Resources.Resources.NumberOfRecords, IsolateDisplayGrid.Rows.Count);
				NumberOfRecordsLabel.Visible = true;

				// display messages only when there is data, unless it is a new record
				if (IsolateDisplayGrid.Rows.Count >= 1)
				{
					EditIsolateButton.Enabled = true;
					EditTableButton.Enabled = true;
					DeleteIsolateButton.Enabled = true;
					FindButton.Enabled = true;
					// Replace stays disabled whether or not the table has rows.
					ReplaceButton.Enabled = false;
				}
				else
				{
					EditIsolateButton.Enabled = false;
					EditTableButton.Enabled = false;
					DeleteIsolateButton.Enabled = false;
					FindButton.Enabled = false;
					ReplaceButton.Enabled = false;
				}

				// switch info panels
				_buttonPanels[1].Visible = true;
				_buttonPanels[0].Visible = false;
				DataEntryPanel.Visible = false;
				ValidEntriesGroupBox.Visible = false;
			}
			catch (Exception ex)
			{
				bool argExitFlag = false;
				// Errors go to the shared handler under this method's name. Panels already
				// switched before the failure stay as they are.
				modMiscellaneous.SystemErrorHandler(ex, "DataEntryTableView", ModuleName, false, ref argExitFlag, false);
			}
		}

		private void TestMethodOptions_CheckedChanged(object eventSender, EventArgs eventArgs)
		{
			// The handler runs when a radio button is unchecked as well as when one is checked,
			// and only the checked one acts. Its position in _testMethodOptions picks both the
			// panel and the drug TestMethod value it matches.
			if (Conversions.ToBoolean(((dynamic)eventSender).Checked))
			{
				var rButton = (RadioButton)eventSender;
				int idx = _testMethodOptions.IndexOf(rButton);

				int iDataEntryDrug = 0;

				int iTestMethodDrug = 0;
				// The loop covers panels 0 to 2 and shows only the chosen one. The results section
				// is sized to end 10 pixels below it.
				for (int i = 0; i <= 2; i++)
				{

					// use test method to display other panel options - reset top
					if (i != idx)
					{
						_testMethodPanels[i].Visible = false;
					}
					else
					{
						_testMethodPanels[i].Visible = true;
						var testMethodPanel = _testMethodPanels[idx];
						_dataEntrySections[ResultsFrame].Height = testMethodPanel.Bottom + 10;
					}
				}

				// put the comment box below the results and test option panels
				_dataEntrySections[9].Top = _dataEntrySections[ResultsFrame].Bottom + 10;
				if (Visible)
				{
					// DataEntryDrugs is scanned from index 1, while _antibioticTextBoxes is
					// 0-based, hence the minus one below.
					for (int n = 1, loopTo = Information.UBound(DataEntryDrugs, 1); n <= loopTo; n++)
					{
						// first available drug that corresponds
						if (iTestMethodDrug == 0 && (int)DataEntryDrugs[n].TestMethod == idx)
						{
							iTestMethodDrug = n;
						}

						// first viewable drug that corresponds
						if (_dataEntryDrugPanels[CurrentPanelNumber, n] != 0 && (int)DataEntryDrugs[n].TestMethod == idx)
						{
							iDataEntryDrug = n;
							break;
						}
					}

					// no visible order, go to first available in test methods
					if (iDataEntryDrug == 0)
					{
						iDataEntryDrug = iTestMethodDrug;
					}

					// and move the cursor
					if (iTestMethodDrug != 0)
					{
						var attbox = _antibioticTextBoxes[iDataEntryDrug - 1];
						if (attbox.Visible && attbox.Enabled)
						{
							attbox.Focus();
						}
					}
				}
			}
		}

		// flag when the a modification has been made to the isolate data
		private void AntibioticsTextBox_TextChanged(object eventSender, EventArgs eventArgs)
		{
			// Any edit to an antibiotic box marks the isolate data as modified.
			DataIsModified = true;
		}

		private void ReadCaliper(object s, EventArgs e)
		{
			try
			{
				decimal intVal;

				// get the data
				string sInput = CommPort.ReadLine().Trim();
				// Each character of the setting is removed wherever it appears. With a setting of
				// "mm", an input of "12.5mm" becomes "12.5".
				if (!string.IsNullOrEmpty(CALNEVIO.Properties.Settings.Default.CaliperStrippedCharacters))
				{
					// strip unwanted characters
					string charsToExclude = CALNEVIO.Properties.Settings.Default.CaliperStrippedCharacters;

					// loop through the user string and remove each char
					for (int i = 0, loopTo = charsToExclude.Length - 1; i <= loopTo; i++)
					{
						int j = i;
						char myChar = charsToExclude[j];
						sInput = sInput.Replace(Conversions.ToString(myChar), string.Empty);
					}
					sInput.Trim();
				}
				// TryParse follows the current culture. The "0" format drops decimals, so 12.4 is
				// written as "12".
				bool isInt = decimal.TryParse(sInput, out intVal);
				if (isInt)
				{
					// update the textbox if form is visible
					ActiveControl.Invoke(new Action(() => ActiveControl.Text = intVal.ToString("0")));
					// Both updates go through Invoke on the active control. After the value is
					// written, focus moves forward to the next tab stop, including nested controls
					// and wrapping.
					ActiveControl.Invoke(new Action(() => ActiveControl.Parent.SelectNextControl(ActiveControl, true, true, true, true)));
				}
			}
			catch (Exception ex)
			{
			}
		}
	}
}
