/*
 * Edits and saves isolate records on a data-entry form. When a text box loses focus,
 * DataEntryTextBox_Leave reacts to the field it belongs to. Date fields trigger a date-order
 * warning and an age recompute. A ward fills in its location fields. An organism reloads the drug
 * panel and breakpoints and re-derives raw interpretations for every drug that has a result.
 * SaveData passes the record to SetIsolateFields, which fills a DataRow, including the hidden
 * fields, and writes it to an Access (OleDb), SQLite or dBase file chosen by file name, or to an
 * in-memory SQLite connection when one is given.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace CALNEVIO
{
	partial class DataEntryForm
	{

		/// <summary>
		/// CheckValidTextBoxEntry can change the box, the description and the flag through its ref
		/// arguments. When it sets dateIsValid, the handler returns at once, so none of the
		/// field-specific work or the stored-value update below runs.
		/// </summary>
		private void DataEntryTextBox_Leave(object eventSender, System.EventArgs eventArgs)
		{
			System.Windows.Forms.TextBox onLeaveDataEntryTextBox = (System.Windows.Forms.TextBox)eventSender;

			// Position of the box in _standardTextBoxes, used at the end to choose the description
			// label beside it.
			int currentTextBox = _standardTextBoxes.IndexOf(onLeaveDataEntryTextBox);

			bool dateIsValid = false;
			string organismDescription = string.Empty;

			CheckValidTextBoxEntry(ref onLeaveDataEntryTextBox, ref organismDescription, ref dateIsValid);
			if (dateIsValid)
			{
				return;
			}

			// Puts the caret back at the start of the box.
			onLeaveDataEntryTextBox.SelectionStart = 0;
			// The Tag holds the index into DataEntryFields; Val reads its leading number, so a Tag
			// of "12" gives 12.
			int theTextBoxIndex = (int)(Math.Round(Conversion.Val(onLeaveDataEntryTextBox.Tag)));

			string currentTextBoxText;
			string fieldName = DataEntryFields[theTextBoxIndex].dbName ?? "";
			// Leaving any of the three date fields reruns both the admission check and the age
			// recompute, since each depends on more than one date.
			if ((fieldName == (TorroTec.CommonFields.Origin.DateOfBirth ?? "")) || (fieldName == (TorroTec.CommonFields.Specimen.SpecimenDate ?? "")) || (fieldName == (TorroTec.CommonFields.Location.DateOfAdmission ?? "")))
			{
				// Warns only when both boxes exist, hold parseable non-minimum dates, and the
				// specimen date is earlier. For example, admission 10 March and specimen 8 March
				// shows the warning; it is advisory and does not block entry.
				if (TextBoxFieldNumber.DateOfAdmission >= 0 && TextBoxFieldNumber.SpecimenDate >= 0 && !string.IsNullOrEmpty(_standardTextBoxes[TextBoxFieldNumber.DateOfAdmission].Text) && DateTime.TryParse(_standardTextBoxes[TextBoxFieldNumber.DateOfAdmission].Text, out DateTime admissionDate) && !string.IsNullOrEmpty(_standardTextBoxes[TextBoxFieldNumber.SpecimenDate].Text) && DateTime.TryParse(_standardTextBoxes[TextBoxFieldNumber.SpecimenDate].Text, out DateTime specimenDate) && admissionDate != DateTime.MinValue && specimenDate != DateTime.MinValue && specimenDate < admissionDate)
				{
					System.Windows.Forms.MessageBox.Show(TorroTec.TorroTec_Resources.Resources.SpecimenDatePrecedesAdmissionDate, TorroTec.TorroTec_Resources.Resources.Warning, System.Windows.Forms.MessageBoxButtons.OK);
				}
				// Age is counted from the date of birth to the specimen date, or to today when the
				// specimen box holds no date. The age category is then refreshed from the new age.
				if (TextBoxFieldNumber.SpecimenDate >= 0 && TextBoxFieldNumber.DateOfBirth >= 0 && TextBoxFieldNumber.Age >= 0 && !string.IsNullOrEmpty(_standardTextBoxes[TextBoxFieldNumber.DateOfBirth].Text) && Information.IsDate(_standardTextBoxes[TextBoxFieldNumber.DateOfBirth].Text))
				{
					if (Information.IsDate(_standardTextBoxes[TextBoxFieldNumber.SpecimenDate].Text))
					{
						_standardTextBoxes[TextBoxFieldNumber.Age].Text = modDatabaseTools.CalculateAge(Conversions.ToDate(_standardTextBoxes[TextBoxFieldNumber.DateOfBirth].Text), Conversions.ToDate(_standardTextBoxes[TextBoxFieldNumber.SpecimenDate].Text));
					}
					else
					{
						_standardTextBoxes[TextBoxFieldNumber.Age].Text = modDatabaseTools.CalculateAge(Conversions.ToDate(_standardTextBoxes[TextBoxFieldNumber.DateOfBirth].Text), DateTime.Now.Date, false);
					}
					UpdateAgeCategory();
				}
			}

			else if (fieldName == (TorroTec.CommonFields.Origin.Age ?? ""))
			{

				// A hand-typed age updates the age category only for human origin.
				if (OriginType == "HUMAN")
				{
					UpdateAgeCategory();
				}
			}

			else if (fieldName == (TorroTec.CommonFields.Specimen.SpecimenType ?? ""))
			{

				// A specimen type change can move the drug panel between its urine and non-urine
				// forms; see TextBoxValueChanged.
				TextBoxValueChanged(ref theTextBoxIndex);
			}

			else if (fieldName == (TorroTec.CommonFields.Location.Ward ?? ""))
			{

				// Each location box is filled only if that field exists on this form; an index of
				// -1 means it is absent.
				if (TextBoxFieldNumber.Institution >= 0)
				{
					_standardTextBoxes[TextBoxFieldNumber.Institution].Text = DataEntryInstitution;
				}
				if (TextBoxFieldNumber.Department >= 0)
				{
					_standardTextBoxes[TextBoxFieldNumber.Department].Text = DataEntryDepartment;
				}
				if (TextBoxFieldNumber.LocationType >= 0)
				{
					_standardTextBoxes[TextBoxFieldNumber.LocationType].Text = DataEntryLocationType;
				}
			}

			else if (fieldName == (TorroTec.CommonFields.Microbiology.Organism ?? ""))
			{

				// The organism type is looked up first so that GetPanel receives _dataEntryOrg
				// with its refreshed type. Ref arguments go through locals that are written back
				// afterwards.
				int testTypeValue = _dataEntryOrg.TypeValue;
				string testTypeString = _dataEntryOrg.TypeString;
				TorroTec.CodeLookup.GetOrganismType(ref testTypeValue, ref testTypeString);
				_dataEntryOrg.TypeValue = testTypeValue;
				_dataEntryOrg.TypeString = testTypeString;

				int panelNumber = CurrentPanelNumber;
				string specimenCodeNumber = DataEntrySpecimenCodeNumber;
				modDatabaseTools.GetPanel(ref panelNumber, ref _dataEntryOrg, ref specimenCodeNumber);
				CurrentPanelNumber = panelNumber;
				DataEntrySpecimenCodeNumber = specimenCodeNumber;

				// Replaces any description set by CheckValidTextBoxEntry; it is shown in the label
				// at the end of the handler.
				organismDescription = TorroTec.DynamicTranslator.Organism(_dataEntryOrg.Name);

				// Drug panels are reset before the current drug list is rebuilt. The stock
				// breakpoints returned here are handed to ExceptionLoop, which also fills the
				// additional breakpoints.
				ResetDrugPanelsSelective();
				CurrentDrug[] tempRefParam9 = DataEntryCurrentDrugs;
				System.Collections.Generic.List<AMR_Engine.Breakpoint> abxStockBreakpoints = modDatabaseTools.ResetCurrentDrugs(_dataEntryOrg, DataEntryDrugs, ref tempRefParam9, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig);
				DataEntryCurrentDrugs = tempRefParam9;
				CurrentDrug[] tempRefParam10 = DataEntryCurrentDrugs;
				CurrentDrug[] tempRefParam11 = DataEntryAdditionalBreakpoints;
				modDatabaseTools.ExceptionLoop(_dataEntryOrg, DataEntryDrugs, ref tempRefParam10, DataEntrySpeciesBreakpoints, ref tempRefParam11, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig, abxStockBreakpoints);
				DataEntryCurrentDrugs = tempRefParam10;
				DataEntryAdditionalBreakpoints = tempRefParam11;

				// An InStr result of 1 means the type text starts with "Salmonella"; the Binary
				// compare makes the match case-sensitive.
				if (Strings.InStr(_dataEntryOrg.TypeString, "Salmonella", Microsoft.VisualBasic.CompareMethod.Binary) == 1)
				{
					//consolidate serotypes if data entered by hand
					string organism = _dataEntryOrg.TypeString;
					CheckSalmonella(ref organism);
					_dataEntryOrg.TypeString = organism;

				}

				//set 'other antibiotics' panel to current org
				Globals.s_currentProfileNumber = CurrentPanelNumber;
				// Maps the panel number to a profile. Values below 1 become 1, 8 becomes 7 and 6
				// becomes 1. For example, panel 6 gives profile 1 and panel 8 gives profile 7.
				if (Globals.s_currentProfileNumber < 1)
				{
					Globals.s_currentProfileNumber = 1;
				}
				if (Globals.s_currentProfileNumber == 8)
				{
					Globals.s_currentProfileNumber = 7;
				}
				if (Globals.s_currentProfileNumber == 6)
				{
					Globals.s_currentProfileNumber = 1;
				}
				// The panel is selected only when the combo box has an item at that index.
				if (AntibioticPanelsComboBox.Items.Count > CurrentPanelNumber)
				{
					AntibioticPanelsComboBox.SelectedIndex = CurrentPanelNumber;
				}
				// The drug arrays are used from index 1; element 0 is skipped.
				int loopTo = Information.UBound(DataEntryCurrentDrugs, 1);
				for (int i = 1; i <= loopTo; i++)
				{
					ref CurrentDrug resultBp = ref DataEntryCurrentDrugs[i];

					// Only drugs with a nonzero result are reinterpreted; the others keep their
					// current interpretation.
					if (resultBp.TestResultValue != 0f)
					{
						// For origin "h", the main breakpoint is used only if its type is Human.
						// Extra Human breakpoints for this drug are then appended with commas, so
						// a main result A and one extra result B give "A,B".
						if (DataEntryOrigin == "h")
						{
							if (resultBp.BreakpointType.Equals("Human", System.StringComparison.InvariantCultureIgnoreCase))
							{
								resultBp.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref resultBp.TestResultValue, ref resultBp.TestResultString, DataEntryDrugs[i].TestMethod, ref resultBp.LowBreakPoint, ref resultBp.HighBreakPoint, resultBp.BreakpointType, !string.IsNullOrEmpty(resultBp.SDD_Range));

							}
							// If the main breakpoint was not Human, its old raw interpretation is
							// kept and the extras are appended to it.
							int loopTo1 = Information.UBound(DataEntryAdditionalBreakpoints, 1);
							for (int j = 1; j <= loopTo1; j++)
							{
								if ((DataEntryAdditionalBreakpoints[j].BreakpointType.Equals("Human", System.StringComparison.InvariantCultureIgnoreCase) && DataEntryAdditionalBreakpoints[j].DrugNumber == i))
								{
									DataEntryCurrentDrugs[i].TestInterpretationRaw = string.Concat(DataEntryCurrentDrugs[i].TestInterpretationRaw, ",", modAnalysisRoutines.GetRawInterpretation(ref resultBp.TestResultValue, ref resultBp.TestResultString, DataEntryDrugs[i].TestMethod, ref DataEntryAdditionalBreakpoints[j].LowBreakPoint, ref DataEntryAdditionalBreakpoints[j].HighBreakPoint, resultBp.BreakpointType, !string.IsNullOrEmpty(DataEntryAdditionalBreakpoints[j].SDD_Range)));
								}
							}
						}
						else
						{
							// For other origins, the main breakpoint is always applied, and every
							// additional breakpoint whose DrugNumber matches this drug adds a
							// comma-separated result.
							resultBp.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref resultBp.TestResultValue, ref resultBp.TestResultString, DataEntryDrugs[i].TestMethod, ref resultBp.LowBreakPoint, ref resultBp.HighBreakPoint, resultBp.BreakpointType, !string.IsNullOrEmpty(resultBp.SDD_Range));
							int loopTo2 = Information.UBound(DataEntryAdditionalBreakpoints, 1);
							for (int j = 1; j <= loopTo2; j++)
							{
								if (DataEntryAdditionalBreakpoints[j].DrugNumber == i)
								{
									DataEntryCurrentDrugs[i].TestInterpretationRaw = string.Concat(DataEntryCurrentDrugs[i].TestInterpretationRaw, ",", modAnalysisRoutines.GetRawInterpretation(ref resultBp.TestResultValue, ref resultBp.TestResultString, DataEntryDrugs[i].TestMethod, ref DataEntryAdditionalBreakpoints[j].LowBreakPoint, ref DataEntryAdditionalBreakpoints[j].HighBreakPoint, resultBp.BreakpointType, !string.IsNullOrEmpty(DataEntryAdditionalBreakpoints[j].SDD_Range)));
								}
							}
						}
					}
				}
				// With BacTrack in use, RIS values for the organism code are looked up against the
				// refreshed drug list, then its comments are loaded.
				if (UsingBacTrack)
				{
					modAnalysisRoutines.BacTrackRoutines.DictRisLookup(_dataEntryOrg.Code, DataEntryCurrentDrugs);
					GetBacTrackComments();
				}
			}

			// Runs for every field that gets past the early return. The label shows the
			// description, and the box text is stored, normalised for dates, and written back to
			// the box.
			_codeDescriptionLabels[currentTextBox].Text = organismDescription;
			currentTextBoxText = onLeaveDataEntryTextBox.Text;
			UpdateTextBoxCurrentValue(ref theTextBoxIndex, ref currentTextBoxText);
			onLeaveDataEntryTextBox.Text = currentTextBoxText;

			// With expert rules on, antibiotic colours and interpretations are re-evaluated,
			// starting the pass with a drug index of 0.
			if (Globals.s_ifUseExpertRulesDataEntry)
			{
				int hotDrugIndex = 0;

				AdjustAntibioticBackgroundAndInterpretation(ref hotDrugIndex);
			}
		}

		/// <summary>
		/// Acts only when the field is the specimen type; for any other field it does nothing.
		/// </summary>
		private void TextBoxValueChanged(ref int theTextBoxIndex)
		{
			// IsUrine takes the specimen code by ref, so the possibly changed code is written back
			// to the form.
			bool isUrine()
			{
				string specimenCode = DataEntrySpecimenCodeNumber;
				bool result = modDatabaseTools.IsUrine(ref specimenCode);
				DataEntrySpecimenCodeNumber = specimenCode;
				return result;
			}

			int tag;
			string[] diameterAbbreviations = new string[3];
			int i;
			bool diagFieldExists;

			if ((DataEntryFields[theTextBoxIndex].dbName ?? "") == (TorroTec.CommonFields.Specimen.SpecimenType ?? ""))
			{
				// For country code ARG, specimen code "99" clears the panel to 0. Any other code
				// looks up the organism type and the panel the same way the organism branch does.
				if (Globals.Laboratory.CountryCode == "ARG")
				{
					var specimenNumber = DataEntrySpecimenCodeNumber ?? "";
					if (specimenNumber == "99")
					{
						CurrentPanelNumber = 0;
					}
					else
					{
						int testTypeValue = _dataEntryOrg.TypeValue;
						string testTypeString = _dataEntryOrg.TypeString;
						TorroTec.CodeLookup.GetOrganismType(ref testTypeValue, ref testTypeString);
						_dataEntryOrg.TypeValue = testTypeValue;
						_dataEntryOrg.TypeString = testTypeString;
						int panelNumber = CurrentPanelNumber;
						string specimenCodeNumber = DataEntrySpecimenCodeNumber;
						modDatabaseTools.GetPanel(ref panelNumber, ref _dataEntryOrg, ref specimenCodeNumber);
						CurrentPanelNumber = panelNumber;
						DataEntrySpecimenCodeNumber = specimenCodeNumber;
					}

					var specimenCode = DataEntrySpecimenCodeNumber ?? "";
					// Six specimen codes write a fixed abbreviation into the X_DIAG field. Codes
					// 132, 130, 10 and 131 give "IU", 41 gives "DIA" and 2 gives "FA".
					if ((specimenCode == 2.ToString() ) || (specimenCode == 41.ToString() ) || (specimenCode == 132.ToString() ) || (specimenCode == 130.ToString() ) || (specimenCode == 10.ToString() ) || (specimenCode == 131.ToString() ))
					{
						if ((specimenCode == 132.ToString() ) || (specimenCode == 130.ToString() ) || (specimenCode == 10.ToString() ) || (specimenCode == 131.ToString() ))
						{
							diameterAbbreviations[0] = "IU";
						}
						else if (specimenCode == 41.ToString() )
						{
							diameterAbbreviations[0] = "DIA";
						}
						else if (specimenCode == 2.ToString() )
						{
							diameterAbbreviations[0] = "FA";
						}

						i = 0;
						diagFieldExists = false;
						// Counts boxes until it reaches the one whose field is X_DIAG. That count
						// minus one then indexes _standardTextBoxes, so the two lists are taken to
						// share the same order.
						foreach (System.Windows.Forms.TextBox currentTextBox in DataEntryFieldList)
						{
							tag = (int)(Math.Round(Conversion.Val(currentTextBox.Tag)));
							i++;
							bool localIsDiagField()
							{
								bool result = (DataEntryFields[tag].dbName ?? "") == "X_DIAG";
								return result;
							}

							if (localIsDiagField())
							{
								diagFieldExists = true;
								break;
							}
						}
						if (diagFieldExists)
						{
							_standardTextBoxes[i - 1].Text = diameterAbbreviations[0];
						}
					}
					bool resetPanel = false;
					// Antibiotic boxes are laid out again for the panel chosen above.
					PlaceAbxTextBoxes(ref resetPanel, false);
				}

				// Panels 1/6 and 7/8 are the non-urine and urine pairs. For example, panel 1 with
				// a urine specimen becomes 6, and panel 8 with a non-urine specimen becomes 7.
				// Other panels are left as they are.
				switch (CurrentPanelNumber)
				{
					case 1:
					case 6:
						if (isUrine())
						{
							CurrentPanelNumber = 6;
						}
						else
						{
							CurrentPanelNumber = 1;
						}
						bool resetPanel = false;
						PlaceAbxTextBoxes(ref resetPanel, false);
						break;
					case 7:
					case 8:
						if (isUrine())
						{
							CurrentPanelNumber = 8;
						}
						else
						{
							CurrentPanelNumber = 7;
						}
						resetPanel = false;
						PlaceAbxTextBoxes(ref resetPanel, false);
						break;
				}
				// Keeps the profile off 8, matching the mapping used when an organism is entered.
				if (Globals.s_currentProfileNumber == 8)
				{
					Globals.s_currentProfileNumber = 7;
				}
			}



		}

		/// <summary>
		/// Text fields store the text as given. Date fields store both the normalised date string
		/// and the DateTime when the text parses, and otherwise an empty string and
		/// DateTime.MinValue. Other field types are not recorded here.
		/// </summary>
		private void UpdateTextBoxCurrentValue(ref int theFieldNumber, ref string theTextBoxText)
		{
			string fieldDataType = DataEntryFields[theFieldNumber].dbType ?? "";
			if (fieldDataType == (TorroTec.FieldTypes.Text ?? ""))
			{
				DataEntryFieldsOtherInfo[theFieldNumber].CurrentText = theTextBoxText;
			}
			else if (fieldDataType == (TorroTec.FieldTypes.Date_ ?? ""))
			{
				if (Information.IsDate(theTextBoxText))
				{
					DataEntryFieldsOtherInfo[theFieldNumber].CurrentText = Conversions.ToString(Conversions.ToDate(theTextBoxText));
					DataEntryFieldsOtherInfo[theFieldNumber].CurrentDate = Conversions.ToDate(theTextBoxText);
				}
				else
				{
					DataEntryFieldsOtherInfo[theFieldNumber].CurrentText = string.Empty;
					DataEntryFieldsOtherInfo[theFieldNumber].CurrentDate = DateTime.MinValue;
				}
			}
		}

		private void SearchValueTextBox_TextChanged(object eventSender, System.EventArgs eventArgs)
		{
			// A value of 0 or less means no field is current, so nothing is searched.
			if (CurrentDataEntryField > 0)
			{
				ref TorroTec.DataField thisField = ref DataEntryFields[CurrentDataEntryField];
				if ((thisField.dbName ?? "") == (TorroTec.CommonFields.Microbiology.Organism ?? ""))
				{
					// The list length is forced by field type: Extended for organism, Standard for
					// specimen type and All for animal species. It is set only when different, to
					// avoid extra change events.
					if (Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(ListLengthBox.SelectedItem, "Extended", false)))
					{
						ListLengthBox.SelectedItem = "Extended";
					}
				}
				else if ((thisField.dbName ?? "") == (TorroTec.CommonFields.Specimen.SpecimenType ?? ""))
				{
					if (Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(ListLengthBox.SelectedItem, "Standard", false)))
					{
						ListLengthBox.SelectedItem = "Standard";
					}
				}
				else if ((thisField.dbName ?? "") == (TorroTec.VetFields.AnimalSpecies ?? ""))
				{
					if (Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(ListLengthBox.SelectedItem, TorroTec.TorroTec_Resources.Resources.All, false)))
					{
						ListLengthBox.SelectedItem = TorroTec.TorroTec_Resources.Resources.All;
					}
				}
				// Code-list selection is blocked and the grid hidden while SearchValueList
				// repopulates it, so selection handlers ignore the interim changes; both are
				// restored afterwards.
				BlockCodeListSelection = true;
				CodeDataGridView.Visible = false;
				string previousSearchText = PreviousSearchText;
				modDatabaseTools.SearchValueList(ref previousSearchText, ref SearchValueTextBox, ref CodeValueListBox, ref CodeDataGridView);
				PreviousSearchText = previousSearchText;
				CodeDataGridView.Visible = true;
				BlockCodeListSelection = false;
			}

		}

		/// <summary>
		/// When editing, the primary key is read from the row-index cell of the first selected grid
		/// row; otherwise -1 marks a new record. The form is then reinitialised and the modified
		/// flag cleared. The shown code returns true on every path that does not throw.
		/// </summary>
		private bool SaveData(DataEntryInitMode InitMode)
		{
			if (EditingIsolate)
			{
				int selectedPrimaryKey = Conversions.ToInteger(IsolateDisplayGrid.SelectedRows[0].Cells[TorroTec.DatabaseHelper.RowIndexColumnName].Value);
				SetIsolateFields(selectedPrimaryKey, true, false, IsolateDataTable, Globals.s_dataEntryFileInfo);
			}
			else
			{
				SetIsolateFields(-1, false, false, IsolateDataTable, Globals.s_dataEntryFileInfo);
			}

			InitializeRecord(InitMode);

			bool result = true;
			DataIsModified = false;

			return result;
		}

		/// <summary>
		/// Update with a key of 0 or more finds the existing row, which needs a primary key on the
		/// table. Insert creates a detached new row. Update with a negative key throws
		/// ArgumentException.
		/// </summary>
		private void SetIsolateFields(int rowPrimaryKey, bool update, bool tableEditMode, System.Data.DataTable isolateDataTable, TorroTec.FileNameInfo fileToUpdate, System.Data.SQLite.SQLiteConnection memoryConnection = null)
		{

			System.Data.DataRow dataRow;
			if (update && rowPrimaryKey >= 0)
			{
				dataRow = isolateDataTable.Rows.Find(rowPrimaryKey);
			}
			else if (!update)
			{
				dataRow = isolateDataTable.NewRow();
			}
			else
			{
				throw new System.ArgumentException(string.Format("Invalid arguments: {0},{1}", rowPrimaryKey, update));
			}
			// In table edit mode the row is written as it stands, without taking values from the
			// form.
			if (!tableEditMode)
			{
				CopyFormDataToTable(dataRow);

				int fieldNumber;
				string fieldName;
				string fieldDataType;
				// Table columns are 0-based while DataEntryFields is 1-based, hence fieldNumber +
				// 1. DataEntryHiddenFieldValue is indexed by the 0-based column number.
				for (fieldNumber = 0; fieldNumber <= (isolateDataTable.Columns.Count - 1); fieldNumber++)
				{
					// Only fields in the Hidden section are filled here, after CopyFormDataToTable
					// has run.
					if (DataEntryFields[fieldNumber + 1].Category == (TorroTec.DataFieldSections.Hidden ?? ""))
					{
						fieldName = DataEntryFields[fieldNumber + 1].dbName ?? "";
						switch (fieldName)
						{

							case "X_BLEE":
								dataRow["X_BLEE"] = DataEntryElretiaEsbl;
								break;

							default:

								if (fieldName == (TorroTec.CommonFields.Hidden.Country_A ?? ""))
								{
									dataRow[TorroTec.CommonFields.Hidden.Country_A] = DataEntryCountryCode;
								}
								else if (fieldName == (TorroTec.CommonFields.Hidden.Laboratory ?? ""))
								{
									dataRow[TorroTec.CommonFields.Hidden.Laboratory] = DataEntryLaboratoryCode;
								}
								else if (fieldName == (TorroTec.CommonFields.Hidden.DateOfDataEntry ?? ""))
								{
									// The date of entry is stored as today's date without a time.
									dataRow[TorroTec.CommonFields.Hidden.DateOfDataEntry] = DateTime.Now.Date;
								}
								else if (fieldName == (TorroTec.CommonFields.Hidden.SpecimenTypeNumeric ?? ""))
								{
									if (!tableEditMode)
									{
										dataRow[TorroTec.CommonFields.Hidden.SpecimenTypeNumeric] = DataEntrySpecimenCodeNumber;
									}
								}
								else if (fieldName == (TorroTec.CommonFields.Hidden.OrganismType ?? ""))
								{
									// Reads the organism code already copied into the row, so it
									// relies on CopyFormDataToTable having run first. The type is
									// left empty when no organism in s_allOrganismsTable matches.
									var _org = new TorroTec.Organism();
									_org.Initialize();
									_org.Code = TorroTec.DatabaseHelper.NullSafeString(dataRow[TorroTec.CommonFields.Microbiology.Organism]);
									if (TorroTec.CodeLookup.MatchOrganism(ref _org, Globals.s_allOrganismsTable))
									{
										dataRow[TorroTec.CommonFields.Hidden.OrganismType] = _org.TypeString;
									}
									else
									{
										dataRow[TorroTec.CommonFields.Hidden.OrganismType] = string.Empty;
									}
								}
								else if (fieldName == (TorroTec.CommonFields.Hidden.Origin ?? ""))
								{
									dataRow[TorroTec.CommonFields.Hidden.Origin] = DataEntryOrigin;
								}

								else
								{
									// The row-index column is never set from hidden values; the
									// storage code below assigns it.
									if (fieldName != (TorroTec.DatabaseHelper.RowIndexColumnName ?? ""))
									{
										fieldDataType = DataEntryFields[fieldNumber + 1].dbType ?? "";
										if (fieldDataType == (TorroTec.FieldTypes.Text ?? "") || fieldDataType == (TorroTec.FieldTypes.Antibiotic ?? ""))
										{
											//Enforce string maximum lengths
											if (DataEntryHiddenFieldValue[fieldNumber] == null)
											{
												dataRow[DataEntryFields[fieldNumber + 1].dbName] = System.DBNull.Value;
											}
											else
											{
												string newFieldValue = DataEntryHiddenFieldValue[fieldNumber].ToString();
												int fieldLength = DataEntryFields[fieldNumber + 1].dbLength;
												if (newFieldValue.Length > fieldLength)
												{
													newFieldValue = newFieldValue.Substring(0, fieldLength);
												}
												dataRow[DataEntryFields[fieldNumber + 1].dbName] = newFieldValue;
											}
										}
										else if (fieldDataType == (TorroTec.FieldTypes.Date_ ?? ""))
										{
											// A date is stored only when it is present, parses,
											// and is not DateTime.MinValue; otherwise the column
											// gets DBNull.
											if (DataEntryHiddenFieldValue[fieldNumber] != null && Information.IsDate(DataEntryHiddenFieldValue[fieldNumber]) && Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(DataEntryHiddenFieldValue[fieldNumber], System.DateTime.MinValue, false)))
											{
												dataRow[DataEntryFields[fieldNumber + 1].dbName] = DataEntryHiddenFieldValue[fieldNumber];
											}
											else
											{
												dataRow[DataEntryFields[fieldNumber + 1].dbName] = System.DBNull.Value;
											}
										}
										else
										{
											// Other types are stored unchanged.
											dataRow[DataEntryFields[fieldNumber + 1].dbName] = DataEntryHiddenFieldValue[fieldNumber];
										}
									}
								}
								break;
						}
					}
				}
			}

			// Without a memory connection, the file type is chosen from the file name: Access,
			// then SQLite, otherwise dBase.
			if ((memoryConnection == null))
			{																		 //serialize straight to file

				if (TorroTec.String_Ext.IsAccess(fileToUpdate.FileName))	//access
				{
					if (!update)
					{

						// A new row gets -1 as a placeholder key before it is added to the table;
						// the real key is read back after the insert.
						dataRow[TorroTec.DatabaseHelper.RowIndexColumnName] = -1; // workaround, otherwise dataAdapter.Update sometimes throws errors
						isolateDataTable.Rows.Add(dataRow);

					}

					using (var connection = new System.Data.OleDb.OleDbConnection(TorroTec.DatabaseHelper.GetConnectionString(fileToUpdate.FullPath)))
					{
						connection.Open();

						if (update)
						{
							// Updates go through batched UPDATE statements instead of the adapter;
							// see MultiStageUpdate.
							MultiStageUpdate(connection, rowPrimaryKey, dataRow);
						}
						else
						{
							using (var dataAdapter = new System.Data.OleDb.OleDbDataAdapter(string.Format("SELECT * FROM [{0}]", TorroTec.DatabaseHelper.IsolatesTableName), connection))
							{
								using (var commandBuilder = new System.Data.OleDb.OleDbCommandBuilder(dataAdapter))
								{
									dataAdapter.InsertCommand = commandBuilder.GetInsertCommand();
									// The adapter inserts every Added row in the table. The new
									// row then receives the database-assigned ID, and
									// AcceptChanges marks it unchanged so a later Update does not
									// resend it.
									dataAdapter.Update(isolateDataTable);
									dataRow[TorroTec.DatabaseHelper.RowIndexColumnName] = TorroTec.DatabaseHelper.GetLastInsertID(connection);
									dataRow.AcceptChanges();
								}
							}
						}
					}
				}
				else if (TorroTec.String_Ext.IsSQLite(fileToUpdate.FileName)) //sqlite
				{
					if (!update)
					{

						dataRow[TorroTec.DatabaseHelper.RowIndexColumnName] = -1; // workaround, otherwise dataAdapter.Update sometimes throws errors
						isolateDataTable.Rows.Add(dataRow);

					}

					using (var connection = new System.Data.SQLite.SQLiteConnection(TorroTec.SQLite_Database.GetSQLiteConnectionString(fileToUpdate.FullPath)))
					{
						connection.Open();

						// The same helper is used for the in-memory connection path.
						UpdateSQLiteTable(connection, isolateDataTable, update, dataRow);
					}
				}
				else  //dBase
				{

					// Column values are gathered by name for the dBase writer.
					var recordValues = new System.Collections.Generic.Dictionary<string, object>();				  //easier to build hash table here

					if (!update)
					{

						//get next oid
						if (isolateDataTable.Rows.Count > 0)
						{
							System.Data.DataRow lastRow = isolateDataTable.Rows[isolateDataTable.Rows.Count - 1];
							dataRow[TorroTec.DatabaseHelper.RowIndexColumnName] = Operators.AddObject(lastRow[TorroTec.DatabaseHelper.RowIndexColumnName], 1);
						}
						else
						{
							dataRow[TorroTec.DatabaseHelper.RowIndexColumnName] = 0;
						}

						isolateDataTable.Rows.Add(dataRow);
						dataRow.AcceptChanges();

					}

					foreach (System.Data.DataColumn dataColumn in isolateDataTable.Columns)
					{
						recordValues.Add(dataColumn.ColumnName, dataRow[dataColumn]);
					}

					int bytesInHeader = 0;
					ushort bytesPerRecord = 0;
					// The field schema is read from the file's own header and converted for the
					// writer.
					var schema = TorroTec.DataManipulation.ManipulationLibrary.ConvertDataFieldRepresentation(TorroTec.dBASE_Library.GetSchema(fileToUpdate.FullPath, ref bytesInHeader, ref bytesPerRecord));

					if (update)
					{
						//update record/file  
						int primaryKey = System.Convert.ToInt32(dataRow[TorroTec.DatabaseHelper.RowIndexColumnName]);
						// The record's offset is found by primary key using the country's OEM
						// encoding; -1 means no match, and then nothing is written.
						int findTargetRow = TorroTec.dBASE_Library.FindTargetRowOffset(fileToUpdate.FullPath, primaryKey, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode));
						if (findTargetRow != -1)
						{
							using (var writer = new TorroTec.dBASE_Library.Writer(fileToUpdate.FullPath, schema, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
							{
								writer.EditRecord(findTargetRow, recordValues);
							}
						}
					}
					else
					{
						//update record/file    
						using (var writer = new TorroTec.dBASE_Library.Writer(fileToUpdate.FullPath, schema, CALNEVIO_Main.WindowsSystemDefaultOemEncoding(Globals.Laboratory.CountryCode)))
						{
							writer.UpdateOrAppendRecord(true, recordValues);
						}
					}
				}
			}
			else
			{
				//serialize to memory and copy from in-memory sqlite db to file later

				if (!update)
				{
					dataRow[TorroTec.DatabaseHelper.RowIndexColumnName] = -1; // workaround, otherwise dataAdapter.Update sometimes throws errors
					isolateDataTable.Rows.Add(dataRow);
				}

				// The row goes only to the in-memory SQLite database here; copying it to the file
				// is done elsewhere.
				UpdateSQLiteTable(memoryConnection, isolateDataTable, update, dataRow);

			}

		}

		/// <summary>
		/// Builds an UPDATE or INSERT command from the isolates SELECT, then applies the table's
		/// pending changes. For an insert, the new rowid is read back into the row, and
		/// AcceptChanges keeps the key assignment from counting as a new edit.
		/// </summary>
		private void UpdateSQLiteTable(System.Data.SQLite.SQLiteConnection connection, System.Data.DataTable isolateDataTable, bool update, System.Data.DataRow thisRow)
		{
			using (var dataAdapter = new System.Data.SQLite.SQLiteDataAdapter(string.Format("SELECT * FROM [{0}]", TorroTec.DatabaseHelper.IsolatesTableName), connection))
			{
				using (var commandBuilder = new System.Data.SQLite.SQLiteCommandBuilder(dataAdapter))
				{
					if (update)
					{
						dataAdapter.AcceptChangesDuringUpdate = true; //hack - store update command before AcceptChanges cleared isolateDataRow RowState
						dataAdapter.UpdateCommand = commandBuilder.GetUpdateCommand();
					}
					else
					{
						dataAdapter.InsertCommand = commandBuilder.GetInsertCommand();
					}

					dataAdapter.Update(isolateDataTable);
					if (!update)
					{
						//since SQLiteDataAdapter.InsertCommand doesn't have RETURNING clause or other reliable ways to get rowid other than SELECT last_insert_rowid(), let's do it here
						thisRow[TorroTec.DatabaseHelper.RowIndexColumnName] = TorroTec.SQLite_Database.GetLastInsertID(connection);
						thisRow.AcceptChanges();

					}
				}
			}
		}

		/// <summary>
		/// Splits the SET list into batches of up to 125 columns, skipping the row-index column,
		/// because of the per-statement parameter limit. For example, 300 columns including the
		/// index give batches of 125, 125 and 49. OleDb parameters are positional, so the key
		/// parameter is added after each batch's values to match the final "?".
		/// </summary>
		private void MultiStageUpdate(System.Data.OleDb.OleDbConnection connection, int rowPrimaryKey, System.Data.DataRow thisRow)
		{

			using (var dataAdapter = new System.Data.OleDb.OleDbCommand() { Connection = connection })
			{

				System.Collections.Generic.List<string> statements = new System.Collections.Generic.List<string>();

				for (int i = 0; i < IsolateDataTable.Columns.Count; i++)
				{

					string columnName = IsolateDataTable.Columns[i].ColumnName;
					if (columnName != TorroTec.DatabaseHelper.RowIndexColumnName)
					{
						statements.Add(string.Format("[{0}] = ?", columnName));
						dataAdapter.Parameters.AddWithValue("?", thisRow[i]);
					}

					if ((statements.Count) == 125 || i == (IsolateDataTable.Columns.Count - 1))
					{

						// LIMITATION: MS Access has a limit of about 255 parameters/columns per command object (update statement)

						string dataAccessType = null;
						// For dBase files the table name is the file name without its extension;
						// otherwise it is the isolates table.
						if (TorroTec.String_Ext.Is_dBASE(Globals.s_dataEntryFileInfo.FileName))
						{
							dataAccessType = System.IO.Path.GetFileNameWithoutExtension(Globals.s_dataEntryFileInfo.FileName);
						}
						else
						{
							dataAccessType = TorroTec.DatabaseHelper.IsolatesTableName;
						}

						dataAdapter.CommandText = string.Format("UPDATE [{0}] SET {1} WHERE [{2}] = ?", dataAccessType, string.Join(", ", statements), TorroTec.DatabaseHelper.RowIndexColumnName);
						dataAdapter.Parameters.AddWithValue("?", rowPrimaryKey);
						dataAdapter.ExecuteNonQuery();
						dataAdapter.Parameters.Clear();
						statements.Clear();
					}

				}
			}

			// Marks the row unchanged once every batch has run, so a later adapter Update does not
			// write it again.
			thisRow.AcceptChanges();

		}

	}
}
