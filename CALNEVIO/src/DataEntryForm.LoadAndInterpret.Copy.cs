/*
 * Drives the isolate data entry screen: it builds the code lookup grid, lays out and captions the
 * controls, handles Ctrl+S and code-list sorting, and turns antibiotic results into on-screen
 * interpretations. The constructor calls InitializeComponent and then LoadDataEntryForm, which
 * delegates the main loading to LoadData before it positions the antibiotic panel controls.
 * AdjustAntibioticBackgroundAndInterpretation runs three expert-rule passes in a fixed order
 * against shared form state (DataEntryFields, DataEntryDrugs, DataEntryCurrentDrugs,
 * CurrentPanelNumber). Those passes are organism interpretation, combined alerts and
 * clinical-report selection, and each pass writes its results back to that state.
 * AdjustBackgroundAndInterpretationText then paints each antibiotic's label and text box from the
 * updated state.
 */
#pragma warning disable CS0169, CS0649
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO.Ports;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static CALNEVIO.modAnalysisRoutines;
using static CALNEVIO.modCaliper;
using static CALNEVIO.modConfigurationRoutines;
using static CALNEVIO.modMiscellaneous;
using static CALNEVIO.modPlate;
using static CALNEVIO.modReports;
using static CALNEVIO.modCALNEVIO;

namespace CALNEVIO
{
    partial class DataEntryForm : FormTemplate
    {
        private int CurrentDataEntryField { get; set; }
        private int CurrentTextBoxNumber { get; set; }
        private int[] FieldTextBoxNumber { get; set; }
        private int CurrentTextBoxIndex { get; set; }
        private int ResultsFrame { get; set; }
        private int[] TextBoxesPerFrame { get; set; }
        /// <summary>
        /// Multi-dimensional arrays start as 1x1 rather than null, so code that reads them before
        /// they are resized does not hit a null reference.
        /// </summary>
        private int[,] _frameFieldNumbers = new int[1, 1];
        private int NormalTextBoxCount { get; set; }
        private bool UsingBacTrack { get; set; }
        private int FirstAntibioticTextBoxNumber { get; set; }
        private string PreviousSearchText { get; set; }
        private List<TextBox> DataEntryFieldList { get; set; } = new List<TextBox>();
        private CoreFieldPositions TextBoxFieldNumber { get; set; } = new CoreFieldPositions();
        private CoreFieldPositions DataFileFieldNumber { get; set; } = new CoreFieldPositions();
        /// <summary>
        /// Drug panel tables. The selective-current table is passed by reference to the
        /// clinical-report routine in AdjustAntibioticBackgroundAndInterpretation, which can update
        /// it on every pass.
        /// </summary>
        private int[,] _dataEntryDrugPanels = new int[1, 1];
        private int[,] _dataEntryDrugPanelsSelective = new int[1, 1];
        private int[,] _dataEntryDrugPanelsSelectiveCurrent = new int[1, 1];
        private int[,] _drugNumberInPanelSequence = new int[1, 1];
        private bool DataIsModified { get; set; }
        private DataField[] DataEntryFields { get; set; }
        private object[] DataEntryHiddenFieldValue { get; set; }
        private DataFieldOtherInfo[] DataEntryFieldsOtherInfo { get; set; }
        private Drug[] DataEntryDrugs { get; set; }
        /// <summary>
        /// Per-drug state for the isolate being entered. The loops in this class read it from index
        /// 1 through UBound, and drug n is drawn in text box and label n-1.
        /// </summary>
        private CurrentDrug[] DataEntryCurrentDrugs { get; set; }
        private SpecialBreakpoint[] DataEntrySpeciesBreakpoints { get; set; }
        private CurrentDrug[] DataEntryAdditionalBreakpoints { get; set; }
        /// <summary>
        /// Set from the combined alert rule pass: true when at least one alert rule matched.
        /// AdjustAlertListBox reads it to decide whether the alerts list is shown.
        /// </summary>
        private bool ShowAlertsListBox { get; set; }
        /// <summary>
        /// Indexed by expert rule number, not by position in a rule list. An entry becomes true
        /// once that high-priority alert has been handled and stays true for the life of the form,
        /// so the warning box appears at most once per rule.
        /// </summary>
        private bool[] HighPriorityAlert { get; set; }
        private int[] DrugToField { get; set; }
        private int[] GridColumnsFieldNumber { get; set; }
        private int DefaultTestMethod { get; set; }
        private int NumDrugsInFile { get; set; }
        private bool F9KeyOn { get; set; }
        private int PrintFormatOption { get; set; }
        private int PrintIsolatesOption { get; set; }
        private int PrintFieldNumber { get; set; }
        private string DataEntryLaboratoryCode { get; set; }
        private string DataEntryCountryCode { get; set; }
        private DateTime DataEntryEntryDate { get; set; }
        private string DataEntrySpecimenCodeNumber { get; set; }
        private string DataEntryOrigin { get; set; }
        private string DataEntryElretiaEsbl { get; set; } // Elretia-specific change - added extra drop-down box for ESBL results on data entry page
        private string DataEntryLocationType { get; set; }
        private string DataEntryInstitution { get; set; }
        private string DataEntryDepartment { get; set; }
        private bool EditingIsolate { get; set; }
        private bool QCStrainFound { get; set; }
        private string QCStrain { get; set; }
        private int CurrentPanelNumber { get; set; }
        private bool CaliperFlag { get; set; }
        private bool ShowVerticlaToolBar { get; set; }
        private DataTable IsolateDataTable { get; set; } = new DataTable();
        private bool DifferencesFound { get; set; }
        private bool SameSequence { get; set; }
        private string OldCellValue { get; set; } = string.Empty;
        private string OriginType { get; set; }
        private bool EditTable { get; set; }
        private string MadagascarEntry { get; set; }
        private bool SelectionChanged { get; set; }
        /// <summary>
        /// Both accessors are marked Synchronized, so on this instance a get and a set from
        /// different threads run one at a time on the same lock.
        /// </summary>
        private SerialPort CommPort
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get { return _commPort; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set { _commPort = value; }
        }

        // When clicking headers to sort, the Selection Changed event for the code list should not do anything
        private bool BlockCodeListSelection { get; set; }

        /// <summary>
        /// The three flags are the constructor's own copies. LoadDataEntryForm receives them by
        /// reference, but changes it makes never reach the caller. The second argument arrives
        /// there as differencesFound and is stored in DifferencesFound.
        /// </summary>
        public DataEntryForm(
            bool BacTrackFileOutOfDate,
            bool GiveBacTrackOutOfDateMessage,
            bool SameSequence)
        {
            // Must come first, because LoadDataEntryForm reads and positions designer controls
            // that InitializeComponent creates.
            InitializeComponent();
            LoadDataEntryForm(ref BacTrackFileOutOfDate, ref GiveBacTrackOutOfDateMessage, ref SameSequence);
        }

        /// <summary>
        /// Lays out the three test method options. Option 1 is centred in its parent, and option 2
        /// sits as far from the right edge as option 0 sits from the left. Example: parent width
        /// 300, option widths 80, option 0 at left 10; option 1 left = 150 - 40 = 110, option 2
        /// left = 300 - 10 - 80 = 210.
        /// </summary>
        private void LoadHandler(object s, EventArgs e)
        {
            _testMethodOptions[1].Left = (int)Math.Round((_testMethodOptions[1].Parent.Width / 2.0) - (_testMethodOptions[1].Width / 2.0)); //Centered
            _testMethodOptions[2].Left = _testMethodOptions[2].Parent.Width - _testMethodOptions[0].Left - _testMethodOptions[2].Width; //Right Aligned
        }

        /// <summary>
        /// Sets every caption from the localized resources. In EGASP mode the captions shift: the
        /// Etest button reads as confirmatory Etest, the MIC button reads as Etest, and the Disk
        /// button is unchanged.
        /// </summary>
        protected override void ApplyTranslations()
        {
            ExitButton.Text = Resources.Exit1;
            ViewDatabaseButton.Text = Resources.ViewDatabase1;
            SaveIsolateButton.Text = Resources.SaveIsolate1;
            FormViewPrintButton.Text = Resources.Print1;
            CaliperConfigurationButton.Text = Resources.Caliper1;
            ClearFormInputsButton.Text = Resources.Clear1;
            BacTrackSummaryButton.Text = Resources.BacTrackSummary1;
            ContinueButton.Text = Resources.Continue1;
            DeleteIsolateButton.Text = Resources.Delete1;
            EditIsolateButton.Text = Resources.EditIsolate1;
            DataGridPrintButton.Text = Resources.Print1;
            EditTableButton.Text = Resources.EditTable;
            ReplaceButton.Text = Resources.Replace1;
            FindButton.Text = Resources.Find1;
            SearchLabel.Text = Resources.Search;
            AlertsLabel.Text = Resources.Alerts;
            OriginLabel.Text = Resources.Origin;
            SelectiveAntibioticReportingGroupBox.Text = Resources.ClinicalReports;
            IncludeAllTestedAntibioticsLabel.Text = Resources.IncludeAllTestedAntibiotics;
            IncludeOrExcludeAntibioticsLabel.Text = Resources.IncludeOrExcludeAntibiotics;
            if (Globals.Laboratory.EGASP_Mode)
            {
                EtestRadioButton.Text = Resources.EtestConfirmatory;
                MicRadioButton.Text = Resources.Etest1;
                DiskRadioButton.Text = Resources.Disk1;
            }
            else
            {
                EtestRadioButton.Text = Resources.Etest1;
                MicRadioButton.Text = Resources.MIC1;
                DiskRadioButton.Text = Resources.Disk1;
            }
            AntibioticPanelsLabel.Text = Resources.AntibioticPanel;
            DataEntryDescriptionLabel_0.Text = string.Empty;
            NumberOfRecordsLabel.Text = Resources.NumberOfRecords;
            // The window title joins the file path and file name directly, with no separator added
            // between them.
            Text = $"{Resources.DataEntry} - {Globals.s_dataEntryFileInfo.FilePath}{Globals.s_dataEntryFileInfo.FileName}";
        }

        /// <summary>
        /// Populates the Labels, Text/Combo/Checkboxes and sets up initial Settings for the Form Controls
        /// </summary>
        private void LoadDataEntryForm(ref bool bacTrackFileOutOfDate, ref bool differencesFound, ref bool sameSequence)
        {
            // Collect the standard text boxes
            _standardTextBoxes = new List<TextBox>
            {
                DataEntryTextBox_0
            };

            // Marks the global section as data entry before any loading starts.
            Globals.s_calnevioSection = "DATA ENTRY";
            int i;
            DifferencesFound = differencesFound;
            SameSequence = sameSequence;
            bool EnteredDataInSubsetGrid = false;

            // Builds a two-column string table (code, description) and binds it to the code grid.
            // The columns use programmatic sort mode, so header clicks sort nothing on their own
            // and SortDataGrid does the sorting. The initial description sort also gives
            // SortDataGrid a sorted column to compare against.
            DataTable codeTable = new DataTable();
            codeTable.Columns.Add(CodeTableColumns.Code, typeof(string));
            codeTable.Columns.Add(CodeTableColumns.Description, typeof(string));
            CodeDataGridView.DataSource = codeTable;
            CodeDataGridView.Columns[CodeTableColumns.Code].HeaderText = Resources.Code;
            CodeDataGridView.Columns[CodeTableColumns.Description].HeaderText = Resources.Description;
            CodeDataGridView.Columns[CodeTableColumns.Code].SortMode = DataGridViewColumnSortMode.Programmatic;
            CodeDataGridView.Columns[CodeTableColumns.Description].SortMode = DataGridViewColumnSortMode.Programmatic;
            CodeDataGridView.Sort(CodeDataGridView.Columns[CodeTableColumns.Description], ListSortDirection.Ascending);
            // TextBoxesPerFrame has no initializer and is indexed just below, so LoadData must
            // have filled it, and ResultsFrame must be a valid index into it, by the time it
            // returns.
            LoadData(ref EnteredDataInSubsetGrid, ref bacTrackFileOutOfDate);

            // Places the panel label directly under the last text box of the results frame.
            // Example: first box top 10, height 20, 12 boxes per frame gives 10 + 20 * 12 = 250.
            // The combo box goes 2 pixels lower, at 252, and lines up with the text boxes.
            AntibioticPanelsLabel.Top = _standardTextBoxes[0].Top + _standardTextBoxes[0].Height * TextBoxesPerFrame[ResultsFrame];
            // The label's left edge is 2 percent of the first section's width, rounded. A
            // 500-pixel section gives 10.
            AntibioticPanelsLabel.Left = (int)Math.Round(_dataEntrySections[0].Width * 0.02);
            AntibioticPanelsComboBox.Top = _standardTextBoxes[0].Top + _standardTextBoxes[0].Height * TextBoxesPerFrame[ResultsFrame] + 2;
            AntibioticPanelsComboBox.Left = _standardTextBoxes[0].Left;

            // Filling only an empty list keeps a repeat load from adding duplicates. Item 0 is
            // "all antibiotics" and items 1 to 20 are profile names 1 to 20, so combo index i
            // matches profile index i.
            if (AntibioticPanelsComboBox.Items.Count == 0)
            {
                AntibioticPanelsComboBox.Items.Add(Resources.AllAntibiotics);
                for (i = 1; i <= 20; i++)
                {
                    AntibioticPanelsComboBox.Items.Add(Globals.s_profileNames[i].Organism());
                }

                AntibioticPanelsComboBox.SelectedIndex = 0;
            }

            // Runs last so that tab order is set after all the controls have been created and
            // placed.
            SetTabIndicies();
        }

        // Detects when the user is pressing ctrl+S on a grid (this is a common shortcut for "save", and the event will bubble up to the form)
        private void Control_S(object s, KeyEventArgs e)
        {
            // With the results grid visible, Ctrl+S only acts in edit-table mode and is not marked
            // handled. On the entry form it is marked handled and triggers the Save Isolate
            // button.
            if (e.Control && e.KeyCode == Keys.S)
            {
                if (IsolateDisplayGrid.Visible)
                {
                    if (EditTable)
                    {
                        // Commit the edit before digging further into the logic
                        SelectNextControl(ActiveControl, true, true, true, true);

                        // If the DB update is successful, display a message
                        if (UpdateDataEntryGrid("U", true) == DialogResult.Yes)
                        {
                            MessageBox.Show(Resources.ChangesSavedSuccessfully);
                        }
                    }
                }
                else
                {
                    e.Handled = true; // Prevents a duplicate MessageBox being shown
                    // Uses the button's own click logic, so keyboard and mouse saves follow the
                    // same path.
                    SaveIsolateButton.PerformClick();
                }
            }
        }

        /// <summary>
        /// Header-click handler for the code grid. It toggles or sets the sort and then reselects
        /// the code that was selected before the sort.
        /// </summary>
        private void SortDataGrid(object s, DataGridViewCellMouseEventArgs e)
        {
            DoubleBufferedDataGridView dataGridView = (DoubleBufferedDataGridView)s;

            // Code selection should not change
            string selectedCode = string.Empty;
            // The code is remembered only when exactly one row is selected. With none or several
            // selected, no row is reselected after the sort.
            if(dataGridView.SelectedRows.Count == 1) {
                selectedCode = dataGridView.SelectedRows[0].Cells[CodeTableColumns.Code].Value.NullSafeString();
            }
            // The flag is raised before sorting because both the sort and ClearSelection raise
            // selection-changed events, and the code list handler must ignore those.
            BlockCodeListSelection = true;

            // If the column that was clicked 
            if (dataGridView.SortedColumn.Index == e.ColumnIndex)
            {
                // If the column was already sorted, sort in the opposite direction
                if (dataGridView.SortOrder == SortOrder.Ascending)
                {
                    dataGridView.Sort(dataGridView.SortedColumn, ListSortDirection.Descending);
                }
                else
                {
                    dataGridView.Sort(dataGridView.SortedColumn, ListSortDirection.Ascending);
                }
            }
            else
            {
                // If the column was not sorted, set it to ascending
                dataGridView.Sort(dataGridView.Columns[e.ColumnIndex], ListSortDirection.Ascending);
            }

            // Clear the selection and select the same row we had before the sort
            dataGridView.ClearSelection();
            // Matching is by code text, and the first match wins. That row is selected and
            // scrolled to the top of the visible area.
            if(!string.IsNullOrWhiteSpace(selectedCode)) {
                foreach(DataGridViewRow row in dataGridView.Rows) {
                    if(row.Cells[CodeTableColumns.Code].Value.NullSafeString() == selectedCode) {
                        row.Selected = true;
                        dataGridView.FirstDisplayedScrollingRowIndex = row.Index;
                        break;
                    }
                }
            }

            // Now done sorting codes, enable the logic on selection changed event
            BlockCodeListSelection = false;
        }

        /// <summary>
        /// Returns two extra label lines, the EARS-Net / CAESAR name and a blank, when the field
        /// has a mapping and the laboratory's country code is recognized. Otherwise it returns an
        /// empty list. Example: the age field gives " EARS-Net / CAESAR = Age" followed by an empty
        /// line.
        /// </summary>
        private List<string> AddEARSNetCAESAR_StandardTextBoxLabels(string theFieldName)
        {
            // Elretia-specific code - adding the EARS-Net/CAESAR standard field names to the labels for the various data entry fields on the sceen
            bool entryFound = false;
            // Only the found flag is used here; the returned code is discarded.
            modLang.GetIsoCountryCode2Letter(Globals.Laboratory.CountryCode, ref entryFound); // Country2Letter, gives even a Null as found
            List<string> missingStandardFieldLabels = new List<string>();
            if (entryFound)
            {
                string earsNetCaesarStandardFieldName = string.Empty;
                // The cases use when-guards because the field names are compared against
                // CommonFields values rather than constant labels. An unmatched name leaves the
                // standard name empty, so nothing is added.
                switch (theFieldName)
                {
                    case var _ when theFieldName == CommonFields.Hidden.Country_A: earsNetCaesarStandardFieldName = "ReportingCountry"; break;
                    case var _ when theFieldName == CommonFields.Hidden.Laboratory: earsNetCaesarStandardFieldName = "LaboratoryCode"; break;
                    case var _ when theFieldName == CommonFields.Origin.PatientID: earsNetCaesarStandardFieldName = "PatientCounter"; break;
                    case var _ when theFieldName == CommonFields.Origin.Sex: earsNetCaesarStandardFieldName = "Gender"; break;
                    case var _ when theFieldName == CommonFields.Origin.Age: earsNetCaesarStandardFieldName = "Age"; break;
                    case var _ when theFieldName == CommonFields.Location.Institution: earsNetCaesarStandardFieldName = "HospitalId"; break;
                    case var _ when theFieldName == CommonFields.Location.Department: earsNetCaesarStandardFieldName = "HospitalUnitType"; break;
                    case var _ when theFieldName == CommonFields.Location.WardType: earsNetCaesarStandardFieldName = "PatientType"; break;
                    case var _ when theFieldName == CommonFields.Location.DateOfAdmission: earsNetCaesarStandardFieldName = "DateOfHospitalisation"; break;
                    case var _ when theFieldName == CommonFields.Specimen.SpecimenNumber: earsNetCaesarStandardFieldName = "IsolateId"; break;
                    case var _ when theFieldName == CommonFields.Specimen.SpecimenDate: earsNetCaesarStandardFieldName = "DateUsedForStatistics"; break;
                    case var _ when theFieldName == CommonFields.Specimen.SpecimenType: earsNetCaesarStandardFieldName = "Specimen"; break;
                    case var _ when theFieldName == CommonFields.Microbiology.Organism: earsNetCaesarStandardFieldName = "Pathogen"; break;
                    case var _ when theFieldName == CommonFields.Microbiology.Serotype: earsNetCaesarStandardFieldName = "Serotype"; break;
                    case var _ when theFieldName == CommonFields.Microbiology.MecA_PCR: earsNetCaesarStandardFieldName = "ResultPCRmec"; break;
                    case "PBP2A_AGGL": earsNetCaesarStandardFieldName = "ResultPbp2aAggl"; break;
                    case var _ when theFieldName == CommonFields.Microbiology.ESBL: earsNetCaesarStandardFieldName = CommonFields.Microbiology.ESBL; break;
                    case var _ when theFieldName == CommonFields.Microbiology.CarbapenemResistance: earsNetCaesarStandardFieldName = "ResultCarbapenemases"; break;
                }
                if (!string.IsNullOrEmpty(earsNetCaesarStandardFieldName))
                {
                    missingStandardFieldLabels.Add(" EARS-Net / CAESAR = " + earsNetCaesarStandardFieldName);
                    missingStandardFieldLabels.Add("");
                }
            }

            return missingStandardFieldLabels;
        }

        /// <summary>
        /// Splits the valid-entries group box between the code list and the alerts list. The bottom
        /// margin is equal to the code list's left offset. Each size is applied only when it would
        /// be positive, which prevents a negative height in a very small group box.
        /// </summary>
        private void AdjustAlertListBox()
        {
            GroupBox displayListGroupBox = ValidEntriesGroupBox;
            if (!ShowAlertsListBox)
            {
                if (displayListGroupBox.Height - CodeValueListBox.Top - CodeValueListBox.Left > 0)
                {
                    // With no alerts, the code list takes all the remaining height. Example: group
                    // height 400, list top 20, left 10 gives 370.
                    CodeValueListBox.Height = displayListGroupBox.Height - CodeValueListBox.Top - CodeValueListBox.Left;
                }

                AlertsLabel.Visible = false;
                AlertsListBox.Visible = false;
            }
            else
            {
                // Resize the list box
                if (displayListGroupBox.Height - CodeValueListBox.Top - CodeValueListBox.Left > 0)
                {
                    // With alerts, the code list gets half of that height minus two text lines.
                    // Example: 370 / 2 = 185, minus 2 * 13 = 159 when a text line is 13 pixels.
                    CodeValueListBox.Height = (displayListGroupBox.Height - CodeValueListBox.Top - CodeValueListBox.Left) / 2 - (2 * TextHeight("W", Control.DefaultFont));
                }

                // Move/resize the alert list box and it's label
                AlertsListBox.SetBounds(CodeValueListBox.Left, CodeValueListBox.Top + CodeValueListBox.Height + TextHeight("W", Control.DefaultFont) * 3, CodeValueListBox.Width, CodeValueListBox.Height);
                // BoundsSpecified.Location moves only the label, which sits two text lines below
                // the code list; the zero width and height are ignored.
                AlertsLabel.SetBounds(CodeValueListBox.Left, CodeValueListBox.Top + CodeValueListBox.Height + TextHeight("W", Control.DefaultFont) * 2, 0, 0, BoundsSpecified.Location);

                // Show the alert list box and it's label
                AlertsListBox.Visible = true;
                AlertsLabel.Visible = true;
            }
        }

        /// <summary>
        /// A positive drug number repaints only that drug; zero or less repaints every drug. With
        /// expert rules off, includeAntibioticInReport stays an empty array, and every text box is
        /// painted white.
        /// </summary>
        private void AdjustAntibioticBackgroundAndInterpretation(ref int theDrugNumber, bool suppressAlertMessageBoxes = false)
        {
            int drugNum;

            // Both rule records start from defaults and are initialized before use. The first pass
            // fills expertQcRuleApplied and the alert pass fills expertRule.
            var expertRule = default(ExpertRule);
            expertRule.Initialize();
            int[] ruleList = Array.Empty<int>();
            var expertQcRuleApplied = default(ExpertRule);
            expertQcRuleApplied.Initialize();
            bool[] includeAntibioticInReport = Array.Empty<bool>();
            bool[] excludeAbxHash = Array.Empty<bool>();
            if (Globals.s_ifUseExpertRulesDataEntry)
            {
                int theOrgTypeValue = _dataEntryOrg.TypeValue;
                string theOrgTypeString = _dataEntryOrg.TypeString;
                // The organism type fields are copied into locals so they can be passed by
                // reference, and the resolved values are then written back.
                CodeLookup.GetOrganismType(ref theOrgTypeValue, ref theOrgTypeString);
                _dataEntryOrg.TypeValue = theOrgTypeValue;
                _dataEntryOrg.TypeString = theOrgTypeString;
                // First, apply organism-specific expert rules
                // =======================================================================
                {
                    // Properties cannot be passed by reference, so the shared arrays and panel
                    // number are copied into locals and then assigned back. The rule routine can
                    // replace them, and skipping the write-back would leave the form holding stale
                    // arrays. The alert and reporting passes below follow the same pattern.
                    string theTableName = "DATA ENTRY";
                    bool isFoundInDb = true;
                    DataField[] theFieldValues = DataEntryFields;
                    DataFieldOtherInfo[] theFieldValuesOtherInfo = DataEntryFieldsOtherInfo;
                    int theFieldValuesPanelNumber = CurrentPanelNumber;
                    Drug[] theDrugValues = DataEntryDrugs;
                    CurrentDrug[] theCurrentDrugValues = DataEntryCurrentDrugs;
                    bool aggregateWithOtherDrugValues = false;
                    // Fills ruleList with indexes into the interpretation rules that apply to this
                    // organism and these results.
                    ExpertRules.GetApplicableExpertRules(ref theTableName, ref Globals.s_expertRulesAbxInterpretationDataEntry, ref ruleList, ref expertQcRuleApplied, ref isFoundInDb, ref theFieldValues, ref theFieldValuesOtherInfo, null, null, _dataEntryOrg, ref theFieldValuesPanelNumber, ref theDrugValues, ref theCurrentDrugValues, ref aggregateWithOtherDrugValues, ref excludeAbxHash);
                    DataEntryFields = theFieldValues;
                    DataEntryFieldsOtherInfo = theFieldValuesOtherInfo;
                    CurrentPanelNumber = theFieldValuesPanelNumber;
                    DataEntryDrugs = theDrugValues;
                    DataEntryCurrentDrugs = theCurrentDrugValues;
                }
                // Recomputes each drug's expert interpretation from the rules just matched. The
                // later label painting reads this value when expert rules are on.
                for (int i = 1, loopTo = Information.UBound(DataEntryCurrentDrugs, 1); i <= loopTo; i++)
                {
                    if (Globals.s_ifUseExpertRulesDataEntry)
                    {
                        DataEntryCurrentDrugs[i].TestInterpretationExpert = ExpertRules.GetExpertInterpretation(Globals.s_expertRulesAbxInterpretationDataEntry, ruleList, DataEntryDrugs, DataEntryCurrentDrugs, i);
                    }
                }

                // Now, apply combined alert expert rules
                // =======================================================================
                {
                    // Resetting to a one-element array leaves slot 0 unused, so UBound 0 means no
                    // alert rule matched. Example: two matches give UBound 2, and the alerts list
                    // is shown.
                    ruleList = new int[1];
                    string theTableName = "DATA ENTRY";
                    bool isFoundInDb = true;
                    DataField[] theFieldValues = DataEntryFields;
                    DataFieldOtherInfo[] theFieldValuesOtherInfo = DataEntryFieldsOtherInfo;
                    int theFieldValuesPanelNumber = CurrentPanelNumber;
                    Drug[] theDrugValues = DataEntryDrugs;
                    CurrentDrug[] theCurrentDrugValues = DataEntryCurrentDrugs;
                    bool aggregateWithOtherDrugValues = false;
                    ExpertRules.GetApplicableExpertRules(ref theTableName, ref Globals.s_expertRulesAlertCombinedDataEntry, ref ruleList, ref expertRule, ref isFoundInDb, ref theFieldValues, ref theFieldValuesOtherInfo, null, null, _dataEntryOrg, ref theFieldValuesPanelNumber, ref theDrugValues, ref theCurrentDrugValues, ref aggregateWithOtherDrugValues, ref excludeAbxHash);
                    DataEntryFields = theFieldValues;
                    DataEntryFieldsOtherInfo = theFieldValuesOtherInfo;
                    CurrentPanelNumber = theFieldValuesPanelNumber;
                    DataEntryDrugs = theDrugValues;
                    DataEntryCurrentDrugs = theCurrentDrugValues;
                }
                bool showAlertsListBox = Information.UBound(ruleList, 1) > 0;
                ShowAlertsListBox = showAlertsListBox;
                // ====================================================
                if (showAlertsListBox)
                {
                    // For now, alerts aren't being written to the database nor are they being used for data quality assurance
                    AlertsListBox.Items.Clear();
                    // The list starts with a blank line. Each rule then adds a header line
                    // (source, number, priority), its organisms, its description, one line per
                    // flag set, any messages, and a closing blank line.
                    AlertsListBox.Items.Add("");
                    for (int i = 1, loopTo1 = Information.UBound(ruleList, 1); i <= loopTo1; i++)
                    {
                        {
                            ref var withBlock1 = ref Globals.s_expertRulesAlertCombinedDataEntry[ruleList[i]];
                            AlertsListBox.Items.Add(" " + withBlock1.RuleSourceDisplay + "-" + withBlock1.RuleNumber.ToString() + "     " + withBlock1.RulePriority.DisplayText);
                            AlertsListBox.Items.Add("    " + withBlock1.OrganismNames.Organism());
                            AlertsListBox.Items.Add("    " + withBlock1.RuleDescriptionDisplay);
                            if (withBlock1.QualityControlAlert)
                            {
                                AlertsListBox.Items.Add("    " + Resources.QualityControlAlert + TextConstants.HyphenSpacer + Globals.s_qualityControlAlerts[withBlock1.QualityControlProblem].ExpertRule());
                            }
                            if (withBlock1.ImportantSpecies)
                            {
                                AlertsListBox.Items.Add("    " + Resources.ImportantSpecies);
                            }
                            if (withBlock1.ImportantAbxResistance)
                            {
                                AlertsListBox.Items.Add("    " + Resources.ImportantResistance);
                            }
                            if (withBlock1.SaveIsolate)
                            {
                                AlertsListBox.Items.Add("    " + Resources.SaveTheIsolate);
                            }
                            if (withBlock1.SendToReferenceLaboratory)
                            {
                                AlertsListBox.Items.Add("    " + Resources.SendToAReferenceLaboratory);
                            }
                            if (withBlock1.InfectionControlAlert)
                            {
                                AlertsListBox.Items.Add("    " + Resources.InfectionControlAlert);
                            }
                            if (withBlock1.TherapyComment)
                            {
                                AlertsListBox.Items.Add("    " + Resources.TherapyComment);
                            }
                            if (withBlock1.OtherAlert)
                            {
                                AlertsListBox.Items.Add("    " + Resources.OtherAlert);
                            }
                            // When the microbiologist and clinical report messages are identical
                            // and not blank, they are shown once under a combined heading;
                            // otherwise each non-blank message is shown under its own heading.
                            if (!string.IsNullOrWhiteSpace(withBlock1.MicrobiologistMessage) && !string.IsNullOrWhiteSpace(withBlock1.ClinicalReportMessage)
                                && withBlock1.MicrobiologistMessage == withBlock1.ClinicalReportMessage)
                            {
                                AlertsListBox.Items.Add("    " + Resources.MicrobiologistAndClinicalReportMessage);
                                AlertsListBox.Items.Add("    " + withBlock1.MicrobiologistMessage);
                            }
                            else
                            {
                                if (!string.IsNullOrWhiteSpace(withBlock1.MicrobiologistMessage))
                                {
                                    AlertsListBox.Items.Add("    " + Resources.MicrobiologistMessage);
                                    AlertsListBox.Items.Add("    " + withBlock1.MicrobiologistMessage);
                                }
                                if (!string.IsNullOrWhiteSpace(withBlock1.ClinicalReportMessage))
                                {
                                    // A blank line separates the clinical report message from
                                    // whatever precedes it, such as a microbiologist message.
                                    if (AlertsListBox.Items.Count > 0)
                                        AlertsListBox.Items.Add(string.Empty);
                                    AlertsListBox.Items.Add("    " + Resources.ClinicalReportMessage);
                                    AlertsListBox.Items.Add("    " + withBlock1.ClinicalReportMessage);
                                }
                            }
                        }

                        AlertsListBox.Items.Add("");
                    }
                    // ============================================================
                    // Whenever a high priority alert is encountered during an entry, give the operator a good, hard warning.
                    // Since this is a vital control against laboratory and/or data entry errors, don't force them to click through it again if they previously saw
                    // this alert earlier in their data entry session. If they really want to see it again, they should quit out of the data entry form and then
                    // re-open it.
                    for(int q = 1, loopTo2 = Information.UBound(ruleList, 1); q <= loopTo2; q++)
                    {
                        ref var withBlock2 = ref Globals.s_expertRulesAlertCombinedDataEntry[ruleList[q]];
                        // The check uses the rule's own number as the index into
                        // HighPriorityAlert, so that array must reach the highest rule number in
                        // use.
                        if (withBlock2.RulePriority.Value == ExpertRule.RulePriorities.High.Value && !HighPriorityAlert[withBlock2.RuleNumber])
                        {
                            // Passing true suppresses the warning box, but the rule is still
                            // marked as handled below.
                            if (!suppressAlertMessageBoxes)
                            {
                                string message = Resources.ThisIsAnImportantFinding + "  " + Resources.ConfirmThatThisIsNotALaboratoryError + "\r\r";
                                message += withBlock2.OrganismNames.Organism() + "\r";
                                message += withBlock2.RuleDescriptionDisplay;
                                _ = MessageBox.Show(message, Resources.HighPriority, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            // Use this flag unconditionally, so that these alerts are not displayed more than once, in case operator clicks quit data entry button, then re-runs the ABX interp steps with new ABX test result values
                            HighPriorityAlert[withBlock2.RuleNumber] = true;
                        }
                    }
                }
                // Runs after ShowAlertsListBox has been updated, so the layout follows this pass.
                // With expert rules off, it is not called and the layout stays as it was.
                AdjustAlertListBox();
                // Apply ABX background color and clinical report (selective reporting) logic
                // =======================================================================
                {
                    // Sized one past UBound so drug index i maps directly to slot i. The reporting
                    // routine marks which drugs belong in the clinical report.
                    includeAntibioticInReport = new bool[Information.UBound(DataEntryDrugs, 1) + 1];
                    bool selectivelyReportDrugs = true;
                    DataField[] theFieldValues = DataEntryFields;
                    DataFieldOtherInfo[] theFieldValuesOtherInfo = DataEntryFieldsOtherInfo;
                    Drug[] theDrugValues = DataEntryDrugs;
                    CurrentDrug[] theCurrentDrugValues = DataEntryCurrentDrugs;
                    int theCurrentPanelNumber = CurrentPanelNumber;
                    GetSelectiveAntibioticsForReportFromDataReader(ref Globals.s_expertRulesAbxReportingDataEntry, ref includeAntibioticInReport, ref selectivelyReportDrugs, ref theFieldValues, ref theFieldValuesOtherInfo, null, null, ref _dataEntryOrg, ref theDrugValues, ref theCurrentDrugValues, ref theCurrentPanelNumber, ref _dataEntryDrugPanelsSelectiveCurrent);
                    DataEntryFields = theFieldValues;
                    DataEntryFieldsOtherInfo = theFieldValuesOtherInfo;
                    DataEntryDrugs = theDrugValues;
                    DataEntryCurrentDrugs = theCurrentDrugValues;
                    CurrentPanelNumber = theCurrentPanelNumber;
                }
            }
            // The single-drug path skips the loop but repaints with the report flags computed
            // above.
            if (theDrugNumber > 0)
            {
                drugNum = theDrugNumber;
                AdjustBackgroundAndInterpretationText(drugNum, includeAntibioticInReport);
            }
            else
            {
                for (int i = 1, loopTo3 = Information.UBound(DataEntryCurrentDrugs, 1); i <= loopTo3; i++)
                {
                    drugNum = i;
                    AdjustBackgroundAndInterpretationText(drugNum, includeAntibioticInReport);
                }
            }
        }

        /// <summary>
        /// Chooses the expert interpretation when expert rules are on and the raw interpretation
        /// otherwise. It appends the drug's BacTrack flag text when its comment code is non-zero,
        /// then writes the text to label drugNum-1 and colors text box drugNum-1.
        /// </summary>
        private void AdjustBackgroundAndInterpretationText(int drugNum, bool[] includeAntibioticInReport)
        {
            string interpretation;
            string bactrackString;
            {
                ref var withBlock = ref DataEntryCurrentDrugs[drugNum];
                if (Globals.s_ifUseExpertRulesDataEntry)
                {
                    interpretation = withBlock.TestInterpretationExpert;
                }
                else
                {
                    interpretation = withBlock.TestInterpretationRaw;
                }
                if (Globals.s_bactrackComment[drugNum] != 0)
                {
                    bactrackString = Globals.s_bacTrackFlags[Globals.s_bactrackComment[drugNum]];
                }
                else
                {
                    bactrackString = string.Empty;
                }
            }

            // Elretia-specific code 
            string combinedInterpretation = $"{interpretation}{bactrackString}";
            // A result made only of commas is cleared. Example: "," becomes empty, while ",R" is
            // kept. An empty string also passes All, which leaves it empty.
            if (combinedInterpretation.All(c => c == ','))
            {
                combinedInterpretation = string.Empty; // Unassign ESBL if this was the only result (as opposed to ","+phenotypic interpretation)
            }
            _antibioticInterpretationLabels[drugNum - 1].Text = combinedInterpretation;
            // =================================
            if (drugNum >= includeAntibioticInReport.Length || includeAntibioticInReport[drugNum])
            {
                _antibioticTextBoxes[drugNum - 1].BackColor = System.Drawing.Color.White;
            }
            else
            {
                _antibioticTextBoxes[drugNum - 1].BackColor = System.Drawing.Color.LightGray;
            }
        }
    }
}
