/*
 * Edits the species-specific antibiotic breakpoints for one test method, either disk or a non-disk
 * method such as MIC. The constructor copies the matching entries from the global
 * s_configFileSpeciesSpecificBreakpoints array into a DataTable of raw codes. A setup routine then
 * replaces those codes with translated descriptions and records each code and description pair in
 * a dictionary, and the filter combo boxes are filled from those dictionaries. When a breakpoint
 * cell is edited, the value is normalized through CheckBreakpoints and DisplayBreakpoints, and new
 * text typed into a code column is registered as its own code. OK maps the descriptions back to
 * codes, rebuilds the global array from the grid rows plus the entries of other test methods, and
 * closes; Cancel closes without writing anything back.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using static CALNEVIO.Globals;
using static CALNEVIO.modConfigurationRoutines;
using static TorroTec.DatabaseHelper;
using static TorroTec.DynamicTranslator;
using static TorroTec.FormHelper;
using Drug = TorroTec.Drug;
using Resources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    
	/// <summary>
	/// Form for maintaining species specific antibiotic breakpoints for both disk and mic
	/// </summary>
	internal partial class OrganismSpecificBreakpoints : FormTemplate
	{
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="testMethod_">Test method, either disk or mic</param>
		public OrganismSpecificBreakpoints(Drug.TestCodes testMethod_) : base()
		{
			// initialize the form
			InitializeComponent();

			// TestMethod is set before anything else because the column set, the row selection,
			// the setup routine, the resize routine and the cell change handler all branch on it.
			TestMethod = testMethod_;

            // populate the base table
            if (TestMethod == Drug.TestCodes.Disk)
            {
                SpeciesSpecificData.Columns.AddRange(new DataColumn[] {
                    new DataColumn(HeaderColumnNames.Organism,          typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.SiteOfInfection,   typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.BreakpointType,    typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.Host,              typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.Antibiotic,        typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.TestMethod,        typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.ResistantColumn,   typeof(string)) { MaxLength = 2 },
                    new DataColumn(HeaderColumnNames.IntermediateColumn,typeof(string)) { MaxLength = 7 },
                    new DataColumn(HeaderColumnNames.SusceptibleColumn, typeof(string)) { MaxLength = 2 }
                    });
            }
            else
            {
                // Any non-disk method gets only S followed by R, with no intermediate column.
                // DisplayGrid_CellValueChanged treats S as the first breakpoint column and R as
                // the one right after it, so swapping these columns would break that handler.
                SpeciesSpecificData.Columns.AddRange(new DataColumn[] {
                    new DataColumn(HeaderColumnNames.Organism,          typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.SiteOfInfection,   typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.BreakpointType,    typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.Host,              typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.Antibiotic,        typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.TestMethod,        typeof(string)) { MaxLength = 255 },
                    new DataColumn(HeaderColumnNames.SusceptibleColumn, typeof(string)) { MaxLength = 6 },
                    new DataColumn(HeaderColumnNames.ResistantColumn,   typeof(string)) { MaxLength = 5 }
                    });
            }

            // read drug codes and test methods used in defining breakpoints
            for (int i = 1, loopTo = Information.UBound(s_configFileSpeciesSpecificBreakpoints, 1); i <= loopTo; i++)
            {
                // Index 0 of the global array is skipped because OkButton_Click reserves it for a
                // default. An entry is loaded only when its drug's test method, mapped through
                // s_mic, equals this form's TestMethod; every other entry is left for
                // OkButton_Click to carry over unchanged.
                if (s_mic[(int)s_labDrugs[s_configFileSpeciesSpecificBreakpoints[i].DrugNumber].TestMethod] == (int)TestMethod)
                {
                    // DisplayBreakpoints fills these three strings by reference; the intermediate
                    // text is stored only in the disk table.
                    string theSusceptibleColumn = string.Empty;
                    string theIntermediateColumn = string.Empty;
                    string theResistantColumn = string.Empty;

                    DataRow speciesSpecificDatarow = SpeciesSpecificData.NewRow();
                    // x is a ref local to the array element, so LowSpecial and HighSpecial are
                    // passed by reference straight from the stored struct.
                    ref SpecialBreakpoint x = ref s_configFileSpeciesSpecificBreakpoints[i];
                    // At this point the cells hold raw codes, namely the organism code and the
                    // drug number. SetupDiskTable or SetupMicETestTable replaces them with
                    // translated descriptions after binding.
                    speciesSpecificDatarow[HeaderColumnNames.Organism] = x.OrganismCode;
                    speciesSpecificDatarow[HeaderColumnNames.SiteOfInfection] = x.SiteOfInfection;
                    // DrugNumber goes into a string column, so both setup routines parse it back
                    // with int.Parse to index s_labDrugs.
                    speciesSpecificDatarow[HeaderColumnNames.Antibiotic] = x.DrugNumber;
                    speciesSpecificDatarow[HeaderColumnNames.BreakpointType] = x.BreakpointType;
                    speciesSpecificDatarow[HeaderColumnNames.Host] = x.Host;
                    // The test method text comes from the drug's own test method, indexed into
                    // s_testMethodTextShort, and not from the form's TestMethod.
                    speciesSpecificDatarow[HeaderColumnNames.TestMethod] = s_testMethodTextShort[(int)s_labDrugs[x.DrugNumber].TestMethod];
                    // The argument positions decide which text goes to which column: the fourth
                    // output is the resistant text, the fifth the intermediate text and the sixth
                    // the susceptible text. DisplayGrid_CellValueChanged depends on these same
                    // positions.
                    DisplayBreakpoints(TestMethod, ref x.LowSpecial, ref x.HighSpecial, ref theResistantColumn, ref theIntermediateColumn, ref theSusceptibleColumn);
                    speciesSpecificDatarow[HeaderColumnNames.ResistantColumn] = theResistantColumn;
                    // Only the disk table has an intermediate column; writing that column name
                    // into a MIC row would throw, because a DataRow rejects unknown column names.
                    if (TestMethod == Drug.TestCodes.Disk)
                        speciesSpecificDatarow[HeaderColumnNames.IntermediateColumn] = theIntermediateColumn;
                    speciesSpecificDatarow[HeaderColumnNames.SusceptibleColumn] = theSusceptibleColumn;
                    SpeciesSpecificData.Rows.Add(speciesSpecificDatarow);
                }
            }

            // Binding through a BindingSource gives FilteringHandler a Filter property to set. The
            // grid generates its columns from the table here, in the table's column order.
            DataGridBindingSource.DataSource = SpeciesSpecificData;
            DisplayGrid.DataSource = DataGridBindingSource;

            // The setup routine must run after binding because it walks the generated grid columns
            // and rows and rewrites cell values in place.
            if (TestMethod == Drug.TestCodes.Disk)
            {
                SetupDiskTable();
            }
            else
            {
                SetupMicETestTable();
            }
            // Under Mono the grid is already editing its first cell here; its editor must show the description
            // written above, or ending the edit writes the code back.
            DisplayGrid.RefreshEdit();

            // The filters are filled only after setup, because the dictionaries they read are
            // built while setup translates the cells.
            PopulateFilters();
            // The flag is set last so that DisplayGrid_CellValueChanged and the resize routines do
            // nothing during construction, when setup's own cell rewrites would otherwise trigger
            // them.
            FormInitialized = true;
        }

        /// <summary>
        /// Set once in the constructor; it selects the disk or non-disk layout everywhere in the
        /// class.
        /// </summary>
        private Drug.TestCodes TestMethod { get; set; }
        /// <summary>
        /// Gates DisplayGrid_CellValueChanged and the resize routines. The change handler also
        /// clears it briefly while writing recomputed breakpoint cells, so those writes do not
        /// re-run its logic.
        /// </summary>
        private bool FormInitialized { get; set; }
        /// <summary>
        /// Backing table for the grid. After setup its cells hold translated descriptions, and
        /// OkButton_Click reads it to rebuild the global array.
        /// </summary>
        private DataTable SpeciesSpecificData { get; set; } = new DataTable();
        /// <summary>
        /// Sits between the table and the grid so that FilteringHandler can set or remove a row
        /// filter.
        /// </summary>
        private BindingSource DataGridBindingSource { get; set; } = new BindingSource();

        /// <summary>
        /// Maps each organism code to its translated description. It is filled during setup, by
        /// AddButton_Click, and with identity pairs for organisms typed into the grid. GetCodeValue
        /// searches it by value to recover the code when OK is pressed.
        /// </summary>
        private readonly Dictionary<string, string> _organismCodes = new Dictionary<string, string>();
        /// <summary>
        /// Site-of-infection text is never translated, so every entry maps a value to itself. It
        /// feeds the site filter and lets GetCodeValue accept known sites.
        /// </summary>
        private readonly Dictionary<string, string> _infectionSiteCodes = new Dictionary<string, string>();
        /// <summary>
        /// Maps the drug number, as text, to the translated drug name. OkButton_Click turns the
        /// name back into that number with GetCodeValue and int.TryParse.
        /// </summary>
        private readonly Dictionary<string, string> _drugCodes = new Dictionary<string, string>();
        /// <summary>
        /// Fixed keys accepted in the test method column, paired with their resource texts.
        /// DisplayGrid_CellValueChanged checks edits against the keys, and the test method filter
        /// shows the texts.
        /// </summary>
        private readonly Dictionary<string, string> _testMethods = new Dictionary<string, string> 
        { 
            { "Disk",   Resources.Disk },
            { "MIC",    Resources.MIC },
            { "ETest",  Resources.Etest },
        };
        /// <summary>
        /// Maps a stored breakpoint type to its displayed text. Only "Human" is translated; every
        /// other type maps to itself. OkButton_Click searches it by value to restore the stored
        /// form.
        /// </summary>
        private readonly Dictionary<string, string> _breakpointTypes = new Dictionary<string, string>();

        /// <summary>
        /// Apply translated texts to the form's controls
        /// </summary>
        protected override void ApplyTranslations()
        {
            // Replaces the fixed English captions of the buttons, labels and window with resource
            // strings. The grid headers are set separately by the setup routines.
            Cancel_Button.Text = Resources.Cancel1;
            AddButton.Text = Resources.Add1;
            DeleteButton.Text = Resources.Delete1;
            OkButton.Text = Resources.OK1;
            MakeAnyNecessaryChangesLabel.Text = Resources.MakeAnyNecessaryChanges;
            MakeAnyNecessaryChanges2Label.Text = Resources.ToAddAdditionalSpeciesOrAntibioticsSelectAdd;
            CompareTheBreakpointsLabel.Text = Resources.CompareTheBreakpointsDefinedByCALNEVIOToTheBreakpointsUsedInYourLaboratory;
            OrganismFilterLabel.Text = Resources.Organism;
            SiteOfInfectionLabel.Text = Resources.SiteOfInfection;
            AbxFilterLabel.Text = Resources.Antibiotic;
            BreakpointTypeFilterLabel.Text = Resources.BreakpointType;
            TestMethodFilterLabel.Text = Resources.TestMethod;
            Text = Resources.SpeciesSpecificBreakpoints;
        }

		private void LoadForm(object s, EventArgs e)
		{
            // Sizes the columns once the form loads. By then the constructor has set
            // FormInitialized, so the resize routine runs; Resize events raised earlier were
            // ignored.
            ResizeGridColumns(null, null);
		}

        /// <summary>
        /// set up the table of Disk breakpoints for Display
        /// </summary>
        private void SetupDiskTable()
        {
            // add abx standard names, labels, and default widths for display grid and defaults for the table
            for (int i = 0, loopTo = DisplayGrid.Columns.Count - 1; i <= loopTo; i++)
            {
                // Works column by column: every row's cell in this column is rewritten if the
                // column holds a code, and then the column's header, style and input limit are
                // set.
                var column = DisplayGrid.Columns[i];

                // change any values that need changing
                // begin with the first row so an error on one cell doesn't prevent updates of the entire row
                foreach (DataGridViewRow rw in DisplayGrid.Rows)
                {
                    // check whether value is empty before switch is executed
                    if (rw.Cells[i].Value is not null)
                    {
                        // The disk setup skips null and empty cells before the switch, so empty
                        // codes never enter the dictionaries.
                        string rawValue = rw.Cells[i].Value.ToString();

                        if (!string.IsNullOrEmpty(rawValue))
                        {
                            switch (column.Name ?? "")
                            {
                                case var @case when @case == (HeaderColumnNames.Organism ?? ""):
                                    {
                                        // Each organism code is translated once and cached. Later
                                        // rows with the same code reuse the stored description
                                        // instead of calling the translator again.
                                        if (!_organismCodes.ContainsKey(rawValue))
                                        {
                                            _organismCodes.Add(rawValue, Organism(modConfigurationRoutines.MatchOrganismCodeQuick(rawValue)));
                                        }

                                        // The cell now shows the description instead of the code;
                                        // OkButton_Click needs _organismCodes to turn it back.
                                        rw.Cells[i].Value = _organismCodes[rawValue];
                                        break;
                                    }

                                case var case1 when case1 == (HeaderColumnNames.SiteOfInfection ?? ""):
                                    {
                                        if (!_infectionSiteCodes.ContainsKey(rawValue))
                                        {
                                            // Sites are kept as entered, so the cell is not
                                            // changed; only an identity pair is recorded for the
                                            // filter.
                                            _infectionSiteCodes.Add(rawValue, rawValue);
                                        }
                                        break;
                                    }

                                case var case2 when case2 == (HeaderColumnNames.Antibiotic ?? ""):
                                    {
                                        // get the drug name from the record. it's stored as a number
                                        int drugIdx = int.Parse(NullSafeString(rw.Cells[i].Value));
                                        // The parsed drug number indexes s_labDrugs, so this
                                        // column must hold an integer at setup time, or int.Parse
                                        // throws. The dictionary is keyed by the raw text of the
                                        // number.
                                        if (!_drugCodes.ContainsKey(rawValue))
                                        {
                                            _drugCodes.Add(rawValue, Antibiotic(s_labDrugs[drugIdx].DrugNameComplete));
                                        }

                                        // The drug number in the cell is replaced by the
                                        // translated complete drug name.
                                        rw.Cells[i].Value = _drugCodes[rawValue];
                                        break;
                                    }

                                case var case3 when case3 == (HeaderColumnNames.BreakpointType ?? ""):
                                    {
                                        var bpType = NullSafeString(rw.Cells[i].Value);
                                        // Only the exact text "Human" gets a translated display;
                                        // any other breakpoint type is shown and recorded
                                        // unchanged.
                                        var translatedBreakpointType = bpType == "Human"
                                            ? Resources.Human
                                            : bpType;
                                        // An empty type stays empty and is not recorded, so the
                                        // breakpoint type filter gets no blank entry.
                                        if (!string.IsNullOrEmpty(bpType))
                                        {
                                            if (!_breakpointTypes.ContainsKey(bpType))
                                            {
                                                _breakpointTypes.Add(bpType, translatedBreakpointType);
                                            }

                                            rw.Cells[i].Value = translatedBreakpointType;
                                        }
                                        break;
                                    }
                            }
                        }
                    }
                }

                // The header alignment is set for every column, including any that the switch
                // below does not name.
                column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;

                if (column.ValueType == typeof(string))
                {
                    DataGridViewTextBoxColumn textBoxColumn = (DataGridViewTextBoxColumn)DisplayGrid.Columns[i];
                    textBoxColumn.MaxInputLength = SpeciesSpecificData.Columns[i].MaxLength;
                }

                switch (DisplayGrid.Columns[i].Name ?? "")
                {
                    case var case4 when case4 == (HeaderColumnNames.Organism ?? ""):
                        {
                            column.HeaderText = Resources.Organism;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            // Organism and antibiotic cells hold descriptions that must match a
                            // dictionary value when OK is pressed, so the user cannot edit them.
                            // The test method column below is also read-only.
                            column.ReadOnly = true;
                            break;
                        }

                    case var case5 when case5 == (HeaderColumnNames.SiteOfInfection ?? ""):
                        {
                            // Site, host, breakpoint type and the breakpoint columns stay
                            // editable. DisplayGrid_CellValueChanged registers new site and type
                            // texts.
                            column.HeaderText = Resources.SiteOfInfection;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            break;
                        }

                    case var case6 when case6 == (HeaderColumnNames.Host ?? ""):
                        {
                            column.HeaderText = Resources.Host;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            break;
                        }

                    case var case7 when case7 == (HeaderColumnNames.BreakpointType ?? ""):
                        {
                            column.HeaderText = Resources.BreakpointType;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            break;
                        }

                    case var case8 when case8 == (HeaderColumnNames.Antibiotic ?? ""):
                        {
                            column.HeaderText = Resources.Antibiotic;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            column.ReadOnly = true;
                            break;
                        }

                    case var case9 when case9 == (HeaderColumnNames.TestMethod ?? ""):
                        {
                            column.HeaderText = Resources.TestMethod;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            column.ReadOnly = true;
                            break;
                        }

                    case var case10 when case10 == (HeaderColumnNames.ResistantColumn ?? ""):
                        {
                            // The disk headers read R <= and S >=, the reverse of the comparison
                            // signs on the MIC table's S and R headers.
                            column.HeaderText = Resources.R + "<=";
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            break;
                        }

                    case var case11 when case11 == (HeaderColumnNames.IntermediateColumn ?? ""):
                        {
                            column.HeaderText = Resources.I;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            break;
                        }

                    case var case12 when case12 == (HeaderColumnNames.SusceptibleColumn ?? ""):
                        {
                            column.HeaderText = Resources.S + ">=";
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            break;
                        }
                }
            }
		}

        /// <summary>
        /// Widen columns with data, narrow other columns.
        /// </summary>
        private void ResizeDiskColumns()
        {
            // Resize can fire during InitializeComponent, before the grid has these named columns;
            // the flag turns those calls into no-ops.
            if (FormInitialized)
            {
                // Widths are fractions of the usable width: organism 1/4; site, host and
                // breakpoint type 1/10 each; antibiotic 2/10; test method 7/100; R and I 6/100
                // each. S takes whatever is left, so rounding losses end up there. With 1000
                // pixels S gets 1000-250-500-70-120 = 60; with 1005 pixels it gets
                // 1005-251-500-70-120 = 64.
                int usableGridSpace = DisplayGrid.GetUsableGridWidth();
                int organismWidth = usableGridSpace/4;
                int otherColumnsWidth = usableGridSpace/10;
                int methodWidth = (int)((double)usableGridSpace*7/100);
                int breakpointWidth = (int)((double)usableGridSpace*6/100);
                DisplayGrid.Columns[HeaderColumnNames.Organism].Width = organismWidth;
                DisplayGrid.Columns[HeaderColumnNames.SiteOfInfection].Width = otherColumnsWidth;
                DisplayGrid.Columns[HeaderColumnNames.Host].Width = otherColumnsWidth;
                DisplayGrid.Columns[HeaderColumnNames.BreakpointType].Width = otherColumnsWidth;
                DisplayGrid.Columns[HeaderColumnNames.Antibiotic].Width = otherColumnsWidth*2;
                DisplayGrid.Columns[HeaderColumnNames.TestMethod].Width = methodWidth;
                DisplayGrid.Columns[HeaderColumnNames.ResistantColumn].Width = breakpointWidth;
                DisplayGrid.Columns[HeaderColumnNames.IntermediateColumn].Width = breakpointWidth;
                // The factor 5 covers site, host and breakpoint type plus the antibiotic column's
                // double width.
                DisplayGrid.Columns[HeaderColumnNames.SusceptibleColumn].Width = usableGridSpace - organismWidth
                                                                                 - otherColumnsWidth * 5
                                                                                 - methodWidth - breakpointWidth * 2;
            }
        }

        /// <summary>
        /// set up the table of MIC breakpoints for Display
        /// </summary>
        private void SetupMicETestTable()
        {
            // add abx standard names, labels, and default widths for display grid and defaults for the table
            for (int i = 0, loopTo = DisplayGrid.Columns.Count - 1; i <= loopTo; i++)
            {
                // The same column-by-column pass as SetupDiskTable, except that the character
                // limit is set before the rows are rewritten.
                var column = DisplayGrid.Columns[i];

                if (column.ValueType == typeof(string))
                {
                    DataGridViewTextBoxColumn textBoxColumn = (DataGridViewTextBoxColumn)DisplayGrid.Columns[i];
                    textBoxColumn.MaxInputLength = SpeciesSpecificData.Columns[i].MaxLength;
                }

                // change any values that need changing
                // begin with the first row so an error on one cell doesn't prevent updates of the entire row
                foreach (DataGridViewRow rw in DisplayGrid.Rows)
                {
                    // skip if cell value is empty
                    if (!rw.Cells[i].Value.Equals(""))
                    {
                        switch (DisplayGrid.Columns[i].Name ?? "")
                        {
                            case var case1 when case1 == (HeaderColumnNames.Organism ?? ""):
                                {
                                    // Only empty-string cells are skipped before the switch. The
                                    // organism, site and breakpoint type cases check for empty
                                    // text again after NullSafeString.
                                    string rawValue = NullSafeString(rw.Cells[i].Value);
                                    // The translation is computed for every row, but the
                                    // dictionary keeps only the first pair for each code.
                                    string translatedOrganism = Organism(modConfigurationRoutines.MatchOrganismCodeQuick(rawValue));
                                    if (!string.IsNullOrEmpty(rawValue))
                                    {
                                        if (!_organismCodes.ContainsKey(rawValue))
                                        {
                                            _organismCodes.Add(rawValue, translatedOrganism);
                                        }

                                        rw.Cells[i].Value = translatedOrganism;
                                    }
                                    break;
                                }

                            case var case2 when case2 == (HeaderColumnNames.SiteOfInfection ?? ""):
                                {
                                    string rawValue = NullSafeString(rw.Cells[i].Value);
                                    // Sites stay untranslated; a non-empty one is recorded as an
                                    // identity pair for the filter.
                                    if (!string.IsNullOrEmpty(rawValue) && !_infectionSiteCodes.ContainsKey(rawValue))
                                    {
                                        _infectionSiteCodes.Add(rawValue, rawValue);
                                    }
                                    break;
                                }

                            case var case3 when case3 == (HeaderColumnNames.Antibiotic ?? ""):
                                {
                                    // get the drug name from the record. it's stored as a number
                                    string rawValue = NullSafeString(rw.Cells[i].Value);
                                    // The drug number must parse as an integer; it indexes
                                    // s_labDrugs to get the complete drug name.
                                    var drugIdx = int.Parse(rawValue);
                                    var translatedAntibiotic = Antibiotic(s_labDrugs[drugIdx].DrugNameComplete);
                                    if (!_drugCodes.ContainsKey(rawValue))
                                    {
                                        _drugCodes.Add(rawValue, translatedAntibiotic);
                                    }

                                    // From here on the cell shows the translated drug name.
                                    rw.Cells[i].Value = translatedAntibiotic;
                                    break;
                                }

                            case var case4 when case4 == (HeaderColumnNames.BreakpointType ?? ""):
                                {
                                    var rawValue = NullSafeString(rw.Cells[i].Value);
                                    // As in the disk setup, only "Human" is translated.
                                    var translatedBreakpointType = rawValue == "Human"
                                        ? Resources.Human
                                        : rawValue;
                                    if (!string.IsNullOrEmpty(rawValue))
                                    {
                                        if (!_breakpointTypes.ContainsKey(rawValue))
                                        {
                                            _breakpointTypes.Add(rawValue, translatedBreakpointType);
                                        }

                                        rw.Cells[i].Value = translatedBreakpointType;
                                    }
                                    break;
                                }
                        }
                    }
                }

                column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;

                switch (DisplayGrid.Columns[i].Name ?? "")
                {
                    case var case5 when case5 == (HeaderColumnNames.Organism ?? ""):
                        {
                            column.HeaderText = Resources.Organism;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            column.ReadOnly = true;
                            break;
                        }

                    case var case6 when case6 == (HeaderColumnNames.SiteOfInfection ?? ""):
                        {
                            column.HeaderText = Resources.SiteOfInfection;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            break;
                        }

                    case var case7 when case7 == (HeaderColumnNames.Host ?? ""):
                        {
                            column.HeaderText = Resources.Host;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            break;
                        }

                    case var case8 when case8 == (HeaderColumnNames.BreakpointType ?? ""):
                        {
                            column.HeaderText = Resources.BreakpointType;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            break;
                        }

                    case var case9 when case9 == (HeaderColumnNames.Antibiotic ?? ""):
                        {
                            column.HeaderText = Resources.Antibiotic;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
                            column.ReadOnly = true;
                            break;
                        }

                    case var case10 when case10 == (HeaderColumnNames.TestMethod ?? ""):
                        {
                            column.HeaderText = Resources.TestMethod;
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            column.ReadOnly = true;
                            break;
                        }

                    case var case11 when case11 == (HeaderColumnNames.SusceptibleColumn ?? ""):
                        {
                            // The MIC headers read S <= and R >=, matching the column order of S
                            // followed by R.
                            column.HeaderText = Resources.S + "<=";
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            break;
                        }

                    case var case12 when case12 == (HeaderColumnNames.ResistantColumn ?? ""):
                        {
                            column.HeaderText = Resources.R + ">=";
                            column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                            break;
                        }
                }
            }
		}

        /// <summary>
        /// Widen columns with data, narrow other columns.
        /// </summary>
        private void ResizeMicColumns()
        {
            // As in the disk version, the routine does nothing until construction has finished.
            if (FormInitialized)
            {
                // Organism and antibiotic get 1/4 each; site, breakpoint type and host 1/10 each;
                // test method and S 7/100 each; R takes the rest. With 1000 pixels,
                // 250+250+300+70+70 = 940, so R gets 60.
                int usableGridSpace = DisplayGrid.GetUsableGridWidth();
                int organismWidth = usableGridSpace / 4;
                int otherColumnsWidth = usableGridSpace/10;
                int breakpointWidth = (int)((double)usableGridSpace*7/100);
                DisplayGrid.Columns[HeaderColumnNames.Organism].Width = organismWidth;
                DisplayGrid.Columns[HeaderColumnNames.SiteOfInfection].Width = otherColumnsWidth;
                DisplayGrid.Columns[HeaderColumnNames.BreakpointType].Width = otherColumnsWidth;
                DisplayGrid.Columns[HeaderColumnNames.Host].Width = otherColumnsWidth;
                DisplayGrid.Columns[HeaderColumnNames.Antibiotic].Width = organismWidth;
                DisplayGrid.Columns[HeaderColumnNames.TestMethod].Width = breakpointWidth;
                DisplayGrid.Columns[HeaderColumnNames.SusceptibleColumn].Width = breakpointWidth;
                // The subtraction covers both quarter-width columns, the three tenth-width columns
                // and the two 7/100 columns.
                DisplayGrid.Columns[HeaderColumnNames.ResistantColumn].Width = usableGridSpace - 2 * organismWidth
                                                                               - 3 * otherColumnsWidth
                                                                               - 2 * breakpointWidth;
            }
        }

        /// <summary>
        /// Populates filters after table is fully loaded
        /// </summary>
        private void PopulateFilters() {
            // Each filter is rebuilt from its dictionary. The test method filter uses the fixed
            // _testMethods table rather than values found in the rows.
            PopulateIndividualFilter(OrganismFilter, _organismCodes);
            PopulateIndividualFilter(SiteOfInfectionFilter, _infectionSiteCodes);
            PopulateIndividualFilter(AbxFilter, _drugCodes);
            PopulateIndividualFilter(TestMethodFilter, _testMethods);
            PopulateIndividualFilter(BreakpointTypeFilter, _breakpointTypes);
        }

        /// <summary>
        /// Populates individual filter
        /// </summary>
        /// <param name="filter">Filter combobox</param>
        /// <param name="values">Dictionary with values for filter</param>
        private void PopulateIndividualFilter(ComboBox filter, Dictionary<string, string> values)
        {
            // Clearing first lets this run again on a filled box; any earlier selection is lost.
            filter.Items.Clear();
            // The All entry has an empty value, which FilteringHandler reads as no condition for
            // this column.
            var allValues = new KeyValuePair<string, string>(Resources.All, string.Empty);
            filter.Items.Add(allValues);
            // Entries are sorted by description, and each item carries the description as both
            // display text and value, because the grid cells hold descriptions, not codes. Two
            // codes that share one description produce two identical items.
            var sortedValues = values.ToList().OrderBy(k => k.Value);
            foreach (var val in sortedValues)
            {
                var newFilterValue = new KeyValuePair<string, string>(val.Value, val.Value);
                filter.Items.Add(newFilterValue);
            }
            // Items are KeyValuePair structs, so Key is displayed and Value is the part
            // FilteringHandler reads from SelectedItem.
            filter.DisplayMember = "Key";
            filter.ValueMember = "Value";
            // The All entry starts selected, so the grid opens unfiltered.
            filter.SelectedItem = allValues;
        }

        /// <summary>
        /// Filtering handler. Applies filters to the table based on selection
        /// </summary>
        private void FilteringHandler(object s, EventArgs e)
        {
            // Handles all five combo boxes and rebuilds the whole filter from every one of them,
            // so it does not matter which box changed.
            var filterParams = new List<string>();

            var orgFilter = OrganismFilter.SelectedItem;
            if (orgFilter is not null)
            {
                // Every item added to these boxes in this class is a KeyValuePair<string, string>,
                // so this unboxing cast matches.
                var orgFilterKvp = (KeyValuePair<string, string>)orgFilter;
                if (!string.IsNullOrWhiteSpace(orgFilterKvp.Value))
                {
                    // Builds a DataView filter expression. Single quotes in the value are doubled
                    // so the literal stays closed; for example, A'B becomes ORGANISM = 'A''B'.
                    filterParams.Add($"{HeaderColumnNames.Organism} = '{orgFilterKvp.Value.Replace("'", "''")}'");
                }
            }

            var siteOfInfectionFilter = SiteOfInfectionFilter.SelectedItem;
            if (siteOfInfectionFilter is not null)
            {
                var soiFilterKvp = (KeyValuePair<string, string>)siteOfInfectionFilter;
                if (!string.IsNullOrWhiteSpace(soiFilterKvp.Value))
                {
                    filterParams.Add($"{HeaderColumnNames.SiteOfInfection} = '{soiFilterKvp.Value.Replace("'", "''")}'");
                }
            }

            var abxFilter = AbxFilter.SelectedItem;
            if (abxFilter is not null)
            {
                var abxFilterKvp = (KeyValuePair<string, string>)abxFilter;
                if (!string.IsNullOrWhiteSpace(abxFilterKvp.Value))
                {
                    filterParams.Add($"{HeaderColumnNames.Antibiotic} = '{abxFilterKvp.Value.Replace("'", "''")}'");
                }
            }

            var testMethodFilter = TestMethodFilter.SelectedItem;
            if (testMethodFilter is not null)
            {
                var testMethodFilterKvp = (KeyValuePair<string, string>)testMethodFilter;
                if (!string.IsNullOrWhiteSpace(testMethodFilterKvp.Value))
                {
                    // Compares the test method column with the selected text taken from
                    // _testMethods.
                    filterParams.Add($"{HeaderColumnNames.TestMethod} = '{testMethodFilterKvp.Value.Replace("'", "''")}'");
                }
            }

            var breakpointTypeFilter = BreakpointTypeFilter.SelectedItem;
            if (breakpointTypeFilter is not null)
            {
                var breakpointTypeFilterKvp = (KeyValuePair<string, string>)breakpointTypeFilter;
                if (!string.IsNullOrWhiteSpace(breakpointTypeFilterKvp.Value))
                {
                    filterParams.Add($"{HeaderColumnNames.BreakpointType} = '{breakpointTypeFilterKvp.Value.Replace("'", "''")}'");
                }
            }

            // The conditions are joined with AND, so a row must match every chosen filter;
            // choosing an organism and an antibiotic gives ORGANISM = '...' AND ANTIBIOTIC =
            // '...'.
            var filter = string.Join(" AND ", filterParams);
            if (string.IsNullOrEmpty(filter))
            {
                // When nothing is chosen, the filter is removed, but only if one is currently set.
                if (!string.IsNullOrEmpty(DataGridBindingSource.Filter))
                {
                    DataGridBindingSource.RemoveFilter();
                }
            }
            else
            {
                DataGridBindingSource.Filter = filter;
            }
        }

		/// <summary>
		/// add a blank row to the grid.
		/// </summary>
		private void AddButton_Click(object s, EventArgs e)
		{
			// These are filled from the add dialog: organism code, site and drug index. drgIdx
			// keeps 0 unless the dialog returns a drug index.
			string sOrg = string.Empty;
			string sInfSite = string.Empty;
			int drgIdx = 0;

            using (frmAbxBreakpointsSpeciesAdd frm = new frmAbxBreakpointsSpeciesAdd())
            {
                bool bCancel = false;
                // The dialog is prepared for this form's test method, shown modally and then asked
                // for the choices; the using block disposes it before the row is built.
                frm.LoadUserSpeciesForm(TestMethod);
                ShowModalChild(this, frm, false, FormStartPosition.CenterParent);
                frm.RetrieveFormOptions(ref sOrg, ref sInfSite, ref drgIdx, ref bCancel);
                // On cancel the method returns before any row is created.
                if (bCancel)
                    return;
            }

            // add new row
            DataRow drw = SpeciesSpecificData.NewRow();
			// change organism coded informations 
			if (!string.IsNullOrEmpty(sOrg))
			{
                // The organism is stored as its translated description, like the rows from setup.
                // A new code also gets a filter entry, which is appended after the sorted list.
                var translatedOrg = DynamicTranslator.Organism(modConfigurationRoutines.MatchOrganismCodeQuick(sOrg));
                if (!_organismCodes.ContainsKey(sOrg))
                {
                    _organismCodes.Add(sOrg, translatedOrg);
                    OrganismFilter.Items.Add(new KeyValuePair<string, string>(translatedOrg, translatedOrg));
                }
                drw[HeaderColumnNames.Organism] = translatedOrg;
            }
			// Site, host and breakpoint type start empty for the user to fill in.
			drw[HeaderColumnNames.SiteOfInfection] = string.Empty;
			drw[HeaderColumnNames.Host] = string.Empty;
			drw[HeaderColumnNames.BreakpointType] = string.Empty;
			// get description for the drug
			if (drgIdx > 0)
			{
                // The key is the drug index as text, matching how setup keyed _drugCodes, so
                // OkButton_Click can parse the index back.
                string drugIdxStr = drgIdx.ToString();
                string translatedAbx = DynamicTranslator.Antibiotic(s_labDrugs[drgIdx].DrugNameComplete);
                if (!_drugCodes.ContainsKey(drugIdxStr))
                {
                    _drugCodes.Add(drugIdxStr, translatedAbx);
                    AbxFilter.Items.Add(new KeyValuePair<string, string>(translatedAbx, translatedAbx));
                }
                drw[HeaderColumnNames.Antibiotic] = translatedAbx;
            }
            // get description for test method
            Drug.TestCodes testMethod = s_labDrugs[drgIdx].TestMethod;
            // Both the test method text and whether an intermediate cell is written depend on the
            // chosen drug's own method. With drgIdx 0, the entry at index 0 of s_labDrugs is used.
            drw[HeaderColumnNames.TestMethod] = s_testMethodTextShort[(int)testMethod];
            drw[HeaderColumnNames.SusceptibleColumn] = string.Empty;
            drw[HeaderColumnNames.ResistantColumn] = string.Empty;
            if (testMethod == Drug.TestCodes.Disk)
                drw[HeaderColumnNames.IntermediateColumn] = string.Empty;
            // add the new row
            SpeciesSpecificData.Rows.Add(drw);
			// set up editing
			DisplayGrid.BeginEdit(true);
			DisplayGrid.SelectionMode = DataGridViewSelectionMode.CellSelect;
			// initialize the first cell for editing
			DisplayGrid.CurrentCell = DisplayGrid.Rows[DisplayGrid.RowCount - 1].Cells[4];
			// The current cell was just set to index 4 of the last grid row, which is the
			// antibiotic column in the constructor's order; this call opens it for editing.
			DisplayGrid.BeginEdit(true);
		}

        /// <summary>
        /// delete the selected row from the grid.
        /// </summary>
        private void DeleteButton_Click(object s, EventArgs e)
        {
            // Selection is by cell, so several selected cells in one row collapse to a single row
            // index in the set.
            var selectedRows = new HashSet<int>();

            foreach (DataGridViewCell cell in DisplayGrid.SelectedCells)
            {
                selectedRows.Add(cell.RowIndex);
            }

            if (selectedRows.Count == 0)
            {
                MessageBox.Show(Resources.NoRecordHasBeenSelected);
                return;
            }

            // The plural or singular prompt is chosen by the number of distinct rows.
            var willDelete = NullSafeString(selectedRows.Count > 1
                    ? Resources.DoYouWantToDeleteTheseRows
                    : Resources.DoYouWantToDeleteThisRow);

            if (MessageBox.Show(willDelete, Resources.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Rows are removed from the highest index down so that earlier removals do not
                // shift the ones still pending. With rows 2 and 5 selected, removing row 2 first
                // would move the old row 5 to index 4.
                foreach (int row in selectedRows.OrderByDescending(r => r))
                {
                    DisplayGrid.Rows.RemoveAt(row);
                }
            }
        }

        /// <summary>
        /// Update species-specific breakpoints
        /// </summary>
        private void OkButton_Click(object s, EventArgs e)
        {
            // Sized for every grid row, every existing entry and slot 0, so both passes below fit
            // even if no old entry is dropped. For example, 10 stored entries (UBound 10) and 4
            // grid rows give 15 slots, indices 0 to 14.
            var tmpSpeciesSpecificBreakpoints = new SpecialBreakpoint[Information.UBound(s_configFileSpeciesSpecificBreakpoints, 1) + SpeciesSpecificData.Rows.Count + 1];
            // append new breakpoint values entered in the species-specific breakpoints grid
            int k = 0;
            // k is advanced before each write, so the first entry lands at index 1 and index 0
            // stays empty.
            foreach (DataRow dr in SpeciesSpecificData.Rows)
            {
                k += 1;
                // organism
                tmpSpeciesSpecificBreakpoints[k].OrganismCode = GetCodeValue(NullSafeString(dr[HeaderColumnNames.Organism]), _organismCodes);
                // infection site
                tmpSpeciesSpecificBreakpoints[k].SiteOfInfection = GetCodeValue(NullSafeString(dr[HeaderColumnNames.SiteOfInfection]), _infectionSiteCodes);
                // drug
                int.TryParse(GetCodeValue(NullSafeString(dr[HeaderColumnNames.Antibiotic]), _drugCodes), out tmpSpeciesSpecificBreakpoints[k].DrugNumber);
                // The drug number comes from reversing the displayed name through _drugCodes. When
                // that text does not parse, TryParse leaves 0, and the drug code is taken from
                // s_labDrugs[0].
                tmpSpeciesSpecificBreakpoints[k].DrugCodeComplete = s_labDrugs[tmpSpeciesSpecificBreakpoints[k].DrugNumber].DrugCodeComplete;
                // host
                tmpSpeciesSpecificBreakpoints[k].Host = NullSafeString(dr[HeaderColumnNames.Host]);
                // breakpoint type
                string translatedBreakpointType = NullSafeString(dr[HeaderColumnNames.BreakpointType]);
                // A displayed type found in _breakpointTypes maps back to its stored key; for
                // example, Resources.Human becomes "Human". Text that is not found is stored as
                // shown.
                if (_breakpointTypes.ContainsValue(translatedBreakpointType))
                {
                    ref SpecialBreakpoint x = ref tmpSpeciesSpecificBreakpoints[k];
                    x.BreakpointType = _breakpointTypes.First(v => v.Value == translatedBreakpointType).Key;
                }
                else
                {
                    tmpSpeciesSpecificBreakpoints[k].BreakpointType = translatedBreakpointType;
                }

                // Low / High
                if (s_labDrugs[tmpSpeciesSpecificBreakpoints[k].DrugNumber].TestMethod == Drug.TestCodes.Disk)
                {
                    // The branch is chosen by the drug's own method. For disk, LowSpecial is the R
                    // limit plus one and HighSpecial is the S limit minus one, each rounded.
                    // Conversion.Val reads the leading number and gives 0 for empty text, so R 14
                    // and S 18 store 15 and 17.
                    tmpSpeciesSpecificBreakpoints[k].LowSpecial = (short)Math.Round(Conversion.Val(string.Format("{0}", dr[HeaderColumnNames.ResistantColumn]))) + 1;
                    // An empty or zero R yields 1, which is stored as 0;
                    // DisplayGrid_CellValueChanged applies the same rule.
                    if ((double)tmpSpeciesSpecificBreakpoints[k].LowSpecial == 1d)
                        tmpSpeciesSpecificBreakpoints[k].LowSpecial = 0.0f;
                    // Likewise, an empty or zero S yields -1, which is stored as 0.
                    tmpSpeciesSpecificBreakpoints[k].HighSpecial = (short)Math.Round(Conversion.Val(string.Format("{0}", dr[HeaderColumnNames.SusceptibleColumn]))) - 1;
                    if ((double)tmpSpeciesSpecificBreakpoints[k].HighSpecial == Conversions.ToDouble(-1L))
                        tmpSpeciesSpecificBreakpoints[k].HighSpecial = 0.0f;

                }
                else
                {
                    // Other methods store the S text as LowSpecial and the R text as HighSpecial
                    // directly; text that is not a float becomes 0.
                    if (!float.TryParse(NullSafeString(dr[HeaderColumnNames.SusceptibleColumn]), out tmpSpeciesSpecificBreakpoints[k].LowSpecial))
                        tmpSpeciesSpecificBreakpoints[k].LowSpecial = 0.0f;
                    if (!float.TryParse(NullSafeString(dr[HeaderColumnNames.ResistantColumn]), out tmpSpeciesSpecificBreakpoints[k].HighSpecial))
                        tmpSpeciesSpecificBreakpoints[k].HighSpecial = 0.0f;
                }
            }

            // append old ones for other test methods
            for (int i = 1, loopTo = Information.UBound(s_configFileSpeciesSpecificBreakpoints, 1); i <= loopTo; i++)
            {
                // The second pass copies unchanged exactly the entries the constructor did not
                // load, so saving one test method's table keeps the other method's breakpoints.
                if (s_mic[(int)s_labDrugs[s_configFileSpeciesSpecificBreakpoints[i].DrugNumber].TestMethod] != (int)TestMethod)
                {
                    k += 1;
                    tmpSpeciesSpecificBreakpoints[k] = s_configFileSpeciesSpecificBreakpoints[i];
                }
            }

            // The global array is replaced with one of k+1 slots and filled from index 1, so its
            // UBound equals the number of entries. The grid rows now come before the carried-over
            // entries.
            s_configFileSpeciesSpecificBreakpoints = new SpecialBreakpoint[k + 1];

            // 0 is reserved for a default
            for (int i = 1, loopTo1 = k; i <= loopTo1; i++)
                s_configFileSpeciesSpecificBreakpoints[i] = tmpSpeciesSpecificBreakpoints[i];

            Close();
        }

        /// <summary>
        /// cancel form's changes
        /// </summary>
        private void CancelButton_Click(object s, EventArgs e)
        {
            // discard any changes made.
            Close();
        }

        /// <summary>
        /// get code value from code description pair
        /// </summary>
        /// <param name="theDesc">Description to look up</param>
        /// <param name="theDict">Dictionary of codes and descriptions</param>
        /// <returns>The code, or an empty string if not found</returns>
        private string GetCodeValue(string theDesc, Dictionary<string, string> theDict)
        {
            // Empty text returns an empty code without showing a message.
            if (!string.IsNullOrEmpty(theDesc))
            {
                if (theDict.ContainsValue(theDesc))
                {
                    // Reverse lookup: it returns the first key whose value equals the description,
                    // found by scanning the dictionary. If two codes share one description,
                    // whichever comes first in enumeration wins.
                    return theDict.Keys.FirstOrDefault(k => theDict[k] == theDesc);
                }
                else
                {
                    // Unknown descriptions are reported unless in batch mode, and the method then
                    // returns an empty code.
                    if (!s_batchMode)
                        MessageBox.Show(string.Format(Resources.ThisCodeWasNotFoundInYourCodeList + " '{0}'", theDesc));
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Correct row when cell above is changed
        /// </summary>
        private void DisplayGrid_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Ignored while FormInitialized is false, which covers construction and this handler's
            // own cell writes below, and for header or negative indexes.
            if (!FormInitialized || e.RowIndex < 0 || e.ColumnIndex < 0 || DisplayGrid.Rows.Count < 1)
                return;
            // find Index of first breakpoint column
            int n;
            if (TestMethod == Drug.TestCodes.Disk)
            {
                n = DisplayGrid.Columns[HeaderColumnNames.ResistantColumn].Index;
            }
            else
            {
                n = DisplayGrid.Columns[HeaderColumnNames.SusceptibleColumn].Index;
            }
            switch (DisplayGrid.Columns[e.ColumnIndex].Name ?? "")
            {
                case var case1 when case1 == (HeaderColumnNames.Organism ?? ""):
                    {
                        var org = DisplayGrid[e.ColumnIndex, e.RowIndex].Value.ToString();
                        // Text in a code column that matches neither a key nor a description is
                        // registered as its own code and added to the filter list, so GetCodeValue
                        // maps it back to itself when OK is pressed.
                        if (!string.IsNullOrWhiteSpace(org) && !_organismCodes.ContainsKey(org) && !_organismCodes.ContainsValue(org))
                        {
                            _organismCodes.Add(org, org);
                            OrganismFilter.Items.Add(new KeyValuePair<string, string>(org , org));
                            return;
                        }
                        break;
                    }
                case var case2 when case2 == (HeaderColumnNames.SiteOfInfection ?? ""):
                    {
                        var siteOfInfection = DisplayGrid[e.ColumnIndex, e.RowIndex].Value.ToString();
                        // Sites are registered in the same way as organisms.
                        if (!string.IsNullOrWhiteSpace(siteOfInfection) && !_infectionSiteCodes.ContainsKey(siteOfInfection) && !_infectionSiteCodes.ContainsValue(siteOfInfection))
                        {
                            _infectionSiteCodes.Add(siteOfInfection, siteOfInfection);
                            SiteOfInfectionFilter.Items.Add(new KeyValuePair<string, string>(siteOfInfection, siteOfInfection));
                            return;
                        }
                        break;
                    }
                case var case3 when case3 == (HeaderColumnNames.BreakpointType ?? ""):
                    {
                        var breakpointType = DisplayGrid[e.ColumnIndex, e.RowIndex].Value.ToString();
                        // A new type is registered with key and value equal, so OkButton_Click
                        // stores it exactly as typed.
                        if (!string.IsNullOrWhiteSpace(breakpointType) && !_breakpointTypes.ContainsKey(breakpointType) && !_breakpointTypes.ContainsValue(breakpointType))
                        {
                            _breakpointTypes.Add(breakpointType, breakpointType);
                            BreakpointTypeFilter.Items.Add(new KeyValuePair<string, string>(breakpointType, breakpointType));
                            return;
                        }
                        break;
                    }
                case var case4 when case4 == (HeaderColumnNames.Host ?? ""):
                    {
                        break;
                    }

                case var case5 when case5 == (HeaderColumnNames.Antibiotic ?? ""):
                    {
                        var antibiotic = DisplayGrid[e.ColumnIndex, e.RowIndex].Value.ToString();
                        // A drug name registered here has its own text as its key rather than a
                        // drug number.
                        if (!string.IsNullOrWhiteSpace(antibiotic) && !_drugCodes.ContainsKey(antibiotic) && !_drugCodes.ContainsValue(antibiotic))
                        {
                            _drugCodes.Add(antibiotic, antibiotic);
                            AbxFilter.Items.Add(new KeyValuePair<string, string>(antibiotic, antibiotic));
                            return;
                        }
                        break;
                    }

                case var case6 when case6 == (HeaderColumnNames.TestMethod ?? ""):
                    {
                        var testMethod = DisplayGrid[e.ColumnIndex, e.RowIndex].Value.ToString();
                        if (!string.IsNullOrWhiteSpace(testMethod))
                        {
                            // Only the fixed keys Disk, MIC and ETest, or the All text, are
                            // accepted; anything else is reported and the cell is cleared.
                            // Clearing raises this event again with empty text, which passes the
                            // whitespace check and does nothing.
                            if (testMethod != Resources.All && !_testMethods.ContainsKey(testMethod))
                            {
                                MessageBox.Show(Resources.InvalidEntry);
                                DisplayGrid[e.ColumnIndex, e.RowIndex].Value = string.Empty;
                                return;
                            }
                        }
                        break;
                    }
                // Any other column is a breakpoint column: the row's limits are read, the changed
                // limit is checked, and the whole row's breakpoint cells are rewritten.
                default:
                    {
                        float lowValue;
                        float highValue;
                        string Mask;
                        string strSusceptible = string.Empty;
                        string strIntermediate = string.Empty;
                        string strResistant = string.Empty;
                        string End = string.Empty;
                        lowValue = 0.0f;
                        highValue = 0.0f;
                        var tmpRow = DisplayGrid.Rows[e.RowIndex];
                        // get numbers which were changed
                        if (TestMethod == Drug.TestCodes.Disk)
                        {
                            // For disk, lowValue is the R cell plus one, matching OkButton_Click's
                            // conversion; so R 14 gives 15. DBNull or unparsable text gives 0, and
                            // a result of 1 is also folded to 0.
                            if (!(tmpRow.Cells[n].Value is DBNull))
                            {
                                if (!float.TryParse(tmpRow.Cells[n].Value.ToString().Trim(), out lowValue))
                                {
                                    lowValue = 0.0f;
                                }
                                else
                                {
                                    lowValue += 1.0f;
                                }
                            }
                            if ((double)lowValue == 1d)
                                lowValue = 0.0f;
                            // Rounding is away from zero, so 14.5 plus one, which is 15.5, becomes
                            // 16.
                            lowValue = Convert.ToSingle(Math.Round(lowValue, 0, MidpointRounding.AwayFromZero));
                            // highValue is the S cell, two columns on, minus one; S 18 gives 17,
                            // and an empty cell gives 0.
                            if (!(tmpRow.Cells[n + 2].Value is DBNull))
                            {
                                if (!float.TryParse(tmpRow.Cells[n + 2].Value.ToString().Trim(), out highValue))
                                {
                                    highValue = 0.0f;
                                }
                                else
                                {
                                    highValue -= 1.0f;
                                }
                            }
                            if ((double)highValue == -1d)
                                highValue = 0.0f;
                            highValue = Convert.ToSingle(Math.Round(highValue, 0, MidpointRounding.AwayFromZero));
                            switch (e.ColumnIndex - n)
                            {
                                case 0:
                                    {
                                        End = "R";
                                        break;
                                    }
                                case 1:
                                    {
                                        End = "I";
                                        break;
                                    }
                                case 2:
                                    {
                                        End = "S";
                                        break;
                                    }
                            }
                        }
                        else
                        {
                            // Other methods take S as lowValue and R as highValue, without the
                            // plus or minus one.
                            if (!(tmpRow.Cells[n].Value is DBNull))
                            {
                                if (!float.TryParse(tmpRow.Cells[n].Value.ToString().Trim(), out lowValue))
                                    lowValue = 0.0f;
                            }
                            if (!(tmpRow.Cells[n + 1].Value is DBNull))
                            {
                                if (!float.TryParse(tmpRow.Cells[n + 1].Value.ToString().Trim(), out highValue))
                                    highValue = 0.0f;
                            }
                            // For non-disk tables, offset 0 is S and offset 1 is R.
                            switch (e.ColumnIndex - n)
                            {
                                case 0:
                                    {
                                        End = "S";
                                        break;
                                    }
                                case 1:
                                    {
                                        End = "R";
                                        break;
                                    }
                            }
                        }

                        // change the entered value according to rules and finish the rest of the row
                        Mask = tmpRow.Cells[e.ColumnIndex].Value.ToString().Trim();
                        // Mask is the trimmed text typed into the changed cell. CheckBreakpoints
                        // receives it with the end letter and both limits by reference, and may
                        // change any of them before the row is redrawn.
                        modConfigurationRoutines.CheckBreakpoints(TestMethod, ref End, ref Mask, ref lowValue, ref highValue);
                        // The output positions match the constructor's call: the fourth argument
                        // always feeds the R column and the sixth the S column. For disk,
                        // strSusceptible ends up in R and strResistant in S; for other methods,
                        // the fourth goes to R at n+1 and the sixth to S at n. Go by position, not
                        // by the local names.
                        DisplayBreakpoints(TestMethod, ref lowValue, ref highValue, ref strSusceptible, ref strIntermediate, ref strResistant);
                        // enable changes to datagrid as it's currently in cell validation
                        FormInitialized = false;
                        if (TestMethod == Drug.TestCodes.Disk)
                        {
                            // Each cell is written only when its text differs; with the flag off,
                            // these writes do not re-run the breakpoint logic.
                            if (NullSafeString(tmpRow.Cells[n].Value) != strSusceptible)
                                tmpRow.Cells[n].Value = strSusceptible;
                            if (NullSafeString(tmpRow.Cells[n+1].Value) != strIntermediate)
                                tmpRow.Cells[n+1].Value = strIntermediate;
                            if (NullSafeString(tmpRow.Cells[n+2].Value) != strResistant)
                                tmpRow.Cells[n+2].Value = strResistant;
                        }
                        else
                        {
                            if (NullSafeString(tmpRow.Cells[n].Value) != strResistant)
                                tmpRow.Cells[n].Value = strResistant;
                            if (NullSafeString(tmpRow.Cells[n + 1].Value) != strSusceptible)
                                tmpRow.Cells[n + 1].Value = strSusceptible;
                        }
                        // The flag is restored so that the next user edit is processed.
                        FormInitialized = true;
                        break;
                    }
            }
        }

        /// <summary>
        /// error input handling
        /// </summary>
        private void InputErrorHandler(object s, DataGridViewDataErrorEventArgs e)
        {
            // Raised by the grid when a cell value cannot be committed; the user sees a generic
            // message and the event is canceled.
            MessageBox.Show(Resources.InvalidEntry);
            e.Cancel = true;
        }

        /// <summary>
        /// Change the widths of each breakpoint table's columns when the grid is resized
        /// </summary>
        private void ResizeGridColumns(object s, EventArgs e)
        {
            // Dispatches by test method because the two tables have different column sets; each
            // routine looks columns up by names that exist only in its own layout.
            if (TestMethod == Drug.TestCodes.Disk)
            {
                ResizeDiskColumns();
            }
            else
            {
                ResizeMicColumns();
            }
        }

        /// <summary>
        /// Class with header column names of configuration table
        /// </summary>
        private class HeaderColumnNames
        {
            /// <summary>
            /// These names are shared by the DataTable columns and the generated grid columns;
            /// every lookup by name in this class goes through them, and FilteringHandler uses them
            /// as column names in its expressions.
            /// </summary>
            public static string Organism { get; private set; } = "ORGANISM";
            public static string SiteOfInfection { get; private set; } = "SITE";
            public static string Host { get; private set; } = "HOST";
            public static string BreakpointType { get; private set; } = "BPTYPE";
            public static string Antibiotic { get; private set; } = "ANTIBIOTIC";
            public static string TestMethod { get; private set; } = "TESTMETHOD";
            /// <summary>
            /// The breakpoint columns have single-letter names; FilteringHandler never builds a
            /// condition on them.
            /// </summary>
            public static string ResistantColumn { get; private set; } = "R";
            public static string SusceptibleColumn { get; private set; } = "S";
            public static string IntermediateColumn { get; private set; } = "I";
        }
    }
}
