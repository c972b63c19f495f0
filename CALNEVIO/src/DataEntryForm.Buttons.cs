/*
 * Handles the isolate data entry screen's navigation, record editing and lookup actions. Typing an
 * age fills the patient type, and choosing an origin sets OriginType and DataEntryOrigin, relays
 * out the boxes and saves the choice in user settings. The BacTrack button builds a resistance
 * profile string from the current results, counts matching isolates in a SQLite summary file into
 * shared Globals fields, and shows them in a modal form. The grid buttons delete, edit and print
 * stored isolates in Access, SQLite or dBASE files. Before any grid action, UpdateDataEntryGrid
 * must first settle pending cell edits, since the delete code never handles deleted rows.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO
{
	internal partial class DataEntryForm
	{
		private void GetPreviousAntibioticNumber(string AntibioticUpLeft, ref int theAntibioticNumber, ref int theNextTextBoxNumber, ref bool ifFoundTextBox, ref bool ifSetFocusToAntibioticBox)
		// written for the antibiotic array (DataEntryDrugs())
		// this method returns the index of the antibiotic to the left of the current
		// antibiotic under the cursor
		{
			// Turns the focused text box number into a 1-based drug index; for example, if the
			// first antibiotic box is number 10 and box 12 has focus, the index is 3.
			int set_DrugIndex = CurrentTextBoxNumber - FirstAntibioticTextBoxNumber + 1;
			theAntibioticNumber = 0;
			int maxColumns = AntibioticUpLeft == "LEFT" ? 1 : AbxPerRow;
			// Looks through the panel sequence of the current drug's test method to find where
			// that drug sits, then takes the drug at an offset from that slot.
			for (int set_LabDrugNumber = 1, loopTo = Information.UBound(DataEntryDrugs, 1) - 1; set_LabDrugNumber <= loopTo; set_LabDrugNumber++)
			{
				if (_drugNumberInPanelSequence[(int)DataEntryDrugs[set_DrugIndex].TestMethod, set_LabDrugNumber] == set_DrugIndex)
				{
					if (set_LabDrugNumber - maxColumns > 0)
					{
						theAntibioticNumber = _drugNumberInPanelSequence[(int)DataEntryDrugs[set_DrugIndex].TestMethod, set_LabDrugNumber - maxColumns];
					}
					else
					{
						// The drug is at the start of its sequence, so no neighbouring antibiotic
						// exists.
						theAntibioticNumber = 0;
					}
					// Stops at the first match, so any later slots holding the same index are
					// ignored.
					break;
				}
			}

			// do not want to move to the antibiotic box if there are no more antibiotics to be entered.
			ifSetFocusToAntibioticBox = theAntibioticNumber > 0;

			if (theAntibioticNumber == 0)
			{
				// With no neighbour, focus is sent to the box just before the first antibiotic
				// box.
				theNextTextBoxNumber = FirstAntibioticTextBoxNumber - 1;
			}

			ifFoundTextBox = true;
		}

		// count number of characters in AgeTextBox and adjusts for 
		// Age category, the age field should contain no more than 2
		// printable characters
		private void UpdateAgeCategory()
		{
			string Age;
			string AgeCategory;
			// Both the Age and PatientType positions must be above zero; otherwise the patient
			// type is left untouched.
			CoreFieldPositions withBlock = TextBoxFieldNumber;
			if (withBlock.Age > 0 && withBlock.PatientType > 0)
			{
				Age = _standardTextBoxes[withBlock.Age].Text.Trim().NullSafeLowerInvariant();
				if (string.IsNullOrEmpty(Age))
					AgeCategory = string.Empty;
				else
				{
					// The last character gives the unit, and Conversion.Val reads the leading
					// number. For example, "5d" gives newborn, "3m" gives pediatric, "0m" gives
					// newborn and "2w" clears the category.
					switch (Strings.Right(Age, 1) ?? "")
					{
						case "d":
							{
								AgeCategory = TorroTec.PatientTypes.Newborn.Code;
								break;
							}

						case "m":
							{
								if (Conversion.Val(Age) > 0)
								{
									AgeCategory = TorroTec.PatientTypes.Pediatric.Code;
								}
								else
								{
									AgeCategory = TorroTec.PatientTypes.Newborn.Code;
								}

								break;
							}

						case "w":
							{
								AgeCategory = string.Empty;
								break;
							}

						default:
							{
								// Plain numbers and other suffixes go here: "12" or "12y" gives
								// pediatric, "45" gives adult, and a negative value gives adult.
								// Text with no leading digits reads as 0 and so counts as
								// pediatric.
								if (0d <= Conversion.Val(Age) && Conversion.Val(Age) <= 18d)
								{
									AgeCategory = TorroTec.PatientTypes.Pediatric.Code;
								}
								else
								{
									AgeCategory = TorroTec.PatientTypes.Adult.Code;
								}

								break;
							}
					}
				}

				// Always written, so an empty or week-based age clears any category set earlier.
				_standardTextBoxes[withBlock.PatientType].Text = AgeCategory;

			}
		}

		private void AntibioticPanelsComboBox_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			// Set before the boxes are placed, so the layout uses the new panel.
			CurrentPanelNumber = AntibioticPanelsComboBox.SelectedIndex;

			{
				// The first entry in the list is treated as the primary panel.
				bool suppliedPrimary1 = AntibioticPanelsComboBox.SelectedIndex == 0;
				PlaceAbxTextBoxes(ref suppliedPrimary1, false);
			}
		}

		// Outputs organism code and antibiotic code/values to BacTrack dictionary text files
		private void BacTrackSummaryButton_Click(object eventSender, EventArgs eventArgs)
		{
			string Profile = string.Empty;
			// Without a BacTrack dictionary, the user is told how to make one and nothing else
			// happens.
			if (!UsingBacTrack)
			{
				string message = TorroTec.TorroTec_Resources.Resources.ThereIsNoBacTrackDictionary;
				message = message + "\r" + TorroTec.TorroTec_Resources.Resources.ToUseThisFeatureUseDataAnalysisToCreateABacTrackDictionary;
				Interaction.MsgBox(message, MsgBoxStyle.Information, TorroTec.TorroTec_Resources.Resources.BacTrackDictionary);
				return;
			}

			if (TextBoxFieldNumber.Organism >= 0)
			{
				string currentOrg = _standardTextBoxes[TextBoxFieldNumber.Organism].Text.Trim();
				if (!string.IsNullOrEmpty(currentOrg) && UsingBacTrack && (TextBoxFieldNumber.Organism >= 0))
				{
					// The display name comes from the organism's description label, not from the
					// code the user typed.
					string orgName = DynamicTranslator.Organism(_codeDescriptionLabels[TextBoxFieldNumber.Organism].Text);

					if (!string.IsNullOrWhiteSpace(currentOrg))
					{
						// Profile procedures 
						ProfileSeek(currentOrg, DataEntryCurrentDrugs, ref Profile);
						// Slot 0 is left empty, so raw interpretations sit at the same 1-based
						// numbers as in DataEntryCurrentDrugs.
						string[] CurrentDrug = new string[Information.UBound(DataEntryCurrentDrugs, 1) + 1];
						for (int CurrentDrugNumber = 1, loopTo = Information.UBound(DataEntryCurrentDrugs, 1); CurrentDrugNumber <= loopTo; CurrentDrugNumber++)
						{
							CurrentDrug[CurrentDrugNumber] = DataEntryCurrentDrugs[CurrentDrugNumber].TestInterpretationRaw;
						}

						bool checkForPreviousEntry = false;

						using (var theBacTrackSummaryButton = new BacTrackSummary())
						{
							theBacTrackSummaryButton.LoadBacTrackForm(ref orgName, ref CurrentDrug, ref Profile);
							FormHelper.ShowModalChild(this, theBacTrackSummaryButton, false, FormStartPosition.CenterParent);
							// Called after the modal form closes, to read back the options chosen
							// in it.
							theBacTrackSummaryButton.RetrieveFormOptions(ref checkForPreviousEntry);
						}
					}
				}
			}
		}

		private void ProfileSeek(string orgCode, CurrentDrug[] theCurrentDrug, ref string theCurrentProfile)
		{
			// declare local variables
			string theDrugCode;
			int theLabDrugNumber;

			// Counters are cleared first, so an organism or profile missing from the summary table
			// shows zero instead of the last lookup's values.
			Globals.s_numIsolatesByOrganismLookup = 0;
			Globals.s_numPatientsByOrganismLookup = 0;
			Globals.s_numIsolatesByProfileLookup = 0;
			Globals.s_numPatientsByProfileLookup = 0;
			Globals.s_numPatientsByColumnLookup = new int[201];
			Globals.s_numIsolatesByColumnLookup = new int[201];
			Globals.s_numPatientsByProfileByMonthLookup = new int[13];
			theCurrentProfile = string.Empty;

			// Adds one fixed-width slot per primary profile drug. Each drug code keeps its first
			// letter and lowercases the rest, so "AMP" becomes "Amp" plus a space.
			for (int theProfileDrugNumber = 1, loopTo = Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber]; theProfileDrugNumber <= loopTo; theProfileDrugNumber++)
			{
				theDrugCode = Strings.Left(Globals.s_labDrugs[Globals.s_profileDrugs[Globals.s_currentProfileNumber, theProfileDrugNumber]].DrugCode, 1) + Strings.Mid(Globals.s_labDrugs[Globals.s_profileDrugs[Globals.s_currentProfileNumber, theProfileDrugNumber]].DrugCode, 2).NullSafeLowerInvariant();
				theLabDrugNumber = Globals.s_profileDrugs[Globals.s_currentProfileNumber, theProfileDrugNumber];
				// theCurrentDrug is indexed by lab drug number, so it must cover every lab drug
				// that the profile uses.
				switch (theCurrentDrug[theLabDrugNumber].TestInterpretationRaw ?? "")
				{
					case "NS":
					case "R?":
					case "NS?":
					case "R":
						{
							// Resistant and non-susceptible results, including the "?" forms, add
							// the drug code to the profile.
							theCurrentProfile = theCurrentProfile + theDrugCode + " ";
							break;
						}

					case "I?":
					case "SDD":
					case "SDD?":
					case "I":
						{
							// Return the intermediate antibiotics whether or
							// not they are included in the resistance prof.
							if (!Globals.s_analysisOptions.ProfileIntWithSusc)
							{
								theCurrentProfile = theCurrentProfile + theDrugCode + " ";
							}
							else
							{
								theCurrentProfile = theCurrentProfile + "    ";
							}

							break;
						}

					case "S?":
					case "S":
						{
							theCurrentProfile = theCurrentProfile + "    ";
							break;
						}

					case "?":
					case "":
						{
							// Missing or unknown results add "--- " to mark the slot as untested.
							// For example, AMP=R, GEN=S, CIP blank gives "Amp     --- ".
							theCurrentProfile = theCurrentProfile + "--- ";
							break;
						}

					default:
						{
							theCurrentProfile = theCurrentProfile + "--- ";
							break;
						}
				}
			}

			// count for each organism in the ProfileSummary table
			using (var cn = new System.Data.SQLite.SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(Globals.ApplicationPath + modAnalysisRoutines.BacTrackFileName, false)))
			{
				cn.Open();
				// The row whose profile column holds "TOTAL" has the counts for the whole
				// organism.
				using (var cmd = new System.Data.SQLite.SQLiteCommand($"SELECT * FROM [ProfileSummary_File_1_Org_1] WHERE [ORGANISMS] = @orgCode AND [{TorroTec.CommonFields.ResistanceProfiles.Profile}] = @total", cn))
				{
					cmd.Parameters.AddWithValue("@orgCode", orgCode);
					cmd.Parameters.AddWithValue("@total", "TOTAL");
					using (var rs = cmd.ExecuteReader())
					{
						if (rs.Read())
						{
							Globals.s_numIsolatesByOrganismLookup = Conversions.ToInteger(rs["NUMISOLATE"].NullSafeLong(0));
							Globals.s_numPatientsByOrganismLookup = Conversions.ToInteger(rs["NUMPATIENT"].NullSafeLong(0));
							// Copies COLUMN0 to COLUMN12 into the first 13 slots of the 201-slot
							// array.
							for (int i = 0, loopTo1 = 12; i <= loopTo1; i++)
							{
								string coli = $"COLUMN{i}";
								Globals.s_numPatientsByColumnLookup[i] = Conversions.ToInteger(rs[coli].NullSafeLong(0));
							}

							// Runs only if the organism has a TOTAL row. The long profile is
							// matched after uppercasing and trimming, so the example above is
							// looked up as "AMP     ---".
							using (var cmd2 = new System.Data.SQLite.SQLiteCommand($"SELECT * FROM [ProfileSummary_File_1_Org_1] WHERE [ORGANISMS] = @orgCode AND [{TorroTec.CommonFields.ResistanceProfiles.ProfileLong}] = @profLong", cn))
							{
								cmd2.Parameters.AddWithValue("@orgCode", orgCode);
								cmd2.Parameters.AddWithValue("@profLong", theCurrentProfile.ToUpperInvariant().Trim());
								using (var rs2 = cmd2.ExecuteReader())
								{
									if (rs2.Read())
									{
										Globals.s_numIsolatesByProfileLookup = Conversions.ToInteger(rs2["NUMISOLATE"].NullSafeLong(0));
										Globals.s_numPatientsByProfileLookup = Conversions.ToInteger(rs2["NUMPATIENT"].NullSafeLong(0));
										for (int i = 0, loopTo2 = 12; i <= loopTo2; i++)
										{
											string coli = $"COLUMN{i}";
											// Fills all 13 slots, index 0 to 12, of the
											// per-profile array.
											Globals.s_numPatientsByProfileByMonthLookup[i] = Conversions.ToInteger(rs2[coli].NullSafeLong(0));
										}
									}
								}
							}
						}
					}
				}
			}
		}

		private void GetOriginType()
		{
			// The group label shows the chosen text, unless the human default replaces it.
			string GroupText = OriginTypeComboBox.Text;
			string argRID_FOOD = OriginTypeComboBox.Text;
			switch (argRID_FOOD ?? "")
			{
				// Matches against the localized resource strings, so the combo text must equal one
				// of them exactly.
				case var @case when @case == (TorroTec.TorroTec_Resources.Resources.Animal ?? ""):
					{
						OriginType = "ANIMAL";
						DataEntryOrigin = "a";
						break;
					}

				case var case1 when case1 == (TorroTec.TorroTec_Resources.Resources.Food ?? ""):
					{
						OriginType = "FOOD";
						DataEntryOrigin = "f";
						break;
					}

				case var case2 when case2 == (TorroTec.TorroTec_Resources.Resources.Environment ?? ""):
					{
						OriginType = "ENVIRONMENT";
						DataEntryOrigin = "e";
						break;
					}

				// Any text that matches none of the other origins is treated as human.
				default:
					{
						OriginType = "HUMAN";
						DataEntryOrigin = "h";
						GroupText = TorroTec.TorroTec_Resources.Resources.Patient;
						break;
					}
			}

			_dataEntrySections[0].Text = GroupText;

			// if nothing has yet been stored or the stored setting is different, save
			if (string.IsNullOrEmpty(CALNEVIO.Properties.Settings.Default.LastDataEntryOriginSelection) || (CALNEVIO.Properties.Settings.Default.LastDataEntryOriginSelection ?? "") != (OriginType ?? ""))
			{
				// Writes the one-letter origin code and saves the settings at once.
				CALNEVIO.Properties.Settings.Default.LastDataEntryOriginSelection = DataEntryOrigin;
				CALNEVIO.Properties.Settings.Default.Save();
			}
		}

		// on click, Select Mode for specimen origin
		private void OriginTypeComboBox_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			// Hides the search and code lookup controls that may be open before the layout
			// changes.
			SearchPanel.Visible = false;
			CodeValueListBox.Visible = false;
			CodeDataGridView.Visible = false;
			// Runs first, so the steps below see the new OriginType and DataEntryOrigin values.
			GetOriginType();
			PlaceNormalTextBoxes();

			// Runs the Leave handler on every antibiotic box so that each value is checked again,
			// with null event arguments.
			foreach (TextBox txb in _antibioticTextBoxes)
				AntibioticsTextBox_Leave(txb, null);

			int antibioticNoKey = 0;
			// A key of 0 is passed, so no keystroke is being handled during the refresh.
			AdjustAntibioticBackgroundAndInterpretation(ref antibioticNoKey, false);

			DataIsModified = true;
		}

		private void CaliperConfigurationButton_Click(object eventSender, EventArgs eventArgs)
		{
			// Closes an open port before the settings change; SetupCaliper then sets it up again
			// from the new settings once the dialog closes.
			if (CommPort != null && CommPort.IsOpen == true)
				CommPort.Close();
			using (var CaliperConfigurationForm = new SystemConfiguration())
			{
				CaliperConfigurationForm.ViewSpecificTab(SystemConfiguration.TabIndexes.Caliper);
				FormHelper.ShowModalChild(this, CaliperConfigurationForm, false, FormStartPosition.CenterParent);
			}
			SetupCaliper();
		}

		private void ClearButton_Click(object eventSender, EventArgs eventArgs)
		{
			// clear the screen, don't save the data
			if (Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.DoYouWantToClearTheCurrentInformation, MsgBoxStyle.YesNo | MsgBoxStyle.Question) == MsgBoxResult.Yes)
			{
				// Resets the record only if the user answers Yes.
				InitializeRecord(DataEntryInitMode.ClearAll);
			}
		}

		private void ContinueButton_Click(object eventSender, EventArgs eventArgs)
		{
			try
			{
				Cursor = Cursors.WaitCursor;

				var xGrid = IsolateDisplayGrid;

				// Remembers the current grid row so it can be selected again after the form
				// resets.
				int current_row_index = -1;
				if (xGrid.CurrentRow is object && xGrid.Rows.Count > 0)
					current_row_index = xGrid.CurrentRow.Index;

				if (EditTable)
				{
					// Settles pending grid edits first, and cancelling the prompt stops the whole
					// action. The finally block still restores the cursor.
					if (UpdateDataEntryGrid("U") == DialogResult.Cancel)
						return;
				}
				NumberOfRecordsLabel.Text = string.Empty;
				NumberOfRecordsLabel.Visible = false;
				xGrid.Visible = false;
				{
					InitializeRecord(DataEntryInitMode.ClearAll);
				}
				DataEntryFormView();
				// Selects the row again only if it still exists, because the grid may have fewer
				// rows now.
				if (current_row_index >= 0 && current_row_index < xGrid.Rows.Count)
				{
					xGrid.Rows[current_row_index].Selected = true;
					xGrid[0, current_row_index].Selected = true;
				}
			}
			finally
			{
				Cursor = Cursors.Arrow;
			}
		}

		private void ExitButton_Click(object eventSender, EventArgs eventArgs)
		{
			ExitDataEntry();
		}

		/// ''' Deletes selected isolates from the data grid and data file

		/// '''  
		private void DeleteIsolateButton_Click(object eventSender, EventArgs eventArgs)
		{
			try
			{
				// Pending cell edits must be settled before deleting, because AcceptChanges later
				// would otherwise lock them into the table without saving.
				if (EditTable)
				{
					if (UpdateDataEntryGrid("U") == DialogResult.Cancel)
						return;
				}

				if (IsolateDisplayGrid.SelectedRows.Count == 0)
				{
					MessageBox.Show(TorroTec.TorroTec_Resources.Resources.NoIsolatesSelected);
					return;
				}

				if (MessageBox.Show(TorroTec.TorroTec_Resources.Resources.DoYouWantToDeleteThisIsolate, TorroTec.TorroTec_Resources.Resources.DeleteIsolate, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					Cursor = Cursors.WaitCursor;

					// The storage kind is taken from the file name: Access through OleDb, then
					// SQLite, and any other file is treated as dBASE.
					if (Globals.s_dataEntryFileInfo.FileName.IsAccess())
					{
						using (var cn = new OleDbConnection(DatabaseHelper.GetConnectionString(Globals.s_dataEntryFileInfo.FullPath, false)))
						{
							cn.Open();
							using (var cmd = new OleDbCommand($"DELETE FROM [{DatabaseHelper.IsolatesTableName}] WHERE [{DatabaseHelper.RowIndexColumnName}] = ?", cn))
							foreach (DataGridViewRow selRow in IsolateDisplayGrid.SelectedRows)
							{
								// One command is reused for all selected rows, so the positional
								// parameter is cleared before each row id is bound.
								cmd.Parameters.Clear();
								cmd.Parameters.AddWithValue("?", selRow.Cells[DatabaseHelper.RowIndexColumnName].Value);
								cmd.ExecuteNonQuery();
								((DataRowView)selRow.DataBoundItem).Delete();
							}
						}
					}
					else if (Globals.s_dataEntryFileInfo.FileName.IsSQLite())
					{
						using (var cn = new System.Data.SQLite.SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(Globals.s_dataEntryFileInfo.FullPath, false)))
						{
							cn.Open();
							using (var cmd = new System.Data.SQLite.SQLiteCommand($"DELETE FROM [{DatabaseHelper.IsolatesTableName}] WHERE [{DatabaseHelper.RowIndexColumnName}] = ?", cn))
							foreach (DataGridViewRow selRow in IsolateDisplayGrid.SelectedRows)
							{
								cmd.Parameters.Clear();
								cmd.Parameters.AddWithValue("?", selRow.Cells[DatabaseHelper.RowIndexColumnName].Value);
								cmd.ExecuteNonQuery();
								((DataRowView)selRow.DataBoundItem).Delete();
							}
						}
					}
					else
					{
						int dbHeaderSize = 0;
						ushort bytesPerRec = 0;

						// Reads the dBASE header to get the field layout, which the writer needs
						// to locate and mark records.
						var adtDataFields = TorroTec.dBASE_Library.GetSchema(Globals.s_dataEntryFileInfo.FullPath, ref dbHeaderSize, ref bytesPerRec);

						var dbFields = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(adtDataFields);

						foreach (DataGridViewRow selRow in IsolateDisplayGrid.SelectedRows)
						{
							int IsolateId = Convert.ToInt32(selRow.Cells[DatabaseHelper.RowIndexColumnName].Value);

							// Finds the record's byte offset by isolate id, using the OEM encoding
							// for the lab's country. A value of -1 means not found, and that row
							// stays in the grid.
							int targetRecOffset = TorroTec.dBASE_Library.FindTargetRowOffset(Globals.s_dataEntryFileInfo.FullPath, IsolateId, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode));

							if (targetRecOffset != -1)
							{
								using (var writer = new TorroTec.dBASE_Library.Writer(Globals.s_dataEntryFileInfo.FullPath, dbFields, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
									writer.DeleteRecord(targetRecOffset);
								((DataRowView)selRow.DataBoundItem).Delete();
							}
						}
					}

					// Commits the row removals in the table; otherwise GetChanges would report
					// deleted rows, which UpdateDataEntryGrid rejects with an exception.
					IsolateDataTable.AcceptChanges();

					NumberOfRecordsLabel.Text = $"{TorroTec.TorroTec_Resources.Resources.Records}: {IsolateDisplayGrid.Rows.Count}";
					NumberOfRecordsLabel.Visible = true;
					if (IsolateDisplayGrid.Rows.Count == 0)
					{
						// With no rows left, both edit buttons are turned off until the grid is
						// loaded again.
						EditIsolateButton.Enabled = false;
						EditTableButton.Enabled = false;
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message.ToString() + "\r\n" + TorroTec.TorroTec_Resources.Resources.Source + ex.Source.ToString());
			}
			finally
			{
				Cursor = Cursors.Arrow;
			}
		}

		/// ''' Processes IsolateDataTable changes, and places the edit grid back in read-only mode.

		/// '''  
		/// ''' 
		/// ''' If True, saved changes will be preserved when the input is Cancel.  The form can only be exited by clicking OK, where the save/discard
		/// ''' question will be posed.  This option provides the ability to encompass the UpdateDataEntryGrid method in a transaction based on other
		/// ''' data.  When False (default), saved changes are immediately discarded when Cancel is clicked.
		/// ''' 
		/// ''' The DialogResult
		/// ''' Cancel - if the grid should continue to be editing - this typically results from either cancelling out of a save or discard
		/// ''' prompt, or the form has no records to edit.
		/// ''' Yes - if the grid should exit editing and changes were saved (-> Changes are written to the database)
		/// ''' No - if the grid should exit editing and changes were discarded
		/// ''' Abort - if an error indicating that the changes were not able to be saved correctly occurs
		/// ''' 
		/// '''  
		private DialogResult UpdateDataEntryGrid(string mode, bool preserveChangesOnCancel = false)
		{
			// Stays Cancel if the mode is not "U". In that case pending changes are accepted
			// without a prompt and editing still ends unless preserveChangesOnCancel is true.
			DialogResult DataGridResult = DialogResult.Cancel;
			try
			{
				Cursor = Cursors.WaitCursor;

				if (mode == "U")
				{
					// GetChanges returns null when nothing has changed, so that case goes to the
					// "no edits" prompt.
					using (DataTable adtIsolatesChanges = IsolateDataTable.GetChanges())
					{
						if ((adtIsolatesChanges ?? (object)null) is object && adtIsolatesChanges.Rows.Count > 0)
						{
							DataGridResult = MessageBox.Show(TorroTec.TorroTec_Resources.Resources.DoYouWantToSaveTheChanges, TorroTec.TorroTec_Resources.Resources.EditTable, MessageBoxButtons.YesNoCancel);
							if (DataGridResult == DialogResult.Cancel)
								return DataGridResult;

							// GetChanges is called again here, so the loop reads a new copy of the
							// changes and not the one being disposed.
							foreach (DataRow dr in IsolateDataTable.GetChanges().Rows)
							{
								switch (dr.RowState)
								{
									case DataRowState.Added:
										{
											// No need to handle adding rows, it is not a feature of the data grid
											throw new NotImplementedException(TorroTec.TorroTec_Resources.Resources.AddRowsEditModeNotSupported);
										}

									case DataRowState.Modified:
										{
											// Each row's RowIndexColumnName value is its isolate
											// id. It is used both to write the file and to find
											// the row in the table, so it must be the table's
											// primary key.
											int set_IsolateId = Conversions.ToInteger(dr[DatabaseHelper.RowIndexColumnName]);

											if (DataGridResult == DialogResult.Yes)
											{
												// Writes the edited row back to the data file only
												// when the user chose Yes.
												SetIsolateFields(set_IsolateId, true, true, IsolateDataTable, Globals.s_dataEntryFileInfo);
											}
											else if (!preserveChangesOnCancel)
											{
												// Must reject changes, or else subsequent calls to GetChanges (such as calling
												// 'Continue' after 'Edit grid => make changes => cancel out')
												// will cause the changes to be accepted
												IsolateDataTable.Rows.Find(set_IsolateId).RejectChanges();
											}

											break;
										}

									default:
										{
											// Any row state other than Added or Modified goes to
											// the catch block, which makes the method return
											// Abort.
											throw new NotImplementedException($"{TorroTec.TorroTec_Resources.Resources.HandlerForRowStateNotImplemented} '{dr.RowState}'");
										}
								}
							}
						}
						else
						{
							// OK ends editing with nothing to save; Cancel keeps the grid in edit
							// mode.
							DataGridResult = MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouHaveNotMadeAnyEdits, TorroTec.TorroTec_Resources.Resources.NoChange, MessageBoxButtons.OKCancel);
							if (DataGridResult == DialogResult.Cancel)
								return DataGridResult;
						}
					}
				}

				IsolateDataTable.AcceptChanges();
				// Workaround to revert changes when changes are discarded, not locked in with program continuing, and program
				// may or may not still be editing (prevents mid-edit discard from affecting later edits)
				if (DataGridResult == DialogResult.Yes || preserveChangesOnCancel == false)
				{
					EditTable = false;

					// Edit mode uses cell selection, so the row of the last selected cell is kept
					// before switching back to full-row selection.
					var sel_col_coll = IsolateDisplayGrid.SelectedCells;

					int sel_row_index = -1;
					if (sel_col_coll.Count > 0)
					{
						sel_row_index = sel_col_coll[sel_col_coll.Count - 1].RowIndex;
						sel_col_coll[sel_col_coll.Count - 1].Selected = false;
					}
					else if (IsolateDisplayGrid.RowCount > 0)
					{
						// With no selected cell, the first row is chosen when the grid has any
						// rows.
						sel_row_index = 0;
					}

					IsolateDisplayGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
					IsolateDisplayGrid.ReadOnly = true;

					IsolateDisplayGrid.ClearSelection();
					// Clearing CurrentCell stops the grid from selecting the current row again on
					// top of the chosen one.
					IsolateDisplayGrid.CurrentCell = null;
					if (sel_row_index >= 0)
						IsolateDisplayGrid.Rows[sel_row_index].Selected = true;

					EditTableButton.Text = TorroTec.TorroTec_Resources.Resources.EditTable1;
				}
			}
			catch (Exception ex)
			{
				// Abort is returned and EditTable stays true, so the grid is left in edit mode
				// after an error.
				DataGridResult = DialogResult.Abort;
				bool errorHandled = false;
				modMiscellaneous.SystemErrorHandler(ex, "UpdateDataEntryGrid", ModuleName, false, ref errorHandled, false);
			}
			finally
			{
				Cursor = Cursors.Arrow;
			}

			return DataGridResult;
		}

		/// ''' For selected isolate, reloads that record from the database,

		/// ''' except users can update all remaining fields.  Software does not
		/// ''' update the isolate number in case the user wishes to update a similar
		/// ''' record; and it does not update bacteria code because the antibiotics
		/// ''' present are dependent upon the bacteria code.  If no row is selected,
		/// ''' prompts the user to choose one.

		/// '''  
		private void EditIsolateButton_Click(object s, EventArgs e)
		{
			var xGrid = IsolateDisplayGrid;

			if (EditTable)
			{
				if (UpdateDataEntryGrid("U") == DialogResult.Cancel)
					return;
			}
			// Editing a record needs at least one full selected row; with several rows selected,
			// EditCurrentRecord decides which one is used.
			int numSelected = xGrid.SelectedRows.Count;

			if (numSelected < 1)
			{
				MessageBox.Show(TorroTec.TorroTec_Resources.Resources.PleaseSelectARow);
				xGrid.Visible = true;
			}
			else
			{
				EditTable = false;

				EditCurrentRecord();

				// Cleared after loading, so the loaded values do not count as unsaved changes.
				DataIsModified = false;

				DataEntryFormView();

				xGrid.Visible = false;
				NumberOfRecordsLabel.Visible = false;
			}
		}

		private void EditTableButton_Click(object s, EventArgs e)
		{
			if (EditTable)
			{
				// The result is ignored here: on Cancel, EditTable stays true and the button keeps
				// its save text.
				UpdateDataEntryGrid("U");
			}
			else
			{
				EditTableButton.Text = TorroTec.TorroTec_Resources.Resources.SaveChanges;
				EditTable = true;

				var xGrid = IsolateDisplayGrid;
				xGrid.ReadOnly = false;
				xGrid.SelectionMode = DataGridViewSelectionMode.CellSelect;

				// Skips the first field, then locks hidden fields that are not in
				// s_excludedHiddenFields and every field that is not a text, antibiotic or date
				// field. Only columns that exist in the grid are changed.
				foreach (TorroTec.DataField f in DataEntryFields.Skip(1).Where(f => (f.Category == TorroTec.DataFieldSections.Hidden && s_excludedHiddenFields.Contains(f.dbName) == false) || (f.dbType != TorroTec.FieldTypes.Text && f.dbType != TorroTec.FieldTypes.Antibiotic && f.dbType != TorroTec.FieldTypes.Date_)))
					if (xGrid.Columns.Contains(f.dbName))
						xGrid.Columns[f.dbName].ReadOnly = true;
			}
		}

		private void FindOrReplace(object s, EventArgs e)
		{
			// Without a current cell, the search starts with no column and an empty column name.
			int xCol = -1;
			if (IsolateDisplayGrid.CurrentCell is object)
				xCol = IsolateDisplayGrid.CurrentCell.ColumnIndex;

			string columnName = string.Empty;
			if (xCol >= 0)
				columnName = DatabaseHelper.NullSafeString(IsolateDisplayGrid.Columns[xCol].HeaderText);

			using (var frmSearchRecordset = new frmSearchRecordset())
			{
				DataGridView xDataGridView = IsolateDisplayGrid;
				frmSearchRecordset.LoadSearch(ref xDataGridView, ref xCol, ref columnName);
				// The grid passed by reference is cast back, so LoadSearch must return a
				// DoubleBufferedDataGridView.
				IsolateDisplayGrid = (DoubleBufferedDataGridView)xDataGridView;
				FormHelper.ShowModalChild(this, frmSearchRecordset, false, FormStartPosition.CenterParent);
			}
		}

		private void FormViewPrintButton_Click(object s, EventArgs e)
		{
			try
			{
				Cursor = Cursors.WaitCursor;

				// Using temp table to complete out-of-view fields with other default info
				using (var dbCon = new System.Data.SQLite.SQLiteConnection(TorroTec.SQLite_Database.SQLiteConnectionString_MemoryDB))
				{
					dbCon.Open();
					TorroTec.SQLite_Database.CreateSQLiteTableDef(dbCon, TorroTec.DatabaseHelper.IsolatesTableName, DataEntryFields);
					DataTable targetTb = IsolateDataTable.Clone();
					// An id of -1 with no file info writes the on-screen record, with default
					// values for fields out of view, into the temporary table only.
					SetIsolateFields(-1, false, false, targetTb, null, dbCon);
					using (var cmd = new System.Data.SQLite.SQLiteCommand($"SELECT * FROM [{DatabaseHelper.IsolatesTableName}]", dbCon))
					using (var printRs = cmd.ExecuteReader())
						PrintIsolates(currentIsolates: true, printRs);
				}
			}
			finally
			{
				Cursor = Cursors.Arrow;
			}
		}

		private void DataGridPrintButton_Click(object s, EventArgs e)
		{
			// Pending grid edits are settled before printing, and cancelling the prompt prints
			// nothing.
			if (EditTable)
			{
				if (UpdateDataEntryGrid("U") == DialogResult.Cancel)
					return;
			}

			try
			{
				Cursor = Cursors.WaitCursor;

				// Prints the stored records; no reader is passed, unlike the single-record print.
				PrintIsolates(false, null);
			}
			finally
			{
				Cursor = Cursors.Arrow;
			}
		}
	}
}
