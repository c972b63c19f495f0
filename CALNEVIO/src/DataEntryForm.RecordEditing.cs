/*
 * Loads one isolate record from the grid into the data-entry form, lays out its antibiotic result
 * boxes, checks grid edits, and writes form values back to the database. EditCurrentRecord reads
 * the selected grid row into hidden-field state and the visible text boxes. It then resolves the
 * organism and panel, rebuilds the current drug list, applies expert-rule exceptions, places the
 * boxes through PlaceAbxTextBoxes and AddCurrentAbxTextBox, and interprets each result against its
 * breakpoints. CopyFormDataToTable moves text box contents into a DataRow, and MultiStageUpdate
 * saves that row in batches of UPDATE statements. The grid handlers share the static flag
 * s_blockCellCheck, so cell writes made during validation do not set off validation again.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO;
using AMRIE.Library;
using TorroTec;

namespace CALNEVIO
{
	internal partial class DataEntryForm : FormTemplate
	{
		/// <summary>
		/// Writes every column of thisRow except the row index column to the database row whose
		/// index column equals rowPrimaryKey. Values are read from thisRow by position, so it must
		/// have the same column layout as IsolateDataTable. The connection must already be open.
		/// Example: 300 columns, one of them the index, give 299 assignments, sent as UPDATE
		/// statements of 125, 125 and 49.
		/// </summary>
		private void MultiStageUpdate(System.Data.OleDb.OleDbConnection connection, int rowPrimaryKey, DataRow thisRow)
		{
			var updCommand = new System.Data.OleDb.OleDbCommand();
			updCommand.Connection = connection;
			// The one command object is reused for every batch and disposed after the last.
			using (updCommand)
			{
				List<string> setList = new List<string>();
				for (int columnNumber = 0; columnNumber < IsolateDataTable.Columns.Count; columnNumber++)
				{
					string columnName = IsolateDataTable.Columns[columnNumber].ColumnName;
					if (columnName != DatabaseHelper.RowIndexColumnName)
					{
						setList.Add(string.Format("[{0}] = ?", columnName));
						// OLE DB parameters bind to "?" by position, so the SET values are added
						// in column order and the key parameter must come after them.
						updCommand.Parameters.AddWithValue("?", thisRow[columnNumber]);
					}

					// A batch is sent when it reaches 125 assignments or when the last column has
					// been read, so the final partial batch is never lost.
					if (setList.Count == 125 || columnNumber == IsolateDataTable.Columns.Count - 1)
					{
						string tableName;
						// A dBASE file stores the isolates as a table named after the file,
						// without its extension; other formats use the fixed isolates table name.
						if (Globals.s_dataEntryFileInfo.FileName.Is_dBASE())
						{
							tableName = Path.GetFileNameWithoutExtension(Globals.s_dataEntryFileInfo.FileName);
						}
						else
						{
							tableName = DatabaseHelper.IsolatesTableName;
						}

						updCommand.CommandText = string.Format("UPDATE [{0}] SET {1} WHERE [{2}] = ?",
															   tableName,
															   string.Join(", ", setList),
															   DatabaseHelper.RowIndexColumnName);

						updCommand.Parameters.AddWithValue("?", rowPrimaryKey);
						updCommand.ExecuteNonQuery();
						// Clearing both lists here lets the next batch start its positional
						// parameters from the first placeholder again.
						updCommand.Parameters.Clear();
						setList.Clear();
					}
				}
			}

			// This runs only after every batch succeeds. If ExecuteNonQuery throws, the row keeps
			// its pending changes.
			thisRow.AcceptChanges();
		}
		/// <summary>
		/// Copies the form's text boxes into thisRow by field number. A negative Tag marks a box
		/// with no database column. Text and antibiotic values are trimmed and cut to the column
		/// length, and dates are parsed. Fields of any other type are left as they are in the row.
		/// </summary>
		private void CopyFormDataToTable(DataRow thisRow)
		{
			foreach (TextBox dataTextBox in DataEntryFieldList)
			{
				int fieldNum = (int)Math.Round(Conversion.Val(dataTextBox.Tag));
				if (fieldNum >= 0)
				{
					string columnName = DataEntryFields[fieldNum].dbName;

					switch (DataEntryFields[fieldNum].dbType ?? "")
					{
						case var @case when @case == (FieldTypes.Text ?? ""):
						case var case1 when case1 == (FieldTypes.Antibiotic ?? ""):
							{
								string value;
								// The value is trimmed, cut to dbLength characters, and trimmed
								// again so the cut cannot leave trailing spaces. Example: "  ABC
								// DE " with length 4 gives "ABC DE", then "ABC ", then "ABC".
								if (!Globals.s_twoByteSystem)
								{
									var length = DataEntryFields[fieldNum].dbLength;
									value = dataTextBox.Text.Trim();
									if (value.Length > length)
									{
										value = value.Substring(0, length).Trim();
									}
								}
								else
								{
									value = Strings.Left(dataTextBox.Text.Trim(), DataEntryFields[fieldNum].dbLength).Trim();
								}
								thisRow[columnName] = value;
								break;
							}

						case var case2 when case2 == (FieldTypes.Date_ ?? ""):
							{
								DateTime dateValue;
								// Text that does not parse, or that parses to DateTime.MinValue,
								// is stored as DBNull and not as a date.
								if (DateTime.TryParse(dataTextBox.Text, out dateValue) && dateValue != DateTime.MinValue)
									thisRow[columnName] = dateValue;
								else
									thisRow[columnName] = DBNull.Value;
								break;
							}
					}
				}
			}
		}

		/// <summary>
		/// Loads the first selected grid row into the form for editing. The steps are in order:
		/// clear the record, read hidden fields plus the organism and patient ID, match the
		/// organism, choose the panel, rebuild the drugs and apply the exceptions, lay out the
		/// boxes, fill the text boxes and specimen, run the QC check, interpret the antibiotics and
		/// refresh the display. Any exception goes to SystemErrorHandler, and the cursor is always
		/// restored.
		/// </summary>
		private void EditCurrentRecord()
		{
			try
			{
				int colNum;
				int colIdx;
				string dbName = string.Empty;
				string organismPatientID = string.Empty;
				this.Cursor = Cursors.WaitCursor;
				InitializeRecord(DataEntryInitMode.ClearAll);
				EditingIsolate = true;
				// At least one row must be selected; otherwise the indexer throws and the catch
				// block handles the error.
				DataGridViewRow currentRow = IsolateDisplayGrid.SelectedRows[0];
				// Grid column iColumn is matched to DataEntryFields[iColumn + 1], since the fields
				// array starts at 1. The loop covers every cell except the last one.
				int iRowLimit = currentRow.Cells.Count - 2;
				for (int iColumn = 0; iColumn <= iRowLimit; iColumn++)
				{
					// Hidden fields are not shown in text boxes. Known ones go to their own
					// properties; the rest go to DataEntryHiddenFieldValue, indexed by grid
					// column.
					if ((DataEntryFields[iColumn + 1].Category ?? "") == (DataFieldSections.Hidden ?? ""))
					{
						switch (DataEntryFields[iColumn + 1].dbName ?? "")
						{
							case var @case when @case == (CommonFields.Hidden.Country_A ?? ""):
								{
									DataEntryCountryCode = DatabaseHelper.NullSafeString(currentRow.Cells[CommonFields.Hidden.Country_A].Value);
									break;
								}

							case var case1 when case1 == (CommonFields.Hidden.Laboratory ?? ""):
								{
									DataEntryLaboratoryCode = DatabaseHelper.NullSafeString(currentRow.Cells[CommonFields.Hidden.Laboratory].Value);
									break;
								}

							case var case2 when case2 == (CommonFields.Hidden.DateOfDataEntry ?? ""):
								{
									DataEntryEntryDate = DatabaseHelper.NullSafeDate(currentRow.Cells[CommonFields.Hidden.DateOfDataEntry].Value);
									break;
								}

							case var case3 when case3 == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
								{
									DataEntrySpecimenCodeNumber = DatabaseHelper.NullSafeString(currentRow.Cells[CommonFields.Hidden.SpecimenTypeNumeric].Value);
									// A specimen number at or above the upper bound of s_specimens
									// is treated as unknown and cleared, so the specimen lookup
									// below is skipped.
									if (Conversion.Val(DataEntrySpecimenCodeNumber) >= Information.UBound(Globals.s_specimens, 1))
									{
										DataEntrySpecimenCodeNumber = string.Empty;
									}

									break;
								}

							case var case4 when case4 == (CommonFields.Hidden.OrganismType ?? ""):
								{
									_dataEntryOrg.TypeString = DatabaseHelper.NullSafeString(currentRow.Cells[CommonFields.Hidden.OrganismType].Value);
									break;
								}

							case var case5 when case5 == (CommonFields.Hidden.Origin ?? ""):
								{
									DataEntryOrigin = DatabaseHelper.NullSafeString(currentRow.Cells[CommonFields.Hidden.Origin].Value);
									if (string.IsNullOrEmpty(DataEntryOrigin))
									{
										// An empty origin defaults to "h", which later selects the
										// branch that filters breakpoints by type.
										DataEntryOrigin = "h";
									}

									SetOriginType();
									break;
								}

							default:
								{
									// A date is accepted from a DateTime cell or from a string
									// that parses. In every other case dblValue stays MinValue and
									// the hidden value keeps what InitializeRecord left.
									if ((DataEntryFields[iColumn + 1].dbType ?? "") == (FieldTypes.Date_ ?? ""))
									{
										DateTime dblValue = DateTime.MinValue;
										if (currentRow.Cells[DataEntryFields[iColumn + 1].dbName].Value != null)
										{
											if (currentRow.Cells[DataEntryFields[iColumn + 1].dbName].ValueType == typeof(DateTime))
											{
												dblValue = DatabaseHelper.NullSafeDate(currentRow.Cells[DataEntryFields[iColumn + 1].dbName].Value);
											}
											else if (currentRow.Cells[DataEntryFields[iColumn + 1].dbName].ValueType == typeof(string))
											{
												string dateStrValue = Conversions.ToString(currentRow.Cells[DataEntryFields[iColumn + 1].dbName].Value);
												if (!DateTime.TryParse(dateStrValue, out dblValue))
												{
													dblValue = DateTime.MinValue;
												}
											}
										}

										if (dblValue != DateTime.MinValue)
										{
											DataEntryHiddenFieldValue[iColumn] = dblValue;
										}
									}
									else
									{
										DataEntryHiddenFieldValue[iColumn] = string.Format("{0}", currentRow.Cells[DataEntryFields[iColumn + 1].dbName].Value);
									}

									break;
								}
						}
					}

					// The organism code and patient ID are read on the pass for their own field,
					// whatever its category.
					switch (DataEntryFields[iColumn + 1].dbName ?? "")
					{
						case var case6 when case6 == (CommonFields.Microbiology.Organism ?? ""):
							{
								_dataEntryOrg.Code = DatabaseHelper.NullSafeString(currentRow.Cells[CommonFields.Microbiology.Organism].Value);
								break;
							}

						case var case7 when case7 == (CommonFields.Origin.PatientID ?? ""):
							{
								organismPatientID = DatabaseHelper.NullSafeString(currentRow.Cells[CommonFields.Origin.PatientID].Value);
								break;
							}
					}
				}

				// Match organism code
				bool bolFoundMatch = CodeLookup.MatchOrganism(ref _dataEntryOrg, Globals.s_allOrganismsTable);
				// Properties and fields of _dataEntryOrg cannot be passed by ref, so they are
				// copied into locals and the results written back. The panel and drug calls below
				// follow the same pattern.
				int iType = _dataEntryOrg.TypeValue;
				var iTypeRef = iType;
				string sType = _dataEntryOrg.TypeString;
				var sTypeRef = sType;
				CodeLookup.GetOrganismType(ref iTypeRef, ref sTypeRef);
				_dataEntryOrg.TypeValue = iTypeRef;
				_dataEntryOrg.TypeString = sTypeRef;

				// Select panel
				int panelNum = CurrentPanelNumber;
				string specNumStr = DataEntrySpecimenCodeNumber;
				// GetPanel can change both the panel number and the specimen code number, so both
				// are stored back.
				modDatabaseTools.GetPanel(ref panelNum, ref _dataEntryOrg, ref specNumStr);
				CurrentPanelNumber = panelNum;
				DataEntrySpecimenCodeNumber = specNumStr;

				ResetDrugPanelsSelective();
				var currentDrugs = DataEntryCurrentDrugs;
				// ResetCurrentDrugs must run before ExceptionLoop, because the exceptions it
				// returns are what ExceptionLoop applies to the current drugs and additional
				// breakpoints.
				var exceptions = modDatabaseTools.ResetCurrentDrugs(_dataEntryOrg, DataEntryDrugs, ref currentDrugs, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig);
				DataEntryCurrentDrugs = currentDrugs;

				// Exception loop (expert rules)
				var currentDrugsArr = DataEntryCurrentDrugs;
				var additionalBpsArr = DataEntryAdditionalBreakpoints;
				modDatabaseTools.ExceptionLoop(_dataEntryOrg, DataEntryDrugs, ref currentDrugsArr, DataEntrySpeciesBreakpoints, ref additionalBpsArr, Globals.Laboratory.UseDynamicBreakpoints, Globals.Laboratory.AMR_EngineConfig, exceptions);
				DataEntryCurrentDrugs = currentDrugsArr;
				DataEntryAdditionalBreakpoints = additionalBpsArr;

				AntibioticPanelsComboBox.SelectedIndex = CurrentPanelNumber;
				bool ifShowAllAntibiotics = false;
				// Passing false means a panel that orders any drugs is laid out in that order and
				// not in full.
				PlaceAbxTextBoxes(ref ifShowAllAntibiotics, true);

				if (TextBoxFieldNumber.Organism >= 0)
				{
					_codeDescriptionLabels[TextBoxFieldNumber.Organism].Text = _dataEntryOrg.Name;
				}

				// Each box is filled from the grid cell for its field. Dates are shown as
				// d-MMM-yyyy, and a DBNull date gives empty text.
				foreach (TextBox dataTextBox in DataEntryFieldList)
				{
					colNum = (int)Math.Round(Conversion.Val(dataTextBox.Tag));
					if (colNum >= 0)
					{
						dbName = DataEntryFields[colNum].dbName;
						switch (DataEntryFields[colNum].dbType ?? "")
						{
							case var case8 when case8 == (FieldTypes.Text ?? ""):
							case var case9 when case9 == (FieldTypes.Numeric ?? ""):
							case var case10 when case10 == (FieldTypes.Single_ ?? ""):
							case var case11 when case11 == (FieldTypes.Double_ ?? ""):
								{
									dataTextBox.Text = Conversions.ToString(Operators.ConcatenateObject(string.Empty, currentRow.Cells[dbName].Value));
									break;
								}

							case var case12 when case12 == (FieldTypes.Antibiotic ?? ""):
								{
									dataTextBox.Text = DatabaseHelper.NullSafeString(currentRow.Cells[dbName].Value);
									break;
								}

							case var case13 when case13 == (FieldTypes.Date_ ?? ""):
								{
									if (!(currentRow.Cells[dbName].Value is DBNull))
									{
										dataTextBox.Text = DatabaseHelper.NullSafeDate(currentRow.Cells[dbName].Value).ToString("d-MMM-yyyy");
									}
									else
									{
										dataTextBox.Text = string.Empty;
									}

									break;
								}
						}
					}
				}

				// Specimen number 20 always uses list position 18, and 90 takes the specimen text
				// stored in the row. Any other number indexes the position list directly.
				if (Conversion.Val(DataEntrySpecimenCodeNumber) > 0d && TextBoxFieldNumber.SpecimenType >= 0)
				{
					switch (Conversion.Val(DataEntrySpecimenCodeNumber))
					{
						case 20d:
							{
								_standardTextBoxes[TextBoxFieldNumber.SpecimenType].Text = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[18]].SpecimenCode.Trim();
								break;
							}

						case 90d:
							{
								_standardTextBoxes[TextBoxFieldNumber.SpecimenType].Text = DatabaseHelper.NullSafeString(currentRow.Cells[CommonFields.Specimen.SpecimenType].Value).Trim();
								break;
							}

						default:
							{
								_standardTextBoxes[TextBoxFieldNumber.SpecimenType].Text = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[(int)Math.Round(Conversion.Val(DataEntrySpecimenCodeNumber))]].SpecimenCode.Trim();
								break;
							}
					}
				}

				// CheckQC takes the patient ID by ref and may change it.
				CheckQC(ref organismPatientID);

				// Drugs start at index 1 while the antibiotic controls start at 0, hence colNum -
				// 1.
				for (colNum = 1; colNum <= Information.UBound(DataEntryCurrentDrugs, 1); colNum++)
				{
					ref var currentSetDrug = ref DataEntryCurrentDrugs[colNum];
					if (0 < Strings.Len(_antibioticTextBoxes[colNum - 1].Text.Trim()))
					{
						currentSetDrug.TestResultString = _antibioticTextBoxes[colNum - 1].Text;
						// GetDrugResultValue may rewrite TestResultString by ref; the rewritten
						// text is shown again below.
						currentSetDrug.TestResultValue = modAnalysisRoutines.GetDrugResultValue(ref currentSetDrug.TestResultString, DataEntryDrugs[colNum].TestMethod);
						// A result value of 0 gets no interpretation, but its text and label are
						// still written back.
						if (currentSetDrug.TestResultValue != 0f)
						{
							// For origin "h", the primary breakpoint is used only when its type is
							// Human or blank, and only Human additional breakpoints are added. For
							// other origins every breakpoint for the drug is used.
							if (DataEntryOrigin == "h")
							{
								if (currentSetDrug.BreakpointType.Equals("Human", StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(currentSetDrug.BreakpointType))
								{
									currentSetDrug.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref currentSetDrug.TestResultValue, ref currentSetDrug.TestResultString, DataEntryDrugs[colNum].TestMethod, ref currentSetDrug.LowBreakPoint, ref currentSetDrug.HighBreakPoint, currentSetDrug.BreakpointType, !string.IsNullOrEmpty(currentSetDrug.SDD_Range));
								}

								for (colIdx = 1; colIdx <= Information.UBound(DataEntryAdditionalBreakpoints, 1); colIdx++)
								{
									ref var additionalBreakpoint = ref DataEntryAdditionalBreakpoints[colIdx];
									if (additionalBreakpoint.BreakpointType.Equals("Human", StringComparison.InvariantCultureIgnoreCase) && additionalBreakpoint.DrugNumber == colNum)
									{
										// Each additional interpretation is joined with a comma.
										// Example: primary "S" plus one matching additional
										// breakpoint giving "R" yields "S,R".
										DataEntryCurrentDrugs[colNum].TestInterpretationRaw += "," + modAnalysisRoutines.GetRawInterpretation(ref DataEntryCurrentDrugs[colNum].TestResultValue, ref DataEntryCurrentDrugs[colNum].TestResultString, DataEntryDrugs[colNum].TestMethod, ref additionalBreakpoint.LowBreakPoint, ref additionalBreakpoint.HighBreakPoint, additionalBreakpoint.BreakpointType, !string.IsNullOrEmpty(additionalBreakpoint.SDD_Range));
									}
								}
							}
							else
							{
								currentSetDrug.TestInterpretationRaw = modAnalysisRoutines.GetRawInterpretation(ref currentSetDrug.TestResultValue, ref currentSetDrug.TestResultString, DataEntryDrugs[colNum].TestMethod, ref currentSetDrug.LowBreakPoint, ref currentSetDrug.HighBreakPoint, currentSetDrug.BreakpointType, !string.IsNullOrEmpty(currentSetDrug.SDD_Range));
								for (colIdx = 1; colIdx <= Information.UBound(DataEntryAdditionalBreakpoints, 1); colIdx++)
								{
									ref var additionalBreakpoint1 = ref DataEntryAdditionalBreakpoints[colIdx];
									if (additionalBreakpoint1.DrugNumber == colNum)
									{
										DataEntryCurrentDrugs[colNum].TestInterpretationRaw += "," + modAnalysisRoutines.GetRawInterpretation(ref DataEntryCurrentDrugs[colNum].TestResultValue, ref DataEntryCurrentDrugs[colNum].TestResultString, DataEntryDrugs[colNum].TestMethod, ref additionalBreakpoint1.LowBreakPoint, ref additionalBreakpoint1.HighBreakPoint, additionalBreakpoint1.BreakpointType, !string.IsNullOrEmpty(additionalBreakpoint1.SDD_Range));
									}
								}
							}
						}

						_antibioticTextBoxes[colNum - 1].Text = currentSetDrug.TestResultString;
						_antibioticLabels[colNum - 1].Text = DataEntryDrugs[colNum].DrugCodeDisplay;
					}
					else
					{
						// An empty box clears the drug's result string, raw interpretation and
						// value, so stale results do not carry over.
						currentSetDrug.TestResultString = string.Empty;
						currentSetDrug.TestInterpretationRaw = string.Empty;
						currentSetDrug.TestResultValue = 0f;
					}
				}

				if (Globals.s_ifUseExpertRulesDataEntry)
				{
					// Expert rules read field values, so these are loaded from the boxes only when
					// the rules are on.
					LoadFieldValuesFromTextBoxes();
				}

				int iCounter = 0;
				for (int i = 0, loopTo = iCounter - 1; i <= loopTo; i++)
				{
					if ((DataEntryFields[Conversions.ToInteger(_standardTextBoxes[i].Tag)].dbType ?? "") == (FieldTypes.Date_ ?? ""))
					{
						dbName = string.Empty;
					}
					else
					{
						colNum = (int)Math.Round(Conversion.Val(_standardTextBoxes[i].Tag));
						DataField[] tempArr = DataEntryFields;
						string tempStr = _standardTextBoxes[i].Text;
						modReports.MatchOtherCodes(ref tempArr, ref colNum, ref tempStr, ref dbName);
						DataEntryFields = tempArr;
						_standardTextBoxes[i].Text = tempStr;
					}

					_standardTextBoxLabels[i].Text = DynamicTranslator.DataField(dbName);
				}

				// In GLASS mode the infection origin is worked out again from the loaded values.
				if (Globals.Laboratory.GlassMode)
				{
					CalculateGlassInfectionOrigin(null, null);
				}

				int i1 = 0;
				// The final refresh starts from drug index 0 and keeps high-priority alert message
				// boxes suppressed.
				AdjustAntibioticBackgroundAndInterpretation(ref i1, true);
			}
			catch (Exception ex)
			{
				bool rejectEntry = false;
				modMiscellaneous.SystemErrorHandler(ex, "EditCurrentRecord", ModuleName, false, ref rejectEntry, false);
			}
			finally
			{
				this.Cursor = Cursors.Arrow;
			}
		}

		/// <summary>
		/// Lays out the antibiotic label, result box and interpretation label for each drug into
		/// three test-method panels, indexed by TestMethod 0 to 2. Panel 0, a panel with no ordered
		/// drugs, or a true ifShowAllAntibiotics shows every drug in file order. Otherwise only the
		/// panel's drugs are shown, in their position order. It then enables the method options in
		/// use, checks one, and resizes the panels and the results section.
		/// </summary>
		private void PlaceAbxTextBoxes(ref bool ifShowAllAntibiotics, bool suppressHighPriorityAlertMessageBoxes = false)
		{
			int txtLeft = 0;
			int txtTop = 0;
			int button = 0;
			bool blnPanels = false;
			int row;
			int[] visDrugs = new int[3];
			int[] lastDrug = new int[3];
			// Maps [test method, visible position] to a drug number. It is rebuilt on every layout
			// and filled by AddCurrentAbxTextBox.
			_drugNumberInPanelSequence = new int[3, this.NumDrugsInFile + 1];

			int txtAntibioticStartTop = _standardTextBoxes[0].Top;

			// A panel counts as custom only if at least one drug has a nonzero position in it.
			if (CurrentPanelNumber != 0)
			{
				for (int i = 1, loopTo = Information.UBound(DataEntryDrugs, 1); i <= loopTo; i++)
				{
					if (_dataEntryDrugPanels[CurrentPanelNumber, i] != 0)
					{
						blnPanels = true;
						break;
					}
				}
			}

			bool[] use = new bool[3];

			if (!blnPanels | ifShowAllAntibiotics)
			{
				int loopTo1 = Information.UBound(DataEntryDrugs, 1);
				for (row = 1; row <= loopTo1; row++)
				{
					AddCurrentAbxTextBox(ref txtLeft, ref txtTop, ref button, row, txtAntibioticStartTop, ref visDrugs, ref lastDrug);
				}

				button = 0;
				for (; button <= 2; button++)
				{
					for (int i = 1, loopTo2 = Information.UBound(DataEntryDrugs, 1); i <= loopTo2; i++)
					{
						if ((int)DataEntryDrugs[i].TestMethod == button)
						{
							use[button] = true;
							break;
						}
					}
				}
			}
			else
			{
				// Custom panels
				bool[] shown = new bool[Information.UBound(DataEntryDrugs, 1) + 1];
				for (int i = 1, loopTo3 = Information.UBound(DataEntryDrugs, 1); i <= loopTo3; i++)
				{
					shown[i] = false;
				}

				// For each position from 1 to the drug count, the first drug with that position is
				// placed. Example: positions A=2, B=1, C=0 place B then A and leave C hidden.
				// Where two drugs share a position, only the first is shown.
				for (int y = Information.UBound(DataEntryDrugs, 1), l = 1; l <= y; l++)
				{
					int loopTo4 = Information.UBound(DataEntryDrugs, 1);
					for (row = 1; row <= loopTo4; row++)
					{
						if (_dataEntryDrugPanels[CurrentPanelNumber, row] == l)
						{
							AddCurrentAbxTextBox(ref txtLeft, ref txtTop, ref button, row, txtAntibioticStartTop, ref visDrugs, ref lastDrug);
							shown[row] = true;
							break;
						}
					}
				}

				// Drugs that were not placed are hidden, so boxes left from an earlier layout
				// disappear.
				int loopTo5 = Information.UBound(DataEntryDrugs, 1);
				for (row = 1; row <= loopTo5; row++)
				{
					if (!shown[row])
					{
						_antibioticLabels[row - 1].Visible = false;
						_antibioticTextBoxes[row - 1].Visible = false;
						_antibioticInterpretationLabels[row - 1].Visible = false;
					}
				}

				// A method counts as used if any drug in the panel has a nonzero position, even a
				// drug that was not placed.
				for (int i = 1, loopTo6 = Information.UBound(DataEntryDrugs, 1); i <= loopTo6; i++)
				{
					if (_dataEntryDrugPanels[CurrentPanelNumber, i] != 0)
					{
						use[(int)DataEntryDrugs[i].TestMethod] = true;
					}
				}
			}

			button = 0;
			for (; button <= 2; button++)
			{
				_testMethodOptions[button].Enabled = use[button];
			}

			// The laboratory's default method is checked when it is used; otherwise the first used
			// one is. If no method is used, none is checked.
			if (use[Globals.Laboratory.DefaultTestMethod])
			{
				_testMethodOptions[Globals.Laboratory.DefaultTestMethod].Checked = true;
			}
			else
			{
				button = 0;
				for (; button <= 2; button++)
				{
					if (use[button])
					{
						_testMethodOptions[button].Checked = true;
						break;
					}
				}
			}

			for (int j = 0; j <= 2; j++)
			{
				_testMethodOptions[j].Top = _standardTextBoxes[0].Top + _standardTextBoxes[0].Height * TextBoxesPerFrame[ResultsFrame] + AntibioticPanelsComboBox.Height * 2;
			}

			_testMethodPanels[0].Top = _standardTextBoxes[0].Top + _standardTextBoxes[0].Height * (TextBoxesPerFrame[ResultsFrame] + 3) + 5;
			int max = 0;

			for (int n = 0; n <= 2; n++)
			{
				Panel thisPanel = _testMethodPanels[n];
				thisPanel.Top = _testMethodPanels[0].Top;
				thisPanel.Left = _testMethodPanels[0].Left;
				thisPanel.Width = _testMethodPanels[0].Width;
				thisPanel.BorderStyle = BorderStyle.None;

				// Each panel reaches half a box height below its last drug's box. A method with no
				// drugs gets a minimum height based on the start position.
				if (lastDrug[n] != 0)
				{
					thisPanel.Height = (int)Math.Round(_antibioticTextBoxes[lastDrug[n] - 1].Top + _antibioticTextBoxes[lastDrug[n] - 1].Height * 1.5);
				}
				else
				{
					thisPanel.Height = (int)Math.Round(txtAntibioticStartTop + _antibioticTextBoxes[0].Height * 1.5);
				}

				if (thisPanel.Height > max)
				{
					max = thisPanel.Height;
				}

				if (_testMethodPanels[n].RightToLeft == RightToLeft.Yes)
				{
					UpdateRightToLeftSettings(_testMethodPanels[n]);
				}
			}

			// The results section is sized to fit the tallest method panel, and the following
			// section is moved below it.
			_dataEntrySections[ResultsFrame].Height = _testMethodPanels[0].Top + max + _standardTextBoxes[0].Height;
			_dataEntrySections[9].Top = OriginTypeComboBox.Top + _dataEntrySections[ResultsFrame].Top + _dataEntrySections[ResultsFrame].Height;

			int i1 = 0;
			AdjustAntibioticBackgroundAndInterpretation(ref i1, suppressHighPriorityAlertMessageBoxes);
		}

		/// <summary>
		/// Places one drug in its method panel as the next cell of a four-column grid. The
		/// per-method counter sets the column and row, which are returned through drugCol and
		/// drugRow along with the method. Example: the sixth drug of a method gets column 2, row 2
		/// and TabIndex 5.
		/// </summary>
		private void AddCurrentAbxTextBox(ref int drugCol, ref int drugRow, ref int testMethod, int currentDrugIndex, int txtAntibioticStartTop, ref int[] visibleDrugsCountByMethod, ref int[] lastVisibleDrug)
		{
			int rowSpacing = (int)Math.Round(modMiscellaneous.TextHeight("W", this.Font) * 1.125);

			testMethod = (int)DataEntryDrugs[currentDrugIndex].TestMethod;
			// Records this drug as the last one for its method, which PlaceAbxTextBoxes uses to
			// size the panel.
			lastVisibleDrug[testMethod] = currentDrugIndex;
			visibleDrugsCountByMethod[testMethod]++;

			drugCol = ((visibleDrugsCountByMethod[testMethod] - 1) % 4) + 1;
			drugRow = ((visibleDrugsCountByMethod[testMethod] - 1) / 4) + 1;

			_antibioticTextBoxes[currentDrugIndex - 1].TabIndex = 4 * (drugRow - 1) + (drugCol - 1);
			this._drugNumberInPanelSequence[testMethod, visibleDrugsCountByMethod[testMethod]] = currentDrugIndex;
			int totalWidth = _antibioticLabels[0].Width + _antibioticTextBoxes[0].Width + _antibioticInterpretationLabels[0].Width;

			var lblAntibiotic = _antibioticLabels[currentDrugIndex - 1];
			lblAntibiotic.Width = modMiscellaneous.TextWidth("WWW", this.Font);
			lblAntibiotic.Top = txtAntibioticStartTop + 1 + (drugRow - 1) * rowSpacing;
			// Each column takes a quarter of the parent's width, shifted right by a fifth of the
			// combined control width.
			lblAntibiotic.Left = (int)Math.Round(lblAntibiotic.Parent.Width / 4.0d * (drugCol - 1) + totalWidth / 5.0d);
			lblAntibiotic.Text = DataEntryDrugs[currentDrugIndex].DrugCodeDisplay;
			lblAntibiotic.Visible = true;

			var txtAntibiotic = _antibioticTextBoxes[currentDrugIndex - 1];
			txtAntibiotic.Top = _antibioticLabels[currentDrugIndex - 1].Top - 2;
			txtAntibiotic.Width = modMiscellaneous.TextWidth("WWW", this.Font);
			txtAntibiotic.Left = _antibioticLabels[currentDrugIndex - 1].Right + 1;
			// Results for method 0 are limited to 3 characters; other methods allow 6.
			if (testMethod == 0)
			{
				txtAntibiotic.MaxLength = 3;
			}
			else
			{
				txtAntibiotic.MaxLength = 6;
			}

			txtAntibiotic.Visible = true;

			var lblInterp = _antibioticInterpretationLabels[currentDrugIndex - 1];
			lblInterp.Top = _antibioticLabels[currentDrugIndex - 1].Top;
			lblInterp.Left = _antibioticTextBoxes[currentDrugIndex - 1].Right + 1;
			lblInterp.Visible = true;
		}

		/// <summary>
		/// In table-edit mode, leaving a cell clears SelectionChanged and puts the grid straight
		/// back into edit mode.
		/// </summary>
		private void IsolateDisplayGrid_CellLeave(object sender, DataGridViewCellEventArgs e)
		{
			if (EditTable)
			{
				SelectionChanged = false;
				IsolateDisplayGrid.BeginEdit(false);
			}
		}

		/// <summary>
		/// Checks a cell the user changed in table-edit mode. For antibiotic columns, the sixth
		/// character of the field name sets the method: D is 0, M is 1, E is 2, anything else 0. An
		/// invalid result blanks the cell, and a valid one is rewritten in normal form. Other
		/// fields go through CheckValidEntry, and associated fields are then updated. Errors are
		/// shown in a message box.
		/// </summary>
		private void IsolateDisplayGrid_CellValueChanged(object sender, DataGridViewCellEventArgs e)
		{
			// Writing a cell inside this handler raises the event again, so the flag makes those
			// writes return at once.
			if (s_blockCellCheck)
			{
				return;
			}

			try
			{
				if (EditTable)
				{
					string originalCellContents = IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value.ToString();
					string currentCellContents = originalCellContents;
					int dataFieldNumber = GridColumnsFieldNumber[e.ColumnIndex];
					string fieldType = DataEntryFields[dataFieldNumber].dbType ?? "";

					if (fieldType == (FieldTypes.Antibiotic ?? ""))
					{
						int testMethod = 0;
						switch (Strings.Mid(DataEntryFields[dataFieldNumber].dbName, 6, 1) ?? "")
						{
							case "D":
								testMethod = 0;
								break;
							case "M":
								testMethod = 1;
								break;
							case "E":
								testMethod = 2;
								break;
						}

						// CheckValidAntibioticResult takes the text by ref; on success
						// GetDrugResultValue normalizes it, and the cell is rewritten only if the
						// text changed.
						if (!CheckValidAntibioticResult(ref currentCellContents, testMethod))
						{
							IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value = string.Empty;
						}
						else
						{
							modAnalysisRoutines.GetDrugResultValue(ref currentCellContents, (Drug.TestCodes)testMethod);
							if ((currentCellContents ?? "") != (originalCellContents ?? ""))
							{
								s_blockCellCheck = true;
								IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value = currentCellContents;
								s_blockCellCheck = false;
							}
						}
					}
					else
					{
						// Non-antibiotic field
						DateTime startDate = default;
						DateTime endDate = default;
						bool rejectEntry = false;
						// CheckValidEntry takes many values by ref, and properties cannot be
						// passed that way. The local function copies them into locals, makes the
						// call, and writes every one back, since the check can change any of them.
						bool localCheckValidEntry()
						{
							bool valid = true;
							string editCode = "";
							var df = DataEntryFields;
							var inst = DataEntryInstitution;
							var dept = DataEntryDepartment;
							var locType = DataEntryLocationType;
							var specCode = DataEntrySpecimenCodeNumber;
							var cvLB = CodeValueListBox;
							var codeDataGrid = CodeDataGridView;
							bool result = modAnalysisRoutines.CheckValidEntry(ref currentCellContents, ref dataFieldNumber, ref valid, ref editCode, ref rejectEntry, ref df, ref inst, ref dept, ref locType, ref specCode, ref _dataEntryOrg, startDate, endDate, ref cvLB, ref codeDataGrid);
							DataEntryFields = df;
							DataEntryInstitution = inst;
							DataEntryDepartment = dept;
							DataEntryLocationType = locType;
							DataEntrySpecimenCodeNumber = specCode;
							CodeValueListBox = cvLB;
							CodeDataGridView = codeDataGrid;
							return result;
						}

						if (localCheckValidEntry())
						{
							if ((currentCellContents ?? "") != (originalCellContents ?? ""))
							{
								s_blockCellCheck = true;
								IsolateDisplayGrid[e.ColumnIndex, e.RowIndex].Value = currentCellContents;
								s_blockCellCheck = false;
							}
							// Propagate associated fields
							s_blockCellCheck = true;
							UpdateAssociatedFields(currentCellContents, dataFieldNumber);
							s_blockCellCheck = false;
						}
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message + "\r\n" + "Source:  " + ex.Source);
			}
			finally
			{
				this.Cursor = Cursors.Arrow;
			}
		}
	}
}
