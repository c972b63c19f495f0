/*
 * Moves a value picked in the code list or the code grid into the active field, keeps the
 * valid-entries area sized to the form, and builds the data entry controls. SetupTextBoxes sorts
 * the configured fields into ten section frames by category. It then creates a label, text box and
 * description label for each non-antibiotic field, and a label, text box and interpretation label
 * for each drug on the panel of that drug's test method. Each text box's Tag holds its field
 * index, FieldTextBoxNumber maps a field back to its box position, and DataEntryFieldList collects
 * the boxes in tab order. Both selection handlers hand a code and a description to
 * UpdateFieldWithSelection.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Dynamic;
using System.Linq;
using System.Security.Cryptography;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using static Microsoft.VisualBasic.Conversion;
using TorroTec;
using static modDatabaseTools;
using static modConfigurationRoutines;

namespace CALNEVIO
{
    internal partial class DataEntryForm : FormTemplate
	{

		/// <summary>
		/// List items carry the code and the description in one string, split at the first tab, so
		/// only tab-bearing items count as selections.
		/// </summary>
		private void CodeValueListBox_SelectedIndexChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			// Figure out the break between the code and the displayed value
			int x = Strings.InStr(CodeValueListBox.Text, "\t", Microsoft.VisualBasic.CompareMethod.Binary);
			// If the caption has no break, it's not a coded field - do nothing
			if (x == 0)
				return;
			// Split the string into a valid value and a description
			string sCode = Strings.Left(CodeValueListBox.Text, x - 1);
			// Example: for "AB\tSome text" InStr gives 3, so Left takes 2 characters ("AB") and
			// Mid starts at 4 ("Some text").
			string sSelection = Strings.Mid(CodeValueListBox.Text, x + 1);

			UpdateFieldWithSelection(sCode, sSelection);
		}

		/// <summary>
		/// Grid counterpart of the list box handler: it reads the code and description from the
		/// cells of the one selected row.
		/// </summary>
		private void CodeDataGrid_NewRowSelected(object s, EventArgs e)
		{
			// Lets code that fills or reselects rows in the grid do so without writing into the
			// field.
			if (BlockCodeListSelection) return;

			DoubleBufferedDataGridView _s = (DoubleBufferedDataGridView)s;
			// With no selected row, or with several, nothing is passed on.
			if (_s.SelectedRows.Count == 1)
			{
				// NullSafeString turns a DBNull or empty cell into a string, so
				// UpdateFieldWithSelection always gets text.
				string sCode = DatabaseHelper.NullSafeString(_s.SelectedRows[0].Cells[CodeTableColumns.Code].Value);
				string sSelection =  DatabaseHelper.NullSafeString(_s.SelectedRows[0].Cells[CodeTableColumns.Description].Value);
				
				UpdateFieldWithSelection(sCode, sSelection);
			}
		}

		/// <summary>
		/// Stretches the entry panel and the valid-entries box to the client area, and then sizes
		/// the code grid to cover exactly the list box's area.
		/// </summary>
		private void DataEntryForm_Resize(System.Object eventSender, System.EventArgs eventArgs)
		{
			DataEntryPanel.Height = ClientSize.Height - 6;

			GroupBox _argControl1 = this.ValidEntriesGroupBox;
			// Example: a client height of 600 with the group box at Top 200 gives a height of 397,
			// which leaves a 3-pixel bottom margin.
			_argControl1.Height = ClientSize.Height - _argControl1.Top - 3;
			// The list box's Left offset is reused as the right margin. For example, width 800,
			// Left 400 and offset 8 give 392.
			_argControl1.Width = ClientSize.Width - _argControl1.Left - CodeValueListBox.Left;

			// The list box keeps its left offset on both sides (392 - 16 = 376). When the group
			// box is too narrow for this, the old width stays, so it never goes to zero or below.
			if (_argControl1.Width - CodeValueListBox.Left*2 > 0)
				CodeValueListBox.Width = _argControl1.Width - CodeValueListBox.Left*2;


			AdjustAlertListBox();

			// The grid takes the list box's place, so the two controls can be swapped on the same
			// spot.
			CodeDataGridView.Top = CodeValueListBox.Top;
			CodeDataGridView.Height = CodeValueListBox.Height;
			CodeDataGridView.Width = CodeValueListBox.Width;
			// Column widths are set only once the grid holds its two columns, Code and
			// Description.
			if (CodeDataGridView.ColumnCount == 2)
			{
				CodeDataGridView.Columns[CodeTableColumns.Code].Width = 100;
				// The Code column is fixed at 100 pixels and Description fills the rest of the
				// usable grid width.
				CodeDataGridView.Columns[CodeTableColumns.Description].Width = CodeDataGridView.GetUsableGridWidth() - CodeDataGridView.Columns[CodeTableColumns.Code].Width;
			}
		}

		public System.Windows.Forms.ComboBox AntibioticPanelsComboBox;
		public System.Windows.Forms.ListBox CodeValueListBox;
		public System.Windows.Forms.GroupBox ValidEntriesGroupBox;
		public System.Windows.Forms.Panel AntibioticResultsPanel_2;
		public System.Windows.Forms.Panel AntibioticResultsPanel_1;
		public System.Windows.Forms.RadioButton EtestRadioButton;
		public System.Windows.Forms.RadioButton MicRadioButton;
		public System.Windows.Forms.RadioButton DiskRadioButton;
		public System.Windows.Forms.TextBox AntibioticsTextBox_0;
		public System.Windows.Forms.Label AntibioticsLabel_0;
		public System.Windows.Forms.Panel AntibioticResultsPanel_0;
		public System.Windows.Forms.Label AntibioticPanelsLabel;
		public System.Windows.Forms.Label DataEntryDescriptionLabel_0;
		public System.Windows.Forms.Label DataEntryLabel_0;
		public System.Windows.Forms.Panel DataEntryPanel;

		internal DoubleBufferedDataGridView CodeDataGridView;
		private Label AntibioticInterpretationLabel_0;

		/// <summary>
		/// Indexed by field number; holds the 1-based position of that field's text box among all
		/// created boxes.
		/// </summary>
		private int[] FieldTextBoxNumber { get; set; }
		private int ResultsFrame { get; set; }
		/// <summary>
		/// Count of boxes per section frame 0 to 9, including the extra GLASS origin slot in frame
		/// 6.
		/// </summary>
		private int[] TextBoxesPerFrame { get; set; }
		private int NormalTextBoxCount { get; set; }
		/// <summary>
		/// Position just past the standard boxes in DataEntryFieldList, or 0 when there are no
		/// drugs.
		/// </summary>
		private int FirstAntibioticTextBoxNumber { get; set; }
		private DataField[] DataEntryFields { get; set; }
		private Drug[] DataEntryDrugs { get; set; }
		/// <summary>
		/// Maps a 1-based drug number to its index in DataEntryFields.
		/// </summary>
		private int[] DrugToField { get; set; }

		private const string GlassOriginFieldControlName = "GLASS_Origin";
		private const string GlassOriginLabelControlName = "GLASS_Origin_Label";
		private List<GroupBox> _dataEntrySections;
		private List<Label> _standardTextBoxLabels;
		private List<TextBox> _standardTextBoxes;
		private List<Label> _codeDescriptionLabels;
		private List<Label> _antibioticLabels;
		private List<TextBox> _antibioticTextBoxes;
		private List<Label> _antibioticInterpretationLabels;
		private List<RadioButton> _testMethodOptions;
		private List<Panel> _testMethodPanels;
		private bool BlockCodeListSelection { get; set; }

		/// <summary>
		/// Row is the frame and column the 1-based slot in it, which holds the DataEntryFields
		/// index shown there.
		/// </summary>
		private int[,] _frameFieldNumbers;

		/// <summary>
		/// Determines the number of data entry details (text boxes, combo boxes) on each frame,
		/// and where each control should appear,
		/// and where normal-sized vs. antibiotic-sized boxes start.
		/// </summary>
		/// <remarks></remarks>
		private void SetupTextBoxes()
		{
			// Carries the target index into DefineDataField by reference at the end.
			int i = 0;
			TextBoxesPerFrame = new int[10];
			// DataEntryFields is 1-based (slot 0 unused), so the upper bound plus one leaves room
			// for every field in a single frame.
			_frameFieldNumbers = new int[10, DataEntryFields.GetUpperBound(0) + 1];

			// Frame is the outer loop, so each frame's slots fill in field order.
			for (int f = 0; f <= 9; f++)
			{
				int fieldCategory = -1; // Account for field categories that we're treating differently, Hidden.
				for (int j = 1; j <= DataEntryFields.GetUpperBound(0); j++)
				{
					// A null category matches a null section name through the ?? "" on both sides.
					string category = DataEntryFields[j].Category ?? "";
					if (category == (DataFieldSections.Hidden ?? ""))
						fieldCategory = -1;
					else if (category == (DataFieldSections.Origin ?? ""))
						fieldCategory = 0;
					else if (category == (DataFieldSections.Disease ?? ""))
						fieldCategory = 1;
					else if (category == (DataFieldSections.Treatment ?? ""))
						fieldCategory = 2;
					else if (category == (DataFieldSections.RiskFactors ?? ""))
						fieldCategory = 3;
					else if (category == (DataFieldSections.Location ?? ""))
						fieldCategory = 4;
					else if (category == (DataFieldSections.Farm ?? ""))
						fieldCategory = 5;
					else if (category == (DataFieldSections.Specimen ?? ""))
						fieldCategory = 6;
					else if (category == (DataFieldSections.Microscopy ?? ""))
						fieldCategory = 7;
					else if (category == (DataFieldSections.Microbiology ?? ""))
						fieldCategory = 8;
					else if (category == (DataFieldSections.Other ?? ""))
						fieldCategory = 9;
					else
						fieldCategory = 9; // Anything we don't know about goes in Other.

					// Hidden fields get -1 and never match a frame; antibiotic fields are left for
					// the drug panels. Example: a Specimen field lands in frame 6, and an unknown
					// category lands in 9.
					if (fieldCategory == f && !Misc.IsAntibioticField(DataEntryFields[j].dbName))
					{
						TextBoxesPerFrame[f] = TextBoxesPerFrame[f] + 1;
						_frameFieldNumbers[f, TextBoxesPerFrame[f]] = j;
					}
				}
			}
			if (Globals.Laboratory.GlassMode)
			{
				// Compensate for the added GLASS Origin textbox
				++TextBoxesPerFrame[6];
			}

			// The designer supplies the first label and text box of each kind, and later ones are
			// created only from the second box on.
			_standardTextBoxLabels = new List<Label>(1) { DataEntryLabel_0 }; // DataEntryLabel_0 is replicated in design, count starting at 1
			_codeDescriptionLabels = new List<Label>(1) { DataEntryDescriptionLabel_0 };

			NormalTextBoxCount = 0;
			int FieldTextBoxCount = 0;
			//Set up TextBoxFieldNumber array:
			//For each control, indicate a) the control's panel and tab location and b) the control array number of the field.

			for (int f = 0; f <= 9; f++)
			{
				// Set up the text boxes that are only field names and short
				for (int t = 1, loopTo = TextBoxesPerFrame[f]; t <= loopTo; t++)
				{
					// The extra last slot of frame 6 takes the GLASS origin controls in place of a
					// configured field, so they come after all Specimen fields.
					if (Globals.Laboratory.GlassMode && f == 6 && t == TextBoxesPerFrame[f])
					{
						// Inject the GLASS_Origin field.                                    
						{
							var withBlock1 = new Label();
							withBlock1.Name = GlassOriginLabelControlName;
							withBlock1.Text = DynamicTranslator.DataField("Infection origin");
							withBlock1.Parent = _dataEntrySections[6];
						}
						{
							// Not added to DataEntryFieldList, so it gets no field mapping.
							var originTextBox = new TextBox();
							originTextBox.Name = GlassOriginFieldControlName;
							originTextBox.ReadOnly = true;
							originTextBox.Parent = _dataEntrySections[6];
						}
					}
					else
					{
						// Both counters step together here; FieldTextBoxCount keeps counting on
						// through the antibiotic boxes.
						++NormalTextBoxCount;
						FieldTextBoxCount += 1;

						if (NormalTextBoxCount > 1)
						{
							_standardTextBoxLabels.Add(new Label());
							_standardTextBoxes.Add(new TextBox());
							_codeDescriptionLabels.Add(new Label());

							// New description labels copy the height of the previous one, so all
							// match the designer's first label.
							_codeDescriptionLabels[NormalTextBoxCount - 1].Height = _codeDescriptionLabels[NormalTextBoxCount - 2].Height;
						}

						// The list order is the tab order; the TabIndex below is the index of the
						// box just added.
						DataEntryFieldList.Add(_standardTextBoxes[NormalTextBoxCount - 1]);
						int fieldNumberMapping = _frameFieldNumbers[f, t];
						// Builds the reverse map from field index to box position alongside the
						// Tag.
						FieldTextBoxNumber[fieldNumberMapping] = FieldTextBoxCount;
						{
							var withBlock2 = _standardTextBoxes[NormalTextBoxCount - 1];
							withBlock2.Tag = fieldNumberMapping;
							_standardTextBoxes[NormalTextBoxCount - 1].TabIndex = DataEntryFieldList.Count - 1;
							withBlock2.Parent = _dataEntrySections[f];
							withBlock2.TextChanged += StandardTextBoxes_TextChanged;
							withBlock2.Enter += DataEntryTextBox_Enter;
							withBlock2.KeyPress += DataEntryTextBox_KeyPress;
							withBlock2.Leave += DataEntryTextBox_Leave;
						}
						{
							_standardTextBoxLabels[NormalTextBoxCount - 1].Parent = _dataEntrySections[f];
							var withBlock3 = _codeDescriptionLabels[NormalTextBoxCount - 1];
							withBlock3.Parent = _dataEntrySections[f];
						}
					}
				}
			}

			// This is used when looping through Drugs and DataEntryFields
			if (DataEntryDrugs.GetUpperBound(0) >= 1)
				FirstAntibioticTextBoxNumber = DataEntryFieldList.Count + 1;
			else
				FirstAntibioticTextBoxNumber = 0;

			// The antibiotic panel picker and the three test method panels are all placed in the
			// results frame.
			AntibioticPanelsLabel.Parent = _dataEntrySections[ResultsFrame];
			AntibioticPanelsComboBox.Parent = _dataEntrySections[ResultsFrame];

			//Set up the antibiotic tables
			_testMethodOptions = new List<RadioButton>(3) { DiskRadioButton, MicRadioButton, EtestRadioButton};
			// Index order 0 = disk, 1 = MIC, 2 = Etest is the order a drug's TestMethod value
			// indexes below.
			_testMethodPanels = new List<Panel>(3) { AntibioticResultsPanel_0, AntibioticResultsPanel_1, AntibioticResultsPanel_2};
			for (int i_ = 0; i_ <= 2; i_++)
			{
				{
					var withBlock5 = _testMethodOptions[i_];
					withBlock5.Parent = _dataEntrySections[ResultsFrame];
				}
				{
					var withBlock6 = _testMethodPanels[i_];
					withBlock6.Parent = _dataEntrySections[ResultsFrame];
				}
				_testMethodOptions[i_].CheckedChanged += TestMethodOptions_CheckedChanged;
			}
			_antibioticLabels = new List<Label>(1) { AntibioticsLabel_0 };
			_antibioticTextBoxes = new List<TextBox>(1) { AntibioticsTextBox_0 };
			_antibioticInterpretationLabels = new List<Label>(1) { AntibioticInterpretationLabel_0 };

			// Drugs are 1-based, so box j serves drug j + 1, and the first drug reuses the
			// designer's controls.
			for (int j = 0, loopTo1 = DataEntryDrugs.GetUpperBound(0) - 1; j <= loopTo1; j++)
			{
				++FieldTextBoxCount;

				// Set up a whole bunch of text boxes...
				if (j > 0)
				{
					// Create a new control in first position
					_antibioticLabels.Add(new Label());
					// New antibiotic controls copy size and look from the previous ones, so the
					// designer's controls set the pattern.
					_antibioticLabels[j].Height = _antibioticLabels[j - 1].Height;
					_antibioticInterpretationLabels.Add(new Label());
					{
						var withBlock9 = _antibioticInterpretationLabels[j];
						withBlock9.AutoSize = _antibioticInterpretationLabels[j - 1].AutoSize;
						withBlock9.Height = _antibioticInterpretationLabels[j - 1].Height;
						withBlock9.Width = _antibioticInterpretationLabels[j - 1].Width;
						withBlock9.BackColor = _antibioticInterpretationLabels[j - 1].BackColor;
						withBlock9.BorderStyle = _antibioticInterpretationLabels[j - 1].BorderStyle;
					}
					_antibioticTextBoxes.Add(new TextBox());
					_antibioticTextBoxes[j].Height = _antibioticTextBoxes[j - 1].Height;
					_antibioticTextBoxes[j].Width = _antibioticTextBoxes[j - 1].Width;
					_antibioticTextBoxes[j].Name = $"_txtAntibiotics_{j}";
				}

				_antibioticTextBoxes[j].KeyPress += AntibioticsTextBoxes_KeyPress;
				_antibioticTextBoxes[j].TextChanged += AntibioticsTextBox_TextChanged;
				_antibioticTextBoxes[j].Enter += AntibioticsTextBox_Enter;
				_antibioticTextBoxes[j].Leave += AntibioticsTextBox_Leave;

				DataEntryFieldList.Add(_antibioticTextBoxes[j]);

				// The Tag holds the drug's field index, not the drug number, so lookups by Tag
				// reach DataEntryFields directly.
				int fieldIndex = DrugToField[j + 1];
				_antibioticTextBoxes[j].Tag = fieldIndex;
				FieldTextBoxNumber[fieldIndex] = FieldTextBoxCount;

				// TestMethod cast to int picks the panel, so it must be 0, 1 or 2.
				_antibioticLabels[j].Parent = _testMethodPanels[(int)DataEntryDrugs[j + 1].TestMethod];
				_antibioticInterpretationLabels[j].Parent = _testMethodPanels[(int)DataEntryDrugs[j + 1].TestMethod];
				_antibioticTextBoxes[j].Parent = _testMethodPanels[(int)DataEntryDrugs[j + 1].TestMethod];
				// Taken after the box is added to its panel, so tab order within each panel
				// follows drug order.
				_antibioticTextBoxes[j].TabIndex = _antibioticTextBoxes[j].Parent.Controls.Count;

				_antibioticLabels[j].Text = DataEntryDrugs[j + 1].DrugCodeDisplay;
			}

			// Need this for finding out what codes to use for each control
			DataField[] tmpDataEntryFields = new DataField[DataEntryFieldList.Count - DataEntryDrugs.GetUpperBound(0) + 1];

			// Index 0 is skipped; each remaining box is classed by its position in
			// DataEntryFieldList.
			for (int i_ = 1, loopTo2 = DataEntryFieldList.Count - 1; i_ <= loopTo2; i_++)
			{
				// Find the control array member that belongs at the respective place in the
				// user-configured data entry screen.

				bool TakeIt = false;
				// Val parses the numeric Tag. As a ref local, x is the DataEntryFields element
				// itself, so the ref arguments below can change that element.
				ref DataField x = ref DataEntryFields[(int)Math.Round(Conversion.Val(DataEntryFieldList[i_].Tag))];
				// Using DataEntryFieldList(), i.e., include control for the antibiotic ID.

				if (i_ >= 1 && i_ <= FirstAntibioticTextBoxNumber - 1)
				{
					// Element comes from normal textboxes
					i = i_;
					TakeIt = true;
				}
				else if (i_ >= FirstAntibioticTextBoxNumber && i_ <= FirstAntibioticTextBoxNumber + DataEntryDrugs.GetUpperBound(0) - 1)
				{
					// No action
				}
				else if (i_ >= FirstAntibioticTextBoxNumber + DataEntryDrugs.GetUpperBound(0) && i_ <= DataEntryFieldList.Count)
				{
					// Element comes from antibiotic textboxes
					// Need to adjust array index because DataEntryFields(id) does not include the
					// antibiotic textbox controls.
					i = i_ - DataEntryDrugs.GetUpperBound(0);
					TakeIt = true;
				}

				// Boxes inside the antibiotic range are passed over; the others are copied into
				// tmpDataEntryFields at index i with default flags.
				if (TakeIt)
				{
					int p = 0;
					string ct = p.ToString();
					string df = string.Empty;
					string @do = string.Empty;
					string dt = string.Empty;
					string ev = string.Empty;
					bool ex = true;
					bool fv = true;
					bool gb = true;
					bool id = true;
					bool _ref = false;
					DefineDataField(ref i, ref tmpDataEntryFields, ref x.dbName, ref x.dbLength, ref x.dbType, ref x.Description, ref x.Category, ref ct, ref df, ref @do, ref dt, ref ev, ref ex, ref fv, ref gb, ref id, ref _ref);
				}
			}
			// The rebuilt array, which has no antibiotic entries, is what determines the standard
			// fields.
			TextBoxFieldNumber.FindStandardFields(tmpDataEntryFields, 0);
		}
	}
}
