/*
 * Handles the data entry form's buttons, closing and keyboard events, and loads the data file's
 * structure when the form opens. LoadData checks that the file exists, opens the caliper port, and
 * builds DataEntryFields: standard lab fields come first, then the rest of the file's fields. It
 * then fits the expert rules and the BacTrack dictionary to those fields and finally calls
 * CreateControls. SaveIsolateButton_Click may apply expert rules, asks how to continue unless an
 * existing isolate is being edited, saves, and then moves focus or returns to the table view. The
 * handlers share DataEntryFields, DataEntryDrugs, DataEntryCurrentDrugs, CurrentPanelNumber,
 * EditingIsolate, DataIsModified and CommPort.
 */
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.IO.Ports;
using System.Linq;
using System.Timers;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO.Libraries;
using CALNEVIO.Properties;
using TorroTec;
using TorroTec.Charting;
using TorroTec.DataManipulation;
using TorroTec.Extensions;
using TorroTec.Helpers;
using TorroTec.Libraries;
using TorroTec.CalnevioEventArgs;
using TorroTec.CalnevioFormOptions;
using TorroTec.CalnevioModels;
using TorroTec.Windows.Forms;
using TorroTec.Windows.Structs;
using TorroTec.Windows.Types;
using CALNEVIO_Main;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
	internal partial class DataEntryForm : FormTemplate
	{
		private void SaveIsolateButton_Click(Object eventSender, EventArgs eventArgs)
		{
			bool notBlank = false;
			DataEntryInitMode formOption = DataEntryInitMode.ClearAll;
			TextBox txtNextBox = new TextBox();
			bool setFocus = false;
			bool[] expertRuleApplied = new bool[0];
			ExpertRule defaultRule = new ExpertRule();
			defaultRule.Initialize();
			ExpertRule expertRulesCombined = new ExpertRule();
			expertRulesCombined.Initialize();
			int[] alerts = null;
			notBlank = false;
			Application.DoEvents();
			// Nothing is saved unless at least one field holds non-whitespace text; the first
			// filled box ends the scan.
			foreach (TextBox txt_stdTxtBox in DataEntryFieldList)
			{
				if (!string.IsNullOrWhiteSpace(txt_stdTxtBox.Text))
				{
					notBlank = true;
					break;
				}
			}

			if (!notBlank)
			{
				Interaction.MsgBox(TorroTec_Resources.Resources.NoDataHaveBeenEntered, MsgBoxStyle.OkOnly, null);
				return;
			}

			// Slot 0 of alerts is never read below, because the alert loop starts at index 1.
			alerts = new int[1];
			bool ifBadSampleCheckExpertRules = true;
			// Expert rules run only when they are enabled for data entry and the layout has an
			// organism text box (index 0 or more).
			if (Globals.s_ifUseExpertRulesDataEntry && TextBoxFieldNumber.Organism >= 0)
			{
				int organismValue = _dataEntryOrg.TypeValue;
				string organismString = _dataEntryOrg.TypeString;
				// C# cannot pass properties by ref, so the organism values are copied to locals
				// and written back after the lookup; the form arrays after the rule call are
				// handled the same way.
				CodeLookup.GetOrganismType(ref organismValue, ref organismString);
				_dataEntryOrg.TypeValue = organismValue;
				_dataEntryOrg.TypeString = organismString;

				string ruleContext = "DATA ENTRY";
				DataField[] fields = DataEntryFields;
				DataFieldOtherInfo[] fieldsOtherInfo = DataEntryFieldsOtherInfo;
				int panelNumber = CurrentPanelNumber;
				Drug[] drugs = DataEntryDrugs;
				CurrentDrug[] currentDrugs = DataEntryCurrentDrugs;
				bool badSample = false;
				modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref ruleContext, ref Globals.s_expertRulesAlertCombinedDataEntry, ref alerts, ref defaultRule, ref ifBadSampleCheckExpertRules, ref fields, ref fieldsOtherInfo, null, null, _dataEntryOrg, ref panelNumber, ref drugs, ref currentDrugs, ref badSample, ref expertRuleApplied);
				DataEntryFields = fields;
				DataEntryFieldsOtherInfo = fieldsOtherInfo;
				CurrentPanelNumber = panelNumber;
				DataEntryDrugs = drugs;
				DataEntryCurrentDrugs = currentDrugs;
			}


			if (!EditingIsolate)
			{
				string[] interpretationChanges = new string[0];
				bool[] expertRuleTriggered = new bool[0];

				if (Globals.s_ifUseExpertRulesDataEntry)
				{
					// Each drug whose raw and expert interpretations differ adds one line, such as
					// "DrugName: raw -> expert". Drug slot 0 is skipped.
					interpretationChanges = new string[1];
					int lastDrugIndex = DataEntryDrugs.Length - 1;
					for (int drugIndex = 1; drugIndex <= lastDrugIndex; drugIndex++)
					{
						CurrentDrug cd = DataEntryCurrentDrugs[drugIndex];
						if ((cd.TestInterpretationRaw ?? "") != (cd.TestInterpretationExpert ?? ""))
						{
							Array.Resize(ref interpretationChanges, interpretationChanges.UBound() + 1 + 1);
							interpretationChanges[interpretationChanges.UBound()] = DataEntryDrugs[drugIndex].DrugNameComplete + ": " + cd.TestInterpretationRaw + " -> " + cd.TestInterpretationExpert;
						}
					}

					// Slots 1 to 8 each hold one alert category and slot 0 is unused; a flag
					// becomes true if any matched rule sets that category.
					expertRuleTriggered = new bool[9];
					int lastAlertIndex = alerts.Length - 1;
					for (int alertIndex = 1; alertIndex <= lastAlertIndex; alertIndex++)
					{
						ExpertRule activeRule = Globals.s_expertRulesAlertCombinedDataEntry[alerts[alertIndex]];

						if (activeRule.QualityControlAlert)
						{
							expertRuleTriggered[1] = true;
						}

						if (activeRule.ImportantSpecies)
						{
							expertRuleTriggered[2] = true;
						}

						if (activeRule.ImportantAbxResistance)
						{
							expertRuleTriggered[3] = true;
						}

						if (activeRule.SaveIsolate)
						{
							expertRuleTriggered[4] = true;
						}

						if (activeRule.SendToReferenceLaboratory)
						{
							expertRuleTriggered[5] = true;
						}

						if (activeRule.InfectionControlAlert)
						{
							expertRuleTriggered[6] = true;
						}
						if (activeRule.TherapyComment)
						{
							expertRuleTriggered[7] = true;
						}

						if (activeRule.OtherAlert)
						{
							expertRuleTriggered[8] = true;
						}
					}
				}


				// OK returns the options chosen in the dialog. Any other result is treated as a
				// cancel and leads to the early return below without saving.
				using (var frm = new SaveIsolateOptions(DataEntryOrigin, alerts, interpretationChanges, expertRuleTriggered))
				{
					if (FormHelper.ShowModalChild(this, frm, false, FormStartPosition.CenterParent) == DialogResult.OK)
					{
						formOption = frm.RetrieveFormOptions();
					}
					else
					{
						// Cancelled
						formOption = DataEntryInitMode.NotInitialized;
					}
				}
			}
			else
			{
				// When editing an existing isolate the options dialog is skipped and the record is
				// saved in Editing mode.
				formOption = DataEntryInitMode.Editing;
			}

			if (formOption == DataEntryInitMode.NotInitialized)
			{
				return;
			}

			if (SaveData(formOption))
			{
				if (!EditingIsolate)
				{
					// After a save the default test method of the laboratory is selected again for
					// the next isolate.
					_testMethodOptions[Globals.Laboratory.DefaultTestMethod].Checked = true;
					// test method initialization
					setFocus = false;
					// Picks where to place the cursor for the next entry. Editing goes to the
					// first box, ContinueSpecimen to the organism box and ContinuePatient to the
					// specimen number box. Other modes, such as ClearAll, do not move focus.
					switch (formOption)
					{
						case DataEntryInitMode.Editing:
							if (_standardTextBoxes.Count > 0)
							{
								txtNextBox = _standardTextBoxes[0];
								setFocus = true;
							}

							break;
						case DataEntryInitMode.ContinueSpecimen:
							if (TextBoxFieldNumber.Organism >= 0)
							{
								txtNextBox = _standardTextBoxes[TextBoxFieldNumber.Organism];
								setFocus = true;
							}

							break;
						case DataEntryInitMode.ContinuePatient:
							if (TextBoxFieldNumber.SpecimenNumber >= 0)
							{
								txtNextBox = _standardTextBoxes[TextBoxFieldNumber.SpecimenNumber];
								setFocus = true;
							}

							break;
					}

					// Focus is moved only if the chosen box can take it: it must have been picked
					// above and be visible and enabled.
					if (setFocus && txtNextBox.Visible && txtNextBox.Enabled)
					{
						txtNextBox.Focus();
						return;
					}
				}
				else
				{
					// Coming back from editing an isolate in list view, return to list
					EditingIsolate = false;
					// Leaves edit mode before showing the table again, so the next save is treated
					// as a new isolate.
					DataEntryTableView();
				}
			}
			else
			{
				Interaction.MsgBox(TorroTec_Resources.Resources.TheDataWereNotSaved, MsgBoxStyle.OkOnly, null);
			}
		}

		private void ViewDatabaseButton_Click(Object eventSender, EventArgs eventArgs)
		{
			// Every path out of this method sets the cursor back to Arrow, including both early
			// returns.
			this.Cursor = Cursors.WaitCursor;

			if (DataIsModified)
			{
				// Combining OkCancel and AbortRetryIgnore gives the Yes/No/Cancel button set,
				// which is why the results are compared with Yes, No and Cancel.
				MsgBoxResult result = (MsgBoxResult)Interaction.MsgBox(TorroTec_Resources.Resources.DoYouWantToSaveThisIsolate, MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore | MsgBoxStyle.Question, null);
				switch (result)
				{
					// No drops the unsaved changes and goes on to the table view.
					case MsgBoxResult.No:
						break;
					case MsgBoxResult.Yes: // save
						// If the save fails the view does not change, so the entered data stays on
						// screen.
						if (!SaveData(DataEntryInitMode.ClearAll))
						{
							modMiscellaneous.WarningMsg(TorroTec_Resources.Resources.TheDataWereNotSaved, "");
							this.Cursor = Cursors.Arrow;
							return;
						}

						break;
					case MsgBoxResult.Cancel:
						this.Cursor = Cursors.Arrow;
						return; // Cancel operation
				}
			}

			this.EditingIsolate = false;
			DataEntryTableView();
			this.Cursor = Cursors.Arrow;
		}

		//--------------------------------------------
		// Close file
		//--------------------------------------------
		private void FrmDataEntry_FormClosed(Object eventSender, FormClosedEventArgs eventArgs)
		{
			this.Cursor = Cursors.WaitCursor;
			// Close comm port
			if (CommPort != null && CommPort.IsOpen)
			{
				// Close the port
				CommPort.Dispose();
			}
			Application.DoEvents();
			this.Cursor = Cursors.Arrow;
			// Temporary files are removed when the form closes, after the caliper port has been
			// released.
			FileHelper.CleanUpTemporaryFiles(Globals.s_tempFiles, Globals.TemporaryFilesPath, false, "");
		}

		private void AntibioticsTextBoxes_KeyPress(Object eventSender, KeyPressEventArgs eventArgs)
		{
			// A '+' starts a new MadagascarEntry buffer. While the buffer starts with '+', each
			// later key is added to it instead of to the text box. Setting KeyAscii to 0 marks the
			// key as consumed.
			int KeyAscii = Strings.Asc(eventArgs.KeyChar);
			if (Conversions.ToString(Strings.Chr(KeyAscii)) == "+")
			{
				MadagascarEntry = "+";
				KeyAscii = 0;
			}
			else
			{
				if (Strings.Left(this.MadagascarEntry, 1) == "+")
				{
					MadagascarEntry = MadagascarEntry + Strings.Chr(KeyAscii);
					KeyAscii = 0;
				}
			}

			if (KeyAscii == 0)
			{
				eventArgs.Handled = true;
			}
		}

		private void StandardTextBoxes_TextChanged(Object eventSender, EventArgs eventArgs)
		{
			// Any edit marks the isolate as modified, and the view button then asks whether to
			// save it.
			DataIsModified = true;
		}

		private void DataEntryTextBox_Enter(Object eventSender, EventArgs eventArgs)
		{
			TextBox currentTextBox = (TextBox)eventSender;
			// Each text box Tag holds an index into DataEntryFields; that index, not the list
			// position, decides which lookup list is shown.
			int index = _standardTextBoxes.IndexOf((TextBox)eventSender);

			this.Cursor = Cursors.WaitCursor;

			object IsolateFieldCurrentValue = currentTextBox.Text;

			if (!string.IsNullOrWhiteSpace(SearchValueTextBox.Text))
			{
				SearchValueTextBox.Clear();
			}

			// For organism fields GLASS mode preselects the third entry ("GLASS"); otherwise
			// "Short" is selected.
			if (DataEntryFields[Conversions.ToInteger(currentTextBox.Tag)].dbName == CommonFields.Microbiology.Organism)
			{
				ListLengthBox.Items.Clear();
				ListLengthBox.Items.AddRange(new object[] { "Short", "Extended", "GLASS" });
				if (Globals.Laboratory.GlassMode)
				{
					ListLengthBox.SelectedIndex = 2;
				}
				else
				{
					ListLengthBox.SelectedIndex = 0;
				}
			}
			else if (DataEntryFields[Conversions.ToInteger(currentTextBox.Tag)].dbName == CommonFields.Specimen.SpecimenType)
			{
				ListLengthBox.Items.Clear();
				ListLengthBox.Items.AddRange(new object[] { "Short", "Standard", "GLASS" });

				if (Globals.Laboratory.GlassMode)
				{
					ListLengthBox.SelectedIndex = 2;
				}
				else
				{
					// For specimen type outside GLASS mode, country code "ARG" selects "Short" and
					// every other country selects "Standard".
					if (Globals.Laboratory.CountryCode == "ARG")
					{
						ListLengthBox.SelectedIndex = 0;
					}
					else
					{
						ListLengthBox.SelectedIndex = 1;
					}
				}
			}
			else if (DataEntryFields[Conversions.ToInteger(currentTextBox.Tag)].dbName == VetFields.AnimalSpecies)
			{
				ListLengthBox.Items.Clear();
				ListLengthBox.Items.AddRange(new object[] { TorroTec_Resources.Resources.All, TorroTec_Resources.Resources.Aerial, TorroTec_Resources.Resources.Aquatic, TorroTec_Resources.Resources.Terrestrial });
				ListLengthBox.SelectedIndex = 0;
			}

			TextBoxGotFocus();
			this.CurrentTextBoxIndex = index;
			if (string.IsNullOrEmpty(Conversions.ToString(IsolateFieldCurrentValue)))
			{
				currentTextBox.Text = string.Empty;
			}
			this.Cursor = Cursors.Arrow;

			//Select the all the text in the textbox
			if (currentTextBox.CanFocus)
			{
				currentTextBox.Focus();
			}
			// Selecting all existing text means the first key typed replaces the old value instead
			// of adding to it.
			if (!string.IsNullOrEmpty(currentTextBox.Text))
			{
				currentTextBox.SelectionStart = 0;
				currentTextBox.SelectionLength = currentTextBox.Text.Length;
				currentTextBox.SelectAll();
			}
			if (currentTextBox.CanFocus)
			{
				currentTextBox.Focus();
			}
		}

		private void DataEntryTextBox_KeyPress(Object eventSender, KeyPressEventArgs eventArgs)
		{
			int KeyAscii = Strings.Asc(eventArgs.KeyChar);
			TextBox textBox = (TextBox)eventSender;
			// In date fields a typed '.' is changed to '/', so "12.05" is entered as "12/05".
			if (DataEntryFields[(int)Math.Round(Conversion.Val(textBox.Tag))].dbType == FieldTypes.Date_)
			{
				if (KeyAscii == Strings.Asc("."))
				{
					KeyAscii = Strings.Asc("/");
					eventArgs.KeyChar = Strings.Chr(KeyAscii);
				}
			}
		}

		private void DataEntryTextBox_KeyDown(Object eventSender, KeyEventArgs eventArgs)
		{
			int KeyCode = (int)eventArgs.KeyCode;

			// && binds tighter than ||, so the method returns when the grid is visible, or when
			// the key is neither F9 nor F10 and the active control is not a text box.
			if (KeyCode != (int)Keys.F10 && KeyCode != (int)Keys.F9 && !(ActiveControl is TextBox) || IsolateDisplayGrid.Visible)
			{
				return;
			}

			if (KeyCode == (int)Keys.F9)
			{
				// F9 toggles selective drug panel mode. Turning it on starts a new all-zero table
				// of 21 panels by (NumDrugsInFile + 1) drugs. Turning it off resets the panels.
				F9KeyOn = !F9KeyOn;
				if (F9KeyOn)
				{
					_dataEntryDrugPanelsSelectiveCurrent = new int[21, NumDrugsInFile + 1];
				}
				else
				{
					ResetDrugPanelsSelective();
				}
				int CurrentPanelNumberDataEntry = 0;
				AdjustAntibioticBackgroundAndInterpretation(ref CurrentPanelNumberDataEntry, false);
			}

			if (ActiveControl is TextBox)
			{
				switch ((Keys)KeyCode)
				{
					case Keys.Up:
						TextBoxMoveUpOrLeft("UP");
						break;
					case Keys.Left:
						TextBoxMoveUpOrLeft("LEFT");
						break;
					case Keys.Down:
						TextBoxMoveDownOrRight("DOWN", false);
						break;
					case Keys.Right:
						TextBoxMoveDownOrRight("RIGHT", false);
						break;
					case Keys.F8:
						if (this.ActiveControl.Name.Contains("txtAntibiotics"))
						{
							// The drug index is the third '_'-separated part of the control name
							// plus one, so a name ending in "_0_3" gives index 4.
							int drugIndex = NumericExtensions.ToInvariantInt(this.ActiveControl.Name.Split('_')[2]) + 1;

							// F8 switches the drug's state for the current panel: 0 becomes 2, and
							// 1 or 2 become 0. Any other value is left as it is.
							switch (this._dataEntryDrugPanelsSelectiveCurrent[CurrentPanelNumber, drugIndex])
							{
								case 0:
									_dataEntryDrugPanelsSelectiveCurrent[CurrentPanelNumber, drugIndex] = 2;
									break;
								case 1:
								case 2:
									_dataEntryDrugPanelsSelectiveCurrent[CurrentPanelNumber, drugIndex] = 0;
									break;
							}

							AdjustAntibioticBackgroundAndInterpretation(ref drugIndex, false);
						}
						break;
				}
			}
		}

		private void DataEntryTextBoxes_KeyPress(System.Object eventSender, KeyPressEventArgs eventArgs)
		{
			// Enter (code 13) moves to the next tab stop, going forward and wrapping past the last
			// control. Marking the key as handled keeps it from reaching the text box.
			if (Strings.Asc(eventArgs.KeyChar) == 13)
			{
				SelectNextControl(ActiveControl, true, true, true, true);
				eventArgs.Handled = true;
			}
		}

		private void SetupCaliper()
		{
			try
			{
				// The port is set up only when the caliper setting is on. Any failure, such as an
				// unavailable port, shows a message and stops setup.
				if (Settings.Default.Caliper)
				{
					// Close com port if already opened
					if (CommPort != null && CommPort.IsOpen)
					{
						// An open port is closed before it is replaced, so the form never holds
						// two open handles to the caliper.
						CommPort.Close();
					}
					// Initialize com port
					// Ex: COM2
					CommPort = new SerialPort((string.Format("COM{0}", Settings.Default.CaliperComPortNumber)), Settings.Default.CaliperBaudRate, (Parity)Settings.Default.CaliperParity, Settings.Default.CaliperDataBits, (StopBits)Settings.Default.CaliperStopBits);
					// Open port
					CommPort.Open();
					SerialPort comm_Port = CommPort;

					comm_Port.DtrEnable = true;
					comm_Port.RtsEnable = true;
					// With NewLine set to a carriage return, line-based reads end at "\r".
					comm_Port.NewLine = "\r";

					if (!comm_Port.IsOpen)
					{
						comm_Port.Open();
					}

					// Caliper data then arrives through ReadCaliper on the serial port's event.
					comm_Port.DataReceived += ReadCaliper;
				}


			}
			catch (Exception)
			{
				MessageBox.Show(TorroTec_Resources.Resources.FailedToInitializeTheCaliperPleaseVerifyYourSettings);
			}
		}

		// Opens the data file and reads its structure
		private void LoadData(ref bool cancel, ref bool bacTrackFileOutOfDate)
		{
			// All four uncommon-percentage thresholds start at 5.
			Globals.s_analysisAlerts.BacTrackUncommonPerct = new int[4];
			for (int alertIndex = 0; alertIndex <= 3; alertIndex++)
			{
				Globals.s_analysisAlerts.BacTrackUncommonPerct[alertIndex] = 5;
			}

			CurrentPanelNumber = 0;

			bool fileCheckResult = false;
			// A missing data file sets cancel and returns before the caliper is opened or any
			// field is built.
			if (!modDatabaseTools.FileExists(Globals.s_dataEntryFileInfo.FilePath, Globals.s_dataEntryFileInfo.FileName, true, ref fileCheckResult))
			{
				Interaction.MsgBox(Globals.s_dataEntryFileInfo.FilePath + Globals.s_dataEntryFileInfo.FileName + "\r\n\r\n" + TorroTec_Resources.Resources.TheDataFileCouldNotBeOpened, MsgBoxStyle.OkOnly, null);
				cancel = true;
				return;
			}

			SetupCaliper();

			DataField[] fileFields = new DataField[0];
			int numDrugs = NumDrugsInFile;
			ManipulationLibrary.GetFileStructure(Globals.s_dataEntryFileInfo.FilePath, Globals.s_dataEntryFileInfo.FileName, ref fileFields, ref numDrugs, Globals.s_labDataFields);
			NumDrugsInFile = numDrugs;

			// DataEntryFields has the same length as the file's field list. Slot 0 stays empty
			// because fieldCount is incremented before each write, so the first field lands at
			// index 1.
			DataEntryFields = new DataField[fileFields.Length];
			FieldTextBoxNumber = new int[DataEntryFields.Length];
			bool[] standardFieldFound = new bool[DataEntryFields.Length];
			int fieldCount = 0;

			// Adds the standard lab fields found in the file
			int lastLabFieldIndex = Globals.s_labDataFields.Length - 1;
			// Standard fields come first, in the order of the lab field list, with length and type
			// taken from the file. Example: lab fields [_, B, A] and file fields [_, A, X, B] give
			// [_, B, A, X]. The break means only the first file field with a matching name is
			// used.
			for (int labFieldIndex = 1; labFieldIndex <= lastLabFieldIndex; labFieldIndex++)
			{
				int lastFieldIndex = DataEntryFields.Length - 1;
				for (int fileFieldIndex = 1; fileFieldIndex <= lastFieldIndex; fileFieldIndex++)
				{
					if ((Globals.s_labDataFields[labFieldIndex].dbName ?? "") == (fileFields[fileFieldIndex].dbName ?? ""))
					{
						standardFieldFound[fileFieldIndex] = true;
						fieldCount++;
						DataEntryFields[fieldCount] = Globals.s_labDataFields[labFieldIndex];
						// The ref local edits the array element in place, so the changes below are
						// stored in DataEntryFields.
						ref DataField field = ref DataEntryFields[fieldCount];
						field.dbLength = fileFields[fileFieldIndex].dbLength;
						field.dbType = fileFields[fileFieldIndex].dbType;
						// An antibiotic field with no category, or filed under Other, is moved to
						// the Microbiology section.
						if ((string.IsNullOrEmpty(field.Category) || (field.Category ?? "") == (DataFieldSections.Other ?? "")) && Misc.IsAntibioticField(field.dbName))
						{
							field.Category = DataFieldSections.Microbiology;
						}
						break;
					}
				}
			}

			// Adds the remaining fields of the file
			int lastDataEntryFieldIndex = DataEntryFields.Length - 1;
			// File fields that match no standard lab field are added in file order. Each uses its
			// database name as its description and is placed by type: antibiotics in Microbiology,
			// the row index column in Hidden, and everything else in Other.
			for (int fileFieldIndex = 1; fileFieldIndex <= lastDataEntryFieldIndex; fileFieldIndex++)
			{
				if (!standardFieldFound[fileFieldIndex])
				{
					fieldCount++;
					DataEntryFields[fieldCount] = fileFields[fileFieldIndex];
					ref DataField field = ref DataEntryFields[fieldCount];
					field.Description = field.dbName;
					field.Human = true;
					if ((field.dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
					{
						field.Category = DataFieldSections.Microbiology;
					}
					else if ((field.dbName ?? "") == (DatabaseHelper.RowIndexColumnName ?? ""))
					{
						field.Category = DataFieldSections.Hidden;
					}
					else
					{
						field.Category = DataFieldSections.Other;
					}
				}
			}

			SetupAntibioticFields();
			// Standard field positions are found only after the drug fields have been set up,
			// searching from index 1.
			DataFileFieldNumber.FindStandardFields(DataEntryFields, 1);

			// Each of the three expert rule sets (alerts, antibiotic reporting and antibiotic
			// interpretation) is adapted to this file's fields and drugs and stored in its
			// data-entry copy.
			if (Globals.s_ifUseExpertRulesDataEntry)
			{
				DataField[] fields = DataEntryFields;
				Drug[] drugs = DataEntryDrugs;
				AdjustExpertRulesForDataFile(ref Globals.s_expertRulesAlertCombined, ref Globals.s_expertRulesAlertCombinedDataEntry, ref fields, ref drugs);
				DataEntryFields = fields;
				DataEntryDrugs = drugs;

				fields = DataEntryFields;
				drugs = DataEntryDrugs;
				AdjustExpertRulesForDataFile(ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxReportingDataEntry, ref fields, ref drugs);
				DataEntryFields = fields;
				DataEntryDrugs = drugs;

				fields = DataEntryFields;
				drugs = DataEntryDrugs;
				AdjustExpertRulesForDataFile(ref Globals.s_expertRulesAbxInterpretation, ref Globals.s_expertRulesAbxInterpretationDataEntry, ref fields, ref drugs);
				DataEntryFields = fields;
				DataEntryDrugs = drugs;
			}

			// The BacTrack dictionary is checked only if the caller has not already marked it out
			// of date. The flags are cleared first so a failed check leaves BacTrack off.
			if (!bacTrackFileOutOfDate)
			{
				Globals.s_risDictionaryExists = false;
				Globals.s_profileDictionaryExists = false;
				UsingBacTrack = false;

				bool bacTrackFileCheck = false;
				string applicationPath = Globals.ApplicationPath;
				string bacTrackFileName = modAnalysisRoutines.BacTrackFileName;
				if (modDatabaseTools.FileExists(CALNEVIO_Main.FindFilePath(ref applicationPath, ref bacTrackFileName), modAnalysisRoutines.BacTrackFileName, true, ref bacTrackFileCheck))
				{
					DataField[] fields = DataEntryFields;
					Drug[] drugs = DataEntryDrugs;
					CurrentDrug[] currentDrugs = DataEntryCurrentDrugs;
					bool validDictionary = modAnalysisRoutines.BacTrackRoutines.CheckValidBacTrackDictionary(Globals.ApplicationPath + modAnalysisRoutines.BacTrackFileName, ref fields, ref drugs, ref currentDrugs);
					DataEntryFields = fields;
					DataEntryDrugs = drugs;
					DataEntryCurrentDrugs = currentDrugs;

					if (validDictionary)
					{
						int numProfileDrugs;
						// Profiles use at most 8 drugs, not counting slot 0: 12 drugs give 8, and
						// 5 drugs give 5.
						if (DataEntryDrugs.Length - 1 >= 8)
						{
							numProfileDrugs = 8;
						}
						else
						{
							numProfileDrugs = DataEntryDrugs.Length - 1;
						}

						int lastProfileIndex = Globals.s_numProfileDrugsTotal.Length - 1;
						for (int profileIndex = 0; profileIndex <= lastProfileIndex; profileIndex++)
						{
							// Only empty profiles (total 0) get the default, which is drugs 1 to n
							// in order. Profiles already set up are kept.
							if (Globals.s_numProfileDrugsTotal[profileIndex] == 0)
							{
								Globals.s_numProfileDrugsPrimary[profileIndex] = numProfileDrugs;
								Globals.s_numProfileDrugsTotal[profileIndex] = numProfileDrugs;
								int lastProfileDrug = Globals.s_numProfileDrugsPrimary[profileIndex];
								for (int drugIndex = 1; drugIndex <= lastProfileDrug; drugIndex++)
								{
									Globals.s_profileDrugs[profileIndex, drugIndex] = drugIndex;
								}
							}
						}

						if (Globals.s_risDictionaryExists)
						{
							Globals.s_bacTrackPerctSusceptibleLookup = new float[DataEntryCurrentDrugs.Length];
						}
						Globals.s_numTestedByDrugLookup = new int[DataEntryCurrentDrugs.Length];
						Globals.s_numIsolatesByOrganismRISLookup = 0;
						if (Globals.s_profileDictionaryExists)
						{
							Globals.s_numPatientsByColumnLookup = new int[201];
						}
						Globals.s_numIsolatesByColumnLookup = new int[201];

						// BacTrack is switched on only when both the RIS and the profile
						// dictionary flags are set after the check.
						if (Globals.s_risDictionaryExists && Globals.s_profileDictionaryExists)
						{
							UsingBacTrack = true;
						}
					}
					else
					{
						bacTrackFileOutOfDate = true;
					}
				}
				else
				{
					UsingBacTrack = false;
					bacTrackFileOutOfDate = true;
				}
			}

			// If BacTrack is in use but the dictionary is marked out of date, it is switched off
			// and the user is told to rebuild the dictionary.
			if (UsingBacTrack && bacTrackFileOutOfDate)
			{
				Globals.s_risDictionaryExists = false;
				Globals.s_profileDictionaryExists = false;
				UsingBacTrack = false;
				MessageBox.Show(TorroTec_Resources.Resources.TheBacTrackDictionaryIsNotUpToDate + "\r\n\r\n" + TorroTec_Resources.Resources.ToUseBacTrackCreateTheBacTrackDictionaryAgainInTheDataAnalysisProgram);
			}

			// Controls are built last, once the fields, drugs and rules match the file.
			CreateControls();
		}
	}
}
