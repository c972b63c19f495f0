/*
 * Runs the data-entry form's button, key and focus handlers, and loads the data file that the
 * form's fields are built from. Saving checks that some field has text, can run the data-entry
 * expert rules, and asks a SaveIsolateOptions dialog for the save mode unless an existing isolate
 * is being edited; it then calls SaveData and moves focus for the next entry. LoadData merges the
 * lab's field definitions with the file's columns, adjusts the expert rules to that file, checks
 * the BacTrack dictionary, and only then calls CreateControls. The handlers share form state:
 * DataIsModified is set on each text change and checked before leaving for the table view,
 * EditingIsolate switches how a save ends, and F8/F9 change _dataEntryDrugPanelsSelectiveCurrent.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.DataManipulation;
using TorroTec_Resources = TorroTec.TorroTec_Resources;
namespace CALNEVIO
{
	
	internal partial class DataEntryForm : TorroTec.FormTemplate
	{
		#region Control Event Handlers
		/// <summary>
		/// A save needs non-blank text in at least one box of DataEntryFieldList. New isolates get
		/// their save mode from the options dialog, and a cancelled dialog gives None, which saves
		/// nothing. An isolate being edited always saves in Editing mode.
		/// </summary>
		private void SaveIsolateButton_Click(object eventSender, System.EventArgs eventArgs)
		{
			bool EntryAvailable = default;
			DataEntryInitMode SaveOptions;
			var IsolateToContinue = new TextBox();
			bool ContinueFocusSet = default;
			var expertRulesDataEntry = Array.Empty<bool>();
			ExpertRule NewIsolateExpertRule = default;
			NewIsolateExpertRule.Initialize();
			ExpertRule DataEntryIsolateExpertRule = default;
			DataEntryIsolateExpertRule.Initialize();
			var interpretationChanges = Array.Empty<string>();
			var expertAntibiotics = Array.Empty<bool>();

			EntryAvailable = false;

			// Lets pending window messages be handled before the field texts are read.
			Application.DoEvents();

			foreach (TextBox txtDataEntry in DataEntryFieldList)
			{
				// Text made only of whitespace counts as empty. The loop stops at the first box
				// that has real text.
				if (!string.IsNullOrWhiteSpace(txtDataEntry.Text))
				{
					EntryAvailable = true;
					break;
				}
			}

			if (!EntryAvailable)
			{
				Interaction.MsgBox(TorroTec_Resources.Resources.NoDataHaveBeenEntered, MsgBoxStyle.OkOnly);
				return;
			}

			// Slot 0 is unused. The rules routine fills in matched rule indices, which are read
			// from index 1 on. When expert rules are off, the array keeps its single slot and goes
			// to the dialog as it is.
			var ok = new int[1];
			// A negative Organism field number means the file has no organism column, and then no
			// rules run. The single & evaluates both sides, which is harmless here because both
			// are plain values.
			if (Globals.s_ifUseExpertRulesDataEntry & TextBoxFieldNumber.Organism >= 0)
			{
				{
					// The organism type is refreshed before the rules are evaluated. Its values go
					// through locals because members cannot be passed by ref.
					int withBlock = _dataEntryOrg.TypeValue;
					string withBlock1 = _dataEntryOrg.TypeString;
					CodeLookup.GetOrganismType(ref withBlock, ref withBlock1);
					_dataEntryOrg.TypeValue = withBlock;
					_dataEntryOrg.TypeString = withBlock1;
				}

				string ruleContext = "DATA ENTRY";
				bool USE_DATA_ENTRY_FIELDS = true;

				// Form members are copied into locals so they can be passed by ref. They are
				// written back afterwards so that any change the rules routine makes reaches the
				// form.
				var scopeVar1 = DataEntryFields;
				var scopeVar2 = DataEntryFieldsOtherInfo;
				var scopeVar3 = CurrentPanelNumber;
				var scopeVar4 = DataEntryDrugs;
				var scopeVar5 = DataEntryCurrentDrugs;
				bool suppressBlockingCalls = false;

				modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref ruleContext, ref Globals.s_expertRulesAlertCombinedDataEntry, ref ok,
					ref NewIsolateExpertRule, ref USE_DATA_ENTRY_FIELDS,
					ref scopeVar1, ref scopeVar2,
					null, null, _dataEntryOrg,
					ref scopeVar3, ref scopeVar4,
					ref scopeVar5,
					ref suppressBlockingCalls, ref expertAntibiotics);

				DataEntryFields = scopeVar1;
				DataEntryFieldsOtherInfo = scopeVar2;
				CurrentPanelNumber = scopeVar3;
				DataEntryDrugs = scopeVar4;
				DataEntryCurrentDrugs = scopeVar5;
			}

			if (!EditingIsolate)
			{
				if (Globals.s_ifUseExpertRulesDataEntry)
				{
					// Slot 0 stays empty and changes are appended from index 1. For example, two
					// drugs whose interpretation changed give a length of 3.
					interpretationChanges = new string[1];

					// DataEntryCurrentDrugs is read with the same index C as DataEntryDrugs, so
					// the two arrays must line up index for index.
					for (int C = 1, loopTo = Microsoft.VisualBasic.Information.UBound(DataEntryDrugs, 1); C <= loopTo; C++)
					{
						ref CurrentDrug CurDrg = ref DataEntryCurrentDrugs[C];
						// The ?? "" makes null and empty compare equal, so a missing value on only
						// one side is not listed as a change. Each changed drug adds a line of the
						// form "name: raw -> expert".
						if ((CurDrg.TestInterpretationRaw ?? "") != (CurDrg.TestInterpretationExpert ?? ""))
						{
							Array.Resize(ref interpretationChanges, interpretationChanges.Length + 1);
							interpretationChanges[interpretationChanges.Length - 1] = $"{DataEntryDrugs[C].DrugNameComplete}: {CurDrg.TestInterpretationRaw} -> {CurDrg.TestInterpretationExpert}";
						}
					}

					// Slot 0 is unused and slots 1 to 8 hold one flag per alert category. A flag
					// is set when any matched rule has that category, so duplicate matches change
					// nothing.
					expertRulesDataEntry = new bool[9];
					for (int R = 1, loopTo1 = Microsoft.VisualBasic.Information.UBound(ok, 1); R <= loopTo1; R++)
					{
						ref ExpertRule alertRule = ref Globals.s_expertRulesAlertCombinedDataEntry[ok[R]];
						if (alertRule.QualityControlAlert)
						{
							expertRulesDataEntry[1] = true;
						}
						if (alertRule.ImportantSpecies)
						{
							expertRulesDataEntry[2] = true;
						}
						if (alertRule.ImportantAbxResistance)
						{
							expertRulesDataEntry[3] = true;
						}
						if (alertRule.SaveIsolate)
						{
							expertRulesDataEntry[4] = true;
						}
						if (alertRule.SendToReferenceLaboratory)
						{
							expertRulesDataEntry[5] = true;
						}
						if (alertRule.InfectionControlAlert)
						{
							expertRulesDataEntry[6] = true;
						}
						if (alertRule.TherapyComment)
						{
							expertRulesDataEntry[7] = true;
						}
						if (alertRule.OtherAlert)
						{
							expertRulesDataEntry[8] = true;
						}
					}
				}

				// The using declaration disposes the dialog when the handler returns, after its
				// options have been read.
				using var savedIsolateOptions = new SaveIsolateOptions(DataEntryOrigin, ok, interpretationChanges, expertRulesDataEntry);

				if (FormHelper.ShowModalChild(this, savedIsolateOptions, false, FormStartPosition.CenterParent) == DialogResult.OK)
				{
					SaveOptions = savedIsolateOptions.RetrieveFormOptions();
				}
				else
				{
					SaveOptions = DataEntryInitMode.None;
				}
			}
			else
			{
				SaveOptions = DataEntryInitMode.Editing;
			}

			if (SaveOptions == DataEntryInitMode.None)
				return;

			// SaveData reports success. Only a successful save resets the form for the next entry.
			// A failed save leaves everything in place and shows a message.
			if (SaveData(SaveOptions))
			{
				if (!this.EditingIsolate)
				{
					// Set default test method
					_testMethodOptions[Globals.Laboratory.DefaultTestMethod].Checked = true;
					ContinueFocusSet = false;

					// The save mode chooses where focus lands next. Editing goes to the first
					// standard box, ContinueSpecimen to the organism box, and ContinuePatient to
					// the specimen-number box. A negative field number means the field is absent,
					// and then focus is not moved.
					switch (SaveOptions)
					{
						case DataEntryInitMode.Editing:
							if (_standardTextBoxes.Count > 0)
							{
								IsolateToContinue = _standardTextBoxes[0]; //the lab ID field has to be there to edit - it's the primary key to the record
								ContinueFocusSet = true;
							}

							break;
						case DataEntryInitMode.ContinueSpecimen:
							if (TextBoxFieldNumber.Organism >= 0)
							{
								IsolateToContinue = _standardTextBoxes[TextBoxFieldNumber.Organism];
								ContinueFocusSet = true;
							}

							break;
						case DataEntryInitMode.ContinuePatient:
							if (TextBoxFieldNumber.SpecimenNumber >= 0)
							{
								IsolateToContinue = _standardTextBoxes[TextBoxFieldNumber.SpecimenNumber];
								ContinueFocusSet = true;
							}

							break;
						default:
							break;
					}

					// IsolateToContinue starts as a new TextBox that is not on the form, so it is
					// focused only when one of the cases above replaced it.
					if (ContinueFocusSet && IsolateToContinue.Visible && IsolateToContinue.Enabled)
					{
						IsolateToContinue.Focus();
					}
				}
				else
				{
					// After an edit is saved, the form returns to adding isolates and shows the
					// table view.
					EditingIsolate = false; //back to adding isolates
					DataEntryTableView();
				}
			}
			else
			{
				Interaction.MsgBox(TorroTec_Resources.Resources.TheDataWereNotSaved, MsgBoxStyle.OkOnly);
			}
		}

		/// <summary>
		/// Unsaved changes trigger a prompt. No discards them, Yes saves with ClearAll and stays on
		/// the form if the save fails, and Cancel stays on the form. Every exit path puts the arrow
		/// cursor back.
		/// </summary>
		private void ViewDatabaseButton_Click(object eventSender, System.EventArgs eventArgs)
		{
			this.Cursor = Cursors.WaitCursor;

			if (DataIsModified)
			{
				switch (Interaction.MsgBox(TorroTec_Resources.Resources.DoYouWantToSaveThisIsolate, MsgBoxStyle.YesNoCancel | MsgBoxStyle.Question))
				{
					case MsgBoxResult.No: // No- don't save
					{
						break;
					}

					case MsgBoxResult.Yes: // Yes- save
					{
						if (!SaveData(DataEntryInitMode.ClearAll))
						{
							modMiscellaneous.WarningMsg(TorroTec_Resources.Resources.TheDataWereNotSaved, "");
							this.Cursor = Cursors.Arrow;
							return;
						}

						break;
					}

					case MsgBoxResult.Cancel: // Say Nothing
					{
						this.Cursor = Cursors.Arrow;
						return;
					}
				}
			}

			// This is reached after No, after a successful Yes, or when nothing was modified.
			EditingIsolate = false; //back to adding isolates
			DataEntryTableView();


			this.Cursor = Cursors.Arrow;
		}

		/// <summary>
		/// The caliper port is disposed only when it is open. The cursor is restored before the
		/// temporary files are cleaned up.
		/// </summary>
		private void FrmDataEntry_FormClosed(object eventSender, FormClosedEventArgs eventArgs)
		{
			this.Cursor = Cursors.WaitCursor;

			if (CommPort != null && CommPort.IsOpen)
			{
				CommPort.Dispose();
			}

			Application.DoEvents();
			this.Cursor = Cursors.Arrow;

			TorroTec.FileHelper.CleanUpTemporaryFiles(Globals.s_tempFiles, Globals.TemporaryFilesPath, false, "");
		}

		private void AntibioticsTextBoxes_KeyPress(object eventSender, System.Windows.Forms.KeyPressEventArgs eventArgs)
		{
			// A '+' starts a capture in MadagascarEntry. While that value starts with '+', each
			// later key is appended to it instead of being typed into the box. For example, typing
			// + 1 2 leaves the box unchanged and MadagascarEntry holds "+12".
			int KeyAscii = Strings.Asc(eventArgs.KeyChar);
			if (Strings.Chr(KeyAscii) == '+')
			{
				MadagascarEntry = "+";
				KeyAscii = 0;
			}
			else if (Strings.Left(MadagascarEntry, 1) == "+")
			{
				// vbNullString is null, so the concatenation just turns the character into a
				// string.
				MadagascarEntry += Constants.vbNullString + Strings.Chr(KeyAscii);
				KeyAscii = 0;
			}

			// A zero KeyAscii marks the key as consumed. Setting Handled stops it from reaching
			// the text box.
			if (KeyAscii == 0)
			{
				eventArgs.Handled = true;
			}
		}

		/// <summary>
		/// Any edit marks the form as modified. ViewDatabaseButton_Click reads this flag before it
		/// leaves the form.
		/// </summary>
		private void StandardTextBoxes_TextChanged(object eventSender, EventArgs eventArgs)
		{
			DataIsModified = true;
		}

		/// <summary>
		/// Fills ListLengthBox with list-length choices that suit the entered field. The box's Tag
		/// must hold the field's integer index into DataEntryFields. For other fields ListLengthBox
		/// keeps its previous items.
		/// </summary>
		private void DataEntryTextBox_Enter(object eventSender, EventArgs eventArgs)
		{
			var CurrentTextBox = (TextBox)eventSender;
			int CurrentTextBoxIndex = _standardTextBoxes.IndexOf((TextBox)eventSender);

			this.Cursor = Cursors.WaitCursor;
			object OldText = CurrentTextBox.Text;

			if (!string.IsNullOrWhiteSpace(SearchValueTextBox.Text))
			{
				// The search box is cleared only when it has text.
				SearchValueTextBox.Clear(); //selection clears it, we don't want that
			}

			if ((DataEntryFields[Conversions.ToInteger(CurrentTextBox.Tag)].dbName ?? "") == (CommonFields.Microbiology.Organism ?? ""))
			{
				ListLengthBox.Items.Clear();
				ListLengthBox.Items.AddRange(new object[] { "Short", "Extended", "GLASS" });
				// GLASS mode selects index 2 ("GLASS"). Otherwise "Short" is selected.
				if (Globals.Laboratory.GlassMode)
				{
					ListLengthBox.SelectedIndex = 2;
				}
				else
				{
					ListLengthBox.SelectedIndex = 0;
				}
			}
			else if ((DataEntryFields[Conversions.ToInteger(CurrentTextBox.Tag)].dbName ?? "") == (CommonFields.Specimen.SpecimenType ?? ""))
			{
				ListLengthBox.Items.Clear();
				ListLengthBox.Items.AddRange(new object[] { "Short", "Standard", "GLASS" });
				// For specimen types, GLASS mode selects GLASS, country code "ARG" selects Short,
				// and every other lab gets Standard.
				if (Globals.Laboratory.GlassMode)
				{
					ListLengthBox.SelectedIndex = 2;
				}
				else if (Globals.Laboratory.CountryCode == "ARG")
				{
					ListLengthBox.SelectedIndex = 0;
				}
				else
				{
					ListLengthBox.SelectedIndex = 1;
				}
			}
			else if ((DataEntryFields[Conversions.ToInteger(CurrentTextBox.Tag)].dbName ?? "") == (VetFields.AnimalSpecies ?? ""))
			{
				ListLengthBox.Items.Clear();
				ListLengthBox.Items.AddRange(new object[] { TorroTec_Resources.Resources.All, TorroTec_Resources.Resources.Aerial, TorroTec_Resources.Resources.Aquatic, TorroTec_Resources.Resources.Terrestrial });
				// The first entry, All, is the default for animal species.
				ListLengthBox.SelectedIndex = 0;
			}

			// TextBoxGotFocus runs before CurrentTextBoxIndex is updated, so it still sees the
			// index of the previously focused box.
			TextBoxGotFocus();
			this.CurrentTextBoxIndex = CurrentTextBoxIndex;

			if (string.IsNullOrEmpty(Conversions.ToString(OldText)))
			{
				CurrentTextBox.Text = string.Empty;
			}

			this.Cursor = Cursors.Arrow;

			if (CurrentTextBox.CanFocus)
				CurrentTextBox.Focus();

			// Selecting all the existing text makes the next keystroke replace it.
			if (!string.IsNullOrEmpty(CurrentTextBox.Text))
			{
				CurrentTextBox.SelectionStart = 0;
				CurrentTextBox.SelectionLength = CurrentTextBox.Text.Length;
				CurrentTextBox.SelectAll();
			}

			if (CurrentTextBox.CanFocus)
				CurrentTextBox.Focus();
		}

		/// <summary>
		/// Val plus rounding turns the Tag into a field index, and a non-numeric Tag gives 0. In a
		/// date field, typing 1.2 produces 1/2.
		/// </summary>
		private void DataEntryTextBox_KeyPress(object eventSender, System.Windows.Forms.KeyPressEventArgs eventArgs)
		{
			int KeyAscii = Strings.Asc(eventArgs.KeyChar);
			var CurrentTextBox = (TextBox)eventSender;

			// Change 2011-09-07: date fields can be entered using '.' instead of '/'
			if ((DataEntryFields[(int)Math.Round(Conversion.Val(CurrentTextBox.Tag))].dbType ?? "") == (FieldTypes.Date_ ?? "") & KeyAscii == Strings.Asc("."))
			{
				KeyAscii = Strings.Asc("/");
				eventArgs.KeyChar = Strings.Chr(KeyAscii);
			}
		}


		/// <summary>
		/// Because &amp; binds tighter than ||, the handler exits whenever the isolate grid is
		/// visible. Otherwise it exits only for keys other than F9 and F10 when the active control
		/// is not a TextBox. Inside a TextBox, every key gets through.
		/// </summary>
		private void DataEntryTextBox_KeyDown(object eventSender, KeyEventArgs eventArgs)
		{
			Keys KeyCode = eventArgs.KeyCode;

			// Prevent F9 key function when antibiotic data grid or selected antibiotic is being viewed
			if (KeyCode != Keys.F10 & KeyCode != Keys.F9 & !(ActiveControl is TextBox) || IsolateDisplayGrid.Visible)
			{
				return;
			}

			int AntibioticPosition;

			// Turn on/off hide of uninteresting antibiotics
			if (KeyCode == Keys.F9)
			{
				// F9 flips the flag. Turning it on replaces the selection array with a zeroed one
				// of 21 rows by NumDrugsInFile + 1 columns. Turning it off calls
				// ResetDrugPanelsSelective. Either way, the antibiotic display is then refreshed
				// with position 0.
				F9KeyOn = !F9KeyOn;

				bool scopeVar1 = F9KeyOn;
				if (scopeVar1)
				{
					_dataEntryDrugPanelsSelectiveCurrent = new int[21, NumDrugsInFile + 1];
				}
				else
				{
					ResetDrugPanelsSelective();
				}
				AntibioticPosition = 0;
				AdjustAntibioticBackgroundAndInterpretation(ref AntibioticPosition, false);
			}

			if (ActiveControl is TextBox)
			{
				switch (KeyCode)
				{
					case Keys.F8:
						{
							// The antibiotic position is taken from the third '_'-separated part
							// of the control name plus 1. A name whose third part is 3 gives
							// position 4. A name with fewer than three parts would throw.
							if (ActiveControl.Name.Contains("txtAntibiotics"))
							{
								string CallingControlName;
								CallingControlName = ActiveControl.Name;

								var DrugPanelNameArray = CallingControlName.Split('_');
								string DrugPanelIDString = DrugPanelNameArray[2];
								AntibioticPosition = NumericExtensions.ToInvariantInt(DrugPanelIDString) + 1;
								var currentPanelNumber = _dataEntryDrugPanelsSelectiveCurrent[CurrentPanelNumber, AntibioticPosition];
								// Values cycle between 0 and 2: 0 becomes 2, and 1 or 2 becomes 0.
								// Any other value is left unchanged. The row used is
								// CurrentPanelNumber.
								switch (currentPanelNumber)
								{
									case 0:
										{
											_dataEntryDrugPanelsSelectiveCurrent[CurrentPanelNumber, AntibioticPosition] = 2;
											break;
										}
									case 1:
									case 2:
										{
											_dataEntryDrugPanelsSelectiveCurrent[CurrentPanelNumber, AntibioticPosition] = 0;
											break;
										}
								}
								AdjustAntibioticBackgroundAndInterpretation(ref AntibioticPosition, false);
							}

							break;
						}

					// The arrow keys move between data-entry boxes through the form's move
					// helpers.
					case Keys.Up:
						{
							TextBoxMoveUpOrLeft("UP");
							break;
						}

					case Keys.Left:
						{
							TextBoxMoveUpOrLeft("LEFT");
							break;
						}

					case Keys.Down:
						{
							TextBoxMoveDownOrRight("DOWN", false);
							break;
						}

					case Keys.Right:
						{
							TextBoxMoveDownOrRight("RIGHT", false);
							break;
						}
				}
			}
		}

		/// <summary>
		/// Suppresses the error sound when the Enter key is pressed.
		/// </summary>
		private void DataEntryTextBoxes_KeyPress(object eventSender, KeyPressEventArgs eventArgs)
		{
			var KeyAscii = Strings.Asc(eventArgs.KeyChar);
			// Enter arrives as character 13, the same value as Keys.Enter. Focus moves forward to
			// the next tab stop, searching nested controls and wrapping at the end.
			if (KeyAscii == (int)Keys.Enter)
			{
				SelectNextControl(ActiveControl, true, true, true, true);
				eventArgs.Handled = true; // Prevents the error sound when using Enter to hop around
			}
		}
		#endregion
		#region IO Methods
		/// <summary>
		/// Nothing happens unless the Caliper setting is on. Any open port is closed before a new
		/// one is built from the saved COM number, baud rate, parity, data bits and stop bits. Any
		/// exception on the way shows a settings message instead of stopping the load.
		/// </summary>
		private void SetupCaliper()
		{
			try
			{
				if (CALNEVIO.Properties.Settings.Default.Caliper)
				{
					if (CommPort != null && CommPort.IsOpen)
					{
						CommPort.Close();
					}
					CommPort = new System.IO.Ports.SerialPort(
						$"COM{CALNEVIO.Properties.Settings.Default.CaliperComPortNumber}",
						CALNEVIO.Properties.Settings.Default.CaliperBaudRate,
						(System.IO.Ports.Parity)CALNEVIO.Properties.Settings.Default.CaliperParity,
						CALNEVIO.Properties.Settings.Default.CaliperDataBits,
						(System.IO.Ports.StopBits)CALNEVIO.Properties.Settings.Default.CaliperStopBits);
					CommPort.Open();
					var tempLocal = CommPort;
					tempLocal.DtrEnable = true;
					tempLocal.RtsEnable = true;
					// With a carriage return as NewLine, line reads on this port end at CR.
					tempLocal.NewLine = Constants.vbCr;
					if (!tempLocal.IsOpen)
					{
						tempLocal.Open();
					}
					// ReadCaliper is attached only after the port is open and configured.
					tempLocal.DataReceived += ReadCaliper;
				}
			}
			catch (Exception)
			{
				MessageBox.Show(
					TorroTec_Resources.Resources.FailedToInitializeTheCaliperPleaseVerifyYourSettings);
			}
		}
		#endregion
		/// <summary>
		/// Sets cancel and returns early when the data file is missing. bacTrackFileOutOfDate is
		/// both read and written: a true value coming in skips the dictionary check.
		/// </summary>
		private void LoadData(ref bool cancel, ref bool bacTrackFileOutOfDate)
		{
			// Init Alert Message Variables
			// reset these values to defaults - changes are not saved
			Globals.s_analysisAlerts.BacTrackUncommonPerct = new int[4];
			// The four alert thresholds are reset to 5 on every load.
			for (int i = 0; i <= 3; i++)
			{
				Globals.s_analysisAlerts.BacTrackUncommonPerct[i] = 5;
			}

			// Init Panel Arrays
			CurrentPanelNumber = 0;

			bool fileFound = false;
			// A missing file stops the load before the caliper is set up or any controls are
			// built.
			if (!modDatabaseTools.FileExists(Globals.s_dataEntryFileInfo.FilePath, Globals.s_dataEntryFileInfo.FileName, true, ref fileFound))
			{
				Interaction.MsgBox(Globals.s_dataEntryFileInfo.FilePath + Globals.s_dataEntryFileInfo.FileName + "\r\n\r\n" +
					TorroTec_Resources.Resources.TheDataFileCouldNotBeOpened, MsgBoxStyle.OkOnly);
				cancel = true;
				return;
			}
			SetupCaliper();

			// load file structure
			var fieldStructure = Array.Empty<TorroTec.DataField>();
			int numDrugsInFileScope = NumDrugsInFile;
			// The file's columns and drug count come back through by-ref locals, and the count is
			// copied into NumDrugsInFile.
			ManipulationLibrary.GetFileStructure(Globals.s_dataEntryFileInfo.FilePath, Globals.s_dataEntryFileInfo.FileName,
				ref fieldStructure, ref numDrugsInFileScope, Globals.s_labDataFields);
			NumDrugsInFile = numDrugsInFileScope;

			// DataEntryFields has as many slots as the file structure. Slot 0 is unused, and every
			// loop below starts at 1.
			DataEntryFields = new TorroTec.DataField[Microsoft.VisualBasic.Information.UBound(fieldStructure, 1) + 1];
			FieldTextBoxNumber = new int[Microsoft.VisualBasic.Information.UBound(DataEntryFields, 1) + 1];

			var dataFieldNames = new bool[Microsoft.VisualBasic.Information.UBound(DataEntryFields, 1) + 1];

			int databaseColumnCount = 0;
			// For each lab field in lab order, the first file column with the same dbName takes
			// the lab definition, with length and type taken from the file. Matched fields come
			// first in lab order and unmatched columns follow in file order. For example, lab
			// fields A, B with file columns B, C, A give A, B, C.
			for (int labFieldIndex = 1, loopTo = Microsoft.VisualBasic.Information.UBound(Globals.s_labDataFields, 1); labFieldIndex <= loopTo; labFieldIndex++)
			{
				for (int fileFieldIndex = 1, loopTo1 = Microsoft.VisualBasic.Information.UBound(DataEntryFields, 1); fileFieldIndex <= loopTo1; fileFieldIndex++)
				{
					if ((Globals.s_labDataFields[labFieldIndex].dbName ?? "") == (fieldStructure[fileFieldIndex].dbName ?? ""))
					{
						dataFieldNames[fileFieldIndex] = true;
						databaseColumnCount++;
						DataEntryFields[databaseColumnCount] = Globals.s_labDataFields[labFieldIndex];
						{
							ref var withBlock = ref DataEntryFields[databaseColumnCount];
							withBlock.dbLength = fieldStructure[fileFieldIndex].dbLength;
							withBlock.dbType = fieldStructure[fileFieldIndex].dbType;

							// Antibiotic fields whose category is Other or blank are moved into
							// the Microbiology section.
							if (((withBlock.Category ?? "") == (DataFieldSections.Other ?? "") || string.IsNullOrEmpty(withBlock.Category)) && Misc.IsAntibioticField(withBlock.dbName))
							{
								withBlock.Category = DataFieldSections.Microbiology; // Antibiotics defined as Other have to be assigned to their section
							}
						}

						break;
					}
				}
			}

			// File columns with no lab definition keep their file structure. They use their dbName
			// as the description and are marked Human. The row-index column is hidden.
			for (int fileFieldIndex = 1, loopTo2 = Microsoft.VisualBasic.Information.UBound(DataEntryFields, 1); fileFieldIndex <= loopTo2; fileFieldIndex++)
			{
				if (!dataFieldNames[fileFieldIndex])
				{
					databaseColumnCount++;
					DataEntryFields[databaseColumnCount] = fieldStructure[fileFieldIndex];
					{
						ref var withBlock1 = ref DataEntryFields[databaseColumnCount];
						withBlock1.Description = withBlock1.dbName;
						withBlock1.Human = true;

						// New fields are set to Other except Antibiotics that are set to Microbiology section 
						if ((withBlock1.dbType ?? "") == (FieldTypes.Antibiotic ?? ""))
						{
							withBlock1.Category = DataFieldSections.Microbiology;
						}
						else if ((withBlock1.dbName ?? "") == (DatabaseHelper.RowIndexColumnName ?? ""))
						{
							withBlock1.Category = DataFieldSections.Hidden;
						}
						else
						{
							withBlock1.Category = DataFieldSections.Other;
						}
					}
				}
			}

			SetupAntibioticFields(); // After all the Fields are loaded, set up the antibiotics and match them to columns in datafields

			DataFileFieldNumber.FindStandardFields(DataEntryFields, 1);
			// Each of the three rule sets is matched against this file's fields and drugs into its
			// own DataEntry copy. Fields and drugs pass through locals and are written back after
			// each call so that later calls see any change.
			if (Globals.s_ifUseExpertRulesDataEntry)
			{
				var DataFields = DataEntryFields;
				var DataFileDrugs = DataEntryDrugs;
				AdjustExpertRulesForDataFile(ref Globals.s_expertRulesAlertCombined, ref Globals.s_expertRulesAlertCombinedDataEntry, ref DataFields, ref DataFileDrugs);
				DataEntryFields = DataFields;
				DataEntryDrugs = DataFileDrugs;
				var DataFields1 = DataEntryFields;
				var DataFileDrugs1 = DataEntryDrugs;
				AdjustExpertRulesForDataFile(ref Globals.s_expertRulesAbxReporting, ref Globals.s_expertRulesAbxReportingDataEntry, ref DataFields1, ref DataFileDrugs1);
				DataEntryFields = DataFields1;
				DataEntryDrugs = DataFileDrugs1;
				var DataFields2 = DataEntryFields;
				var DataFileDrugs2 = DataEntryDrugs;
				AdjustExpertRulesForDataFile(ref Globals.s_expertRulesAbxInterpretation, ref Globals.s_expertRulesAbxInterpretationDataEntry, ref DataFields2, ref DataFileDrugs2);
				DataEntryFields = DataFields2;
				DataEntryDrugs = DataFileDrugs2;
			}

			// The BacTrack dictionary is checked only when the caller has not already marked it
			// out of date.
			if (!bacTrackFileOutOfDate)
			{
				// Initialize with drug panel
				Globals.s_risDictionaryExists = false;
				Globals.s_profileDictionaryExists = false;
				UsingBacTrack = false;

				static string FindFilePath1()
				{
					string ApplicationPath = Globals.ApplicationPath;
					string fileName = modAnalysisRoutines.BacTrackFileName;
					return CALNEVIO_Main.FindFilePath(ref ApplicationPath, ref fileName);
				}

				// Copies the three drug arrays through locals for the by-ref check and writes back
				// whatever the check changes.
				bool CheckValidBacTrackDictionary1() {
					var risDrugs = DataEntryFields;
					var risDrugCodes = DataEntryDrugs;
					var b = DataEntryCurrentDrugs;
					var result = modAnalysisRoutines.BacTrackRoutines.CheckValidBacTrackDictionary(Globals.ApplicationPath + modAnalysisRoutines.BacTrackFileName, ref risDrugs, ref risDrugCodes, ref b);
					DataEntryFields = risDrugs;
					DataEntryDrugs = risDrugCodes;
					DataEntryCurrentDrugs = b;
					return result;
				}

				bool fileExists = false;
				if (modDatabaseTools.FileExists(FindFilePath1(), modAnalysisRoutines.BacTrackFileName, true, ref fileExists))
				{
					// test for valid dictionary
					if (CheckValidBacTrackDictionary1())
					{
						// get profile drugs- guess if not found

						// BacTrack profile includes all drugs in dictionary or 8 drugs
						int profileDrugCount;
						// Slot 0 is unused, so the upper bound equals the drug count. The profile
						// holds at most 8 drugs: 12 drugs give 8, and 5 drugs give 5.
						if (Microsoft.VisualBasic.Information.UBound(DataEntryDrugs, 1) >= 8)
						{
							profileDrugCount = 8;
						}
						else
						{
							profileDrugCount = Microsoft.VisualBasic.Information.UBound(DataEntryDrugs, 1);
						}

						for (int P = 0, loopTo3 = Microsoft.VisualBasic.Information.UBound(Globals.s_numProfileDrugsTotal, 1); P <= loopTo3; P++)
						{
							// Only profiles that have no drugs yet are filled, using drugs 1 up to
							// the profile count in order.
							if (Globals.s_numProfileDrugsTotal[P] == 0)
							{
								Globals.s_numProfileDrugsPrimary[P] = profileDrugCount;
								Globals.s_numProfileDrugsTotal[P] = profileDrugCount;
								for (int D = 1, loopTo4 = Globals.s_numProfileDrugsPrimary[P]; D <= loopTo4; D++)
								{
									Globals.s_profileDrugs[P, D] = D;
								}
							}
						}

						if (Globals.s_risDictionaryExists)
						{
							Globals.s_bacTrackPerctSusceptibleLookup = new float[Microsoft.VisualBasic.Information.UBound(DataEntryCurrentDrugs, 1) + 1];
						}
						Globals.s_numTestedByDrugLookup = new int[Microsoft.VisualBasic.Information.UBound(DataEntryCurrentDrugs, 1) + 1];
						Globals.s_numIsolatesByOrganismRISLookup = 0;

						if (Globals.s_profileDictionaryExists)
						{
							Globals.s_numPatientsByColumnLookup = new int[201];
						}
						Globals.s_numIsolatesByColumnLookup = new int[201];

						// Both dictionary flags are cleared at the start of this block, so
						// BacTrack is used only when the check sets both of them again.
						if (Globals.s_risDictionaryExists && Globals.s_profileDictionaryExists)
						{
							UsingBacTrack = true;
						}
					}
					else
					{
						// An invalid dictionary or a missing file marks BacTrack as out of date,
						// and UsingBacTrack stays false on those paths.
						bacTrackFileOutOfDate = true;
					}
				}
				else
				{
					UsingBacTrack = false;
					bacTrackFileOutOfDate = true;
				}
			}

			// Inside the block above, UsingBacTrack and out-of-date are never both set. Both can
			// be true here only when the caller passed out-of-date as true while UsingBacTrack was
			// still set from before.
			if (UsingBacTrack & bacTrackFileOutOfDate)
			{
				Globals.s_risDictionaryExists = false;
				Globals.s_profileDictionaryExists = false;
				UsingBacTrack = false;

				string msg = TorroTec_Resources.Resources.TheBacTrackDictionaryIsNotUpToDate;
				msg += "\r\n\r\n" + TorroTec_Resources.Resources.ToUseBacTrackCreateTheBacTrackDictionaryAgainInTheDataAnalysisProgram;

				MessageBox.Show(msg);
			}

			// The controls are created last because they depend on the fields, the drugs and the
			// BacTrack state set up above.
			CreateControls();
		}
	}
}
