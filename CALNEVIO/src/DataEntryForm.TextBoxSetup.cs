/*
 * Builds the data-entry controls from the field and drug definitions, and sends picks from the
 * code list or grid back into the current field. SetupTextBoxes sorts DataEntryFields into ten
 * sections by Category. It then creates a text box, a label and a description label for each
 * non-hidden, non-antibiotic field, and a box with two labels for each drug on the panel for that
 * drug's test method. Last, it builds a field array for FindStandardFields. Boxes are added to
 * DataEntryFieldList and numbered by countr in one shared 1-based order, with standard boxes first
 * and antibiotic boxes after them, and FieldTextBoxNumber records that number. The resize handler
 * stretches the panel, the valid-entries group and the code list and grid, and both selection
 * handlers pass a code and its meaning to UpdateFieldWithSelection.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Data.SQLite;
using System.Linq.Expressions;
using System.Windows.Forms;
using CALNEVIO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using static Microsoft.VisualBasic.Conversion;
using static Microsoft.VisualBasic.DateAndTime;
using static Microsoft.VisualBasic.FileSystem;
using static Microsoft.VisualBasic.Financial;
using static Microsoft.VisualBasic.Information;
using static Microsoft.VisualBasic.Interaction;
using static Microsoft.VisualBasic.Strings;
using static Microsoft.VisualBasic.VBMath;
using static CALNEVIO.modDatabaseTools;
using TorroTec;
using static TorroTec.DatabaseHelper;
using static TorroTec.Misc;
using System.Linq;

namespace CALNEVIO
{
	internal partial class DataEntryForm : FormTemplate
	{
		// SetTabIndicies is defined once, in DataEntryForm.ScreenSetup.cs

		private void SetupTextBoxes()
		{
			int sectionNumber, i;
			int dataFieldNumber;
			int countr;


			// expects field list to be defined
			// uses field list to create data entry fields

			// loop through fields to get number of fields
			// in each data frame/section
			var sectionCounter = 0;
			TextBoxesPerFrame = new int[10];
			// Rows are the ten sections and columns are 1-based slot numbers within a section,
			// each holding a DataEntryFields index; a row is wide enough to hold every field, and
			// slot 0 is never written.
			_frameFieldNumbers = new int[10, (Information.UBound(DataEntryFields, 1) + 1)];

			// Each of the ten passes scans every field but records only those whose section equals
			// the pass number, so slots within a section keep field order.
			for (sectionNumber = 0; sectionNumber <= 9; sectionNumber++)
			{
				// Hidden sets -1, which matches no section number, so hidden fields get no box; a
				// Category matching no case falls to section 9 through the default.
				sectionCounter = -1;
				for (i = 1; i <= Information.UBound(DataEntryFields, 1); i++)
				{
					ref var currentDataField = ref DataEntryFields[i];

					// A null Category is compared as "", and each constant is coalesced the same
					// way.
					switch (currentDataField.Category ?? "")
					{
						case var case1 when case1 == (DataFieldSections.Hidden ?? ""):
							{
								sectionCounter = -1;
								break;
							}

						case var case2 when case2 == (DataFieldSections.Origin ?? ""):
							{
								sectionCounter = 0;
								break;
							}

						case var case3 when case3 == (DataFieldSections.Disease ?? ""):
							{
								sectionCounter = 1;
								break;
							}

						case var case4 when case4 == (DataFieldSections.Treatment ?? ""):
							{
								sectionCounter = 2;
								break;
							}

						case var case5 when case5 == (DataFieldSections.RiskFactors ?? ""):
							{
								sectionCounter = 3;
								break;
							}

						case var case6 when case6 == (DataFieldSections.Location ?? ""):
							{
								sectionCounter = 4;
								break;
							}

						case var case7 when case7 == (DataFieldSections.Farm ?? ""):
							{
								sectionCounter = 5;
								break;
							}

						case var case8 when case8 == (DataFieldSections.Specimen ?? ""):
							{
								sectionCounter = 6;
								break;
							}

						case var case9 when case9 == (DataFieldSections.Microscopy ?? ""):
							{
								sectionCounter = 7;
								break;
							}

						case var case10 when case10 == (DataFieldSections.Microbiology ?? ""):
							{
								sectionCounter = 8;
								break;
							}

						case var case11 when case11 == (DataFieldSections.Other ?? ""):
							{
								sectionCounter = 9;
								break;
							}

						default:
							{
								sectionCounter = 9;
								break;
							}
					}


					// this is done twice on purpose; the dataframe sections question is independent of the antibiotics/standard data frame
					if (sectionCounter == sectionNumber)
					{
						// Antibiotic fields are skipped here because the drug loop below gives
						// them their own boxes.
						if (!Misc.IsAntibioticField(currentDataField.dbName))
						{
							{
								TextBoxesPerFrame[sectionNumber] = TextBoxesPerFrame[sectionNumber] + 1;
								// If fields 3 and 7 are both Origin, TextBoxesPerFrame[0] ends at
								// 2, with slots 1 and 2 holding 3 and 7.
								_frameFieldNumbers[sectionNumber, TextBoxesPerFrame[sectionNumber]] = i;
							}
						}
					}
				}
			}

			// The added slot has no field number, so its _frameFieldNumbers entry stays 0; the
			// loop below recognises it as the last slot of section 6.
			if (Globals.Laboratory.GlassMode)
			{
				// Add extra box for GLASS
				TextBoxesPerFrame[6]++;
			}


			// reset
			_standardTextBoxLabels = new List<Label>(1) { DataEntryLabel_0 };
			_codeDescriptionLabels = new List<Label>(1) { DataEntryDescriptionLabel_0 };
			// note that textbox 0 already exists and doesn't need to be created

			NormalTextBoxCount = 0;

			// countr numbers every box from 1 in creation order and keeps counting through the
			// drug loop, so FieldTextBoxNumber maps a field index to that position.
			countr = 0;
			for (sectionNumber = 0; sectionNumber <= 9; sectionNumber++)
			{
				for (i = 1; i <= TextBoxesPerFrame[sectionNumber]; i++)
				{
					// The GLASS label and read-only box are found again later by control name;
					// they go into no list and advance neither NormalTextBoxCount nor countr.
					if (Globals.Laboratory.GlassMode && sectionNumber == 6 && i == TextBoxesPerFrame[sectionNumber])
					{
						// Add custom text box for infection origin in GLASS mode
						var glassOriginLabel = new Label()
						{
							Name = GlassOriginLabelControlName,
							Text = DynamicTranslator.DataField("Infection origin"),
							Parent = _dataEntrySections[6]
						};

						var glassOriginBox = new TextBox()
						{
							Name = GlassOriginFieldControlName,
							ReadOnly = true,
							Parent = _dataEntrySections[6]
						};
					}
					else
					{
						// create new textbox

						NormalTextBoxCount++;
						countr++;
						if (NormalTextBoxCount > 1)
						{
							// note that textbox 0 already exists and doesn't need to be created
							_standardTextBoxLabels.Add(new Label());
							_standardTextBoxes.Add(new TextBox());
							_codeDescriptionLabels.Add(new Label());
							// Each new description label takes the height of the one before, so
							// all of them share the first label's height.
							_codeDescriptionLabels[NormalTextBoxCount - 1].Height = _codeDescriptionLabels[NormalTextBoxCount - 2].Height;
						}
						DataEntryFieldList.Add(_standardTextBoxes[NormalTextBoxCount - 1]);

						dataFieldNumber = _frameFieldNumbers[sectionNumber, i];
						FieldTextBoxNumber[dataFieldNumber] = countr;
						// Tag holds the DataEntryFields index, which the tempFld loop below reads
						// back through Conversion.Val.
						_standardTextBoxes[NormalTextBoxCount - 1].Tag = dataFieldNumber;
						// TabIndex follows the order in which boxes join DataEntryFieldList,
						// starting at 0.
						_standardTextBoxes[NormalTextBoxCount - 1].TabIndex = DataEntryFieldList.Count - 1;
						_standardTextBoxes[NormalTextBoxCount - 1].Parent = _dataEntrySections[sectionNumber];
						_standardTextBoxes[NormalTextBoxCount - 1].TextChanged += StandardTextBoxes_TextChanged;
						_standardTextBoxes[NormalTextBoxCount - 1].Enter += DataEntryTextBox_Enter;
						_standardTextBoxes[NormalTextBoxCount - 1].KeyPress += DataEntryTextBox_KeyPress;
						_standardTextBoxes[NormalTextBoxCount - 1].Leave += DataEntryTextBox_Leave;

						// 3/15/2007
						// these labels are not interactive, but should be
						// included as parents in the dataframeSection property in case needed later
						_standardTextBoxLabels[NormalTextBoxCount - 1].Parent = _dataEntrySections[sectionNumber];
						_codeDescriptionLabels[NormalTextBoxCount - 1].Parent = _dataEntrySections[sectionNumber];
					}
				}
			}



			// This is the 1-based list position of the first drug box, so with 20 boxes already in
			// the list it is 21.
			if (Information.UBound(DataEntryDrugs, 1) >= 1)
			{
				// proceed only if there are antibiotics
				FirstAntibioticTextBoxNumber = DataEntryFieldList.Count + 1;
			}
			else
			{
				FirstAntibioticTextBoxNumber = 0;
			}


			// position right-hand panel
			// set parents of data tab relevant controls
			AntibioticPanelsLabel.Parent = _dataEntrySections[ResultsFrame];
			AntibioticPanelsComboBox.Parent = _dataEntrySections[ResultsFrame];

			// Index 0, 1 and 2 of both lists pair a radio button with a results panel, and the
			// drug loop picks a panel by casting the drug's TestMethod to that index.
			_testMethodOptions = new List<RadioButton>(3) { DiskRadioButton, MicRadioButton, EtestRadioButton };
			_testMethodPanels = new List<Panel>(3) { AntibioticResultsPanel_0, AntibioticResultsPanel_1, AntibioticResultsPanel_2 };

			for (var testMethod = 0; testMethod <= 2; testMethod++)
			{
				_testMethodOptions[testMethod].Parent = _dataEntrySections[ResultsFrame];
				_testMethodPanels[testMethod].Parent = _dataEntrySections[ResultsFrame];
				_testMethodOptions[testMethod].CheckedChanged += TestMethodOptions_CheckedChanged;
			}

			// Create antibiotics textboxes and labels
			// not just textboxes
			_antibioticLabels = new List<Label>(1) { AntibioticsLabel_0 };
			_antibioticTextBoxes = new List<TextBox>(1) { AntibioticsTextBox_0 };
			_antibioticInterpretationLabels = new List<Label>(1) { AntibioticInterpretationLabel_0 };

			// DataEntryDrugs is used from index 1, so loop index i addresses drug i+1 while the
			// control lists are 0-based; the controls already at index 0 serve the first drug.
			for (i = 0; i <= (Information.UBound(DataEntryDrugs, 1) - 1); i++)
			{
				countr++;
				if (i > 0)
				{
					_antibioticLabels.Add(new Label());
					// New drug controls copy their size and appearance from the previous one, so
					// all of them match the first.
					_antibioticLabels[i].Height = _antibioticLabels[i - 1].Height;
					_antibioticInterpretationLabels.Add(new Label());
					var interpretationLabel = _antibioticInterpretationLabels[i];
					interpretationLabel.AutoSize = _antibioticInterpretationLabels[i - 1].AutoSize;
					interpretationLabel.Height = _antibioticInterpretationLabels[i - 1].Height;
					interpretationLabel.Width = _antibioticInterpretationLabels[i - 1].Width;
					interpretationLabel.BackColor = _antibioticInterpretationLabels[i - 1].BackColor;
					interpretationLabel.BorderStyle = _antibioticInterpretationLabels[i - 1].BorderStyle;
					_antibioticTextBoxes.Add(new TextBox());
					_antibioticTextBoxes[i].Height = _antibioticTextBoxes[i - 1].Height;
					_antibioticTextBoxes[i].Width = _antibioticTextBoxes[i - 1].Width;
					_antibioticTextBoxes[i].Name = $"_txtAntibiotics_{i}";
				}

				_antibioticTextBoxes[i].KeyPress += AntibioticsTextBoxes_KeyPress;
				_antibioticTextBoxes[i].TextChanged += AntibioticsTextBox_TextChanged;
				_antibioticTextBoxes[i].Enter += AntibioticsTextBox_Enter;
				_antibioticTextBoxes[i].Leave += AntibioticsTextBox_Leave;

				DataEntryFieldList.Add(_antibioticTextBoxes[i]);

				// DrugToField maps the 1-based drug number to its DataEntryFields index.
				dataFieldNumber = DrugToField[i + 1];
				_antibioticTextBoxes[i].Tag = dataFieldNumber; // stores the datafieldnumber of the related datafield
				FieldTextBoxNumber[dataFieldNumber] = countr;

				_antibioticLabels[i].Parent = _testMethodPanels[(int)DataEntryDrugs[i + 1].TestMethod];
				_antibioticInterpretationLabels[i].Parent = _testMethodPanels[(int)DataEntryDrugs[i + 1].TestMethod];
				_antibioticTextBoxes[i].Parent = _testMethodPanels[(int)DataEntryDrugs[i + 1].TestMethod];
				// The box has already been given its parent, so TabIndex is the panel's control
				// count with this box included.
				_antibioticTextBoxes[i].TabIndex = _antibioticTextBoxes[i].Parent.Controls.Count;
				_antibioticLabels[i].Text = DataEntryDrugs[i + 1].DrugCodeDisplay;
			}


			// Sized for the standard boxes only, so 25 boxes of which 5 are drugs give 21 slots, 0
			// to 20.
			var tempFld = new DataField[(DataEntryFieldList.Count - Information.UBound(DataEntryDrugs, 1) + 1)];
			for (int j = 1, loopTo2 = DataEntryFieldList.Count; j <= loopTo2; j++)
			{
				var found = false;

				ref var textBoxField = ref DataEntryFields[(int)Math.Round(Conversion.Val(((dynamic)DataEntryFieldList[j]).Tag))];

				// With 20 standard boxes and 5 drugs, j from 1 to 20 keeps i = j, 21 to 25 are
				// skipped, and no j reaches the third range. When the drug array's upper bound is
				// 0, both earlier ranges are empty, so every j takes the third branch with i = j.
				if (j >= 1 && j <= FirstAntibioticTextBoxNumber - 1)
				{
					// standard textboxes can be found with normal search 
					i = j;
					found = true;
				}
				else if (j >= FirstAntibioticTextBoxNumber && j <= FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1) - 1)
				{
					// antibiotic textboxes are already a part of the optionfields
					// and can be found with normal search too
				}
				else if (j >= FirstAntibioticTextBoxNumber + Information.UBound(DataEntryDrugs, 1) && j <= DataEntryFieldList.Count)
				{
					// remaining textboxes follow antibiotic textboxes
					// (textbox and datafield numbers need to be offset in this case)
					i = j - Information.UBound(DataEntryDrugs, 1);
					found = true;
				}

				if (found)
				{
					var errorCheckingType = "0";
					var emptyText1 = "";
					var emptyText2 = "";
					var emptyText3 = "";
					var emptyText4 = "";
					var flag1 = true;
					var flag2 = true;
					var flag3 = true;
					var flag4 = true;
					var isAntibiotic = false;
					// The box's field name, length, type, description and category are passed
					// together with i, tempFld and fixed default values for the remaining
					// arguments.
					modDatabaseTools.DefineDataField(ref i, ref tempFld, ref textBoxField.dbName, ref textBoxField.dbLength, ref textBoxField.dbType, ref textBoxField.Description, ref textBoxField.Category, ref errorCheckingType, ref emptyText1, ref emptyText2, ref emptyText3, ref emptyText4, ref flag1, ref flag2, ref flag3, ref flag4, ref isAntibiotic);
				}
			}


			// The array passed here was filled only for standard boxes, never for antibiotic ones.
			TextBoxFieldNumber.FindStandardFields(tempFld, 0);
		}

		private void DataEntryForm_Resize(object eventSender, EventArgs eventArgs)
		{
			{

				// resize relevant frames first, then resize contents;

				DataEntryPanel.Height = ClientSize.Height - 6;

				var validEntriesBox = ValidEntriesGroupBox;
				// The group reaches 3 pixels above the client bottom and the right edge, less a
				// margin equal to the list box's Left.
				validEntriesBox.Height = ClientSize.Height - validEntriesBox.Top - 3;
				validEntriesBox.Width = ClientSize.Width - validEntriesBox.Left - CodeValueListBox.Left;
				// The list box keeps a margin of its Left on both sides inside the group, and its
				// width is left unchanged when that result would not be positive.
				if (validEntriesBox.Width - CodeValueListBox.Left * 2 > 0)
				{
					CodeValueListBox.Width = validEntriesBox.Width - CodeValueListBox.Left * 2;
				}
				AdjustAlertListBox();

				// The grid takes the list box's top, height and width.
				CodeDataGridView.Top = CodeValueListBox.Top;
				CodeDataGridView.Height = CodeValueListBox.Height;
				CodeDataGridView.Width = CodeValueListBox.Width;
				if (CodeDataGridView.ColumnCount == 2)
				{
					// With exactly two columns the code column is fixed at 100 and the description
					// column takes the rest of GetUsableGridWidth.
					CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width = 100;
					CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].Width = CodeDataGridView.GetUsableGridWidth() - CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].Width;
				}
			}
		}

		private void CodeValueListBox_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			// Items hold a code and its meaning separated by a tab. InStr is 1-based and returns 0
			// when there is no tab, so such an item is ignored.
			var pos = Strings.InStr(CodeValueListBox.Text, "\t", CompareMethod.Binary);
			if (pos == 0) return;
			{
				// For "A\tApple", pos is 2, so the code is "A" and Mid from position 3 gives
				// "Apple".
				var codeCode = Strings.Left(CodeValueListBox.Text, pos - 1);
				var codeMeaning = Strings.Mid(CodeValueListBox.Text, pos + 1);

				UpdateFieldWithSelection(codeCode, codeMeaning);
			}
		}

		private void CodeDataGrid_NewRowSelected(object s, EventArgs e)
		{
			// While BlockCodeListSelection is set, row changes in the grid do not write into the
			// field.
			if (BlockCodeListSelection) return;
			var gridView = (DoubleBufferedDataGridView)s;
			// Nothing is passed on unless exactly one row is selected.
			if (gridView.SelectedRows.Count == 1)
			{
				var codeCode = DatabaseHelper.NullSafeString(gridView.SelectedRows[0].Cells[modConfigurationRoutines.CodeTableColumns.Code].Value);
				var codeMeaning = DatabaseHelper.NullSafeString(gridView.SelectedRows[0].Cells[modConfigurationRoutines.CodeTableColumns.Description].Value);

				UpdateFieldWithSelection(codeCode, codeMeaning);
			}
		}
	}
}
