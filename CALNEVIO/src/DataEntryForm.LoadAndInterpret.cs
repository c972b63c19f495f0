/*
 * Sets up the isolate data-entry form and refreshes the antibiotic results shown on it. The
 * constructor runs LoadDataEntryForm, which builds the code/description grid, calls LoadData,
 * positions the antibiotic-panel controls under the results frame and fills the panel list.
 * AdjustAntibioticBackgroundAndInterpretation runs three expert-rule passes over the shared
 * DataEntryFields, DataEntryDrugs and DataEntryCurrentDrugs arrays, and each pass writes its
 * results back into those properties. It then rebuilds the alerts list, lays it out through
 * AdjustAlertListBox, and hands each drug to AdjustBackgroundAndInterpretationText, which sets
 * that drug's interpretation label and text box colour. Drug arrays are used from index 1, so drug
 * n maps to control n - 1 in the zero-based antibiotic text box and label lists.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO.Ports;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class DataEntryForm : FormTemplate
    {
        #region Declared Variables

        private int[,] _frameFieldNumbers = new int[1, 1]; // holds actual field numbers

        /// <summary>
        /// Holds the form's field text boxes; reading them through the TextBoxList indexer uses
        /// 1-based numbers.
        /// </summary>
        private TextBoxList DataEntryFieldList { get; set; } = new TextBoxList(); // for building DataEntry screen

        // The text boxes by their number (FieldTextBoxNumber, CurrentTextBoxNumber), from 1 as in the
        // Collection of the VB form; a foreach still sees the boxes alone.
        internal class TextBoxList : List<TextBox>
        {
            /// <summary>
            /// Hides List&lt;TextBox&gt;'s indexer only when the variable is typed as TextBoxList,
            /// so list[1] returns base[0] and list[0] throws ArgumentOutOfRangeException; through a
            /// List&lt;TextBox&gt; reference the indexer is zero-based again.
            /// </summary>
            public new TextBox this[int number] => base[number - 1];
        }

        // pointers to specific field in main data entry screen
        private CoreFieldPositions TextBoxFieldNumber { get; set; } = new CoreFieldPositions();

        // positions of specific data file fields
        private CoreFieldPositions DataFileFieldNumber { get; set; } = new CoreFieldPositions();

        private int CurrentDataEntryField { get; set; }
        private int CurrentTextBoxNumber { get; set; }
        private int[] FieldTextBoxNumber { get; set; }
        private int CurrentTextBoxIndex { get; set; }
        private int ResultsFrame { get; set; }
        private int[] TextBoxesPerFrame { get; set; }
        private int NormalTextBoxCount { get; set; }
        private bool UsingBacTrack { get; set; }
        private int FirstAntibioticTextBoxNumber { get; set; }
        private string PreviousSearchText { get; set; }
        private bool DataIsModified { get; set; }
        /// <summary>
        /// The drug-related arrays below are walked from index 1 up to their upper bound, and drug
        /// n there matches text box and label n - 1.
        /// </summary>
        private DataField[] DataEntryFields { get; set; }
        private object[] DataEntryHiddenFieldValue { get; set; }
        private DataFieldOtherInfo[] DataEntryFieldsOtherInfo { get; set; }
        private Drug[] DataEntryDrugs { get; set; }
        private CurrentDrug[] DataEntryCurrentDrugs { get; set; }
        private SpecialBreakpoint[] DataEntrySpeciesBreakpoints { get; set; }
        private CurrentDrug[] DataEntryAdditionalBreakpoints { get; set; }
        /// <summary>
        /// Set by the alert-rule pass in AdjustAntibioticBackgroundAndInterpretation when at least
        /// one alert rule applies; AdjustAlertListBox reads it to show or hide the alerts list.
        /// </summary>
        private bool ShowAlertsListBox { get; set; }
        /// <summary>
        /// Indexed by expert rule number; once an entry is true, that high-priority rule shows no
        /// further message box while this form is open.
        /// </summary>
        private bool[] HighPriorityAlert { get; set; }
        private int[] DrugToField { get; set; }
        private int[] GridColumnsFieldNumber { get; set; }
        private int DefaultTestMethod { get; set; }
        private int NumDrugsInFile { get; set; }
        /// <summary>
        /// These panel arrays start as non-null 1-by-1 arrays; _dataEntryDrugPanelsSelectiveCurrent
        /// is passed by ref to the selective-reporting lookup, which can replace it.
        /// </summary>
        private int[,] _dataEntryDrugPanels = new int[1, 1];
        private int[,] _dataEntryDrugPanelsSelective = new int[1, 1];
        private int[,] _dataEntryDrugPanelsSelectiveCurrent = new int[1, 1];
        private int[,] _drugNumberInPanelSequence = new int[1, 1];
        private DataTable IsolateDataTable { get; set; } = new DataTable();
        private bool F9KeyOn { get; set; }
        private int PrintFormatOption { get; set; }
        private int PrintIsolatesOption { get; set; }
        private int PrintFieldNumber { get; set; }
        private string DataEntryLaboratoryCode { get; set; }
        private string DataEntryCountryCode { get; set; }
        private DateTime DataEntryEntryDate { get; set; }
        private string DataEntrySpecimenCodeNumber { get; set; }
        private string DataEntryOrigin { get; set; }
        private string DataEntryElretiaEsbl { get; set; }
        private string DataEntryLocationType { get; set; }
        private string DataEntryInstitution { get; set; }
        private string DataEntryDepartment { get; set; }
        private bool EditingIsolate { get; set; }
        private bool QCStrainFound { get; set; }
        private string QCStrain { get; set; }
        private string OldCellValue { get; set; } = string.Empty;
        private int CurrentPanelNumber { get; set; }
        private bool CaliperFlag { get; set; }
        private bool ShowVerticlaToolBar { get; set; }
        private bool DifferencesFound { get; set; }
        private bool SameSequence { get; set; }
        private string OriginType { get; set; }
        private bool EditTable { get; set; }
        private string MadagascarEntry { get; set; }
        private bool SelectionChanged { get; set; }

        // Access, save, and release comm port
        private SerialPort CommPort
        {
            // MethodImplOptions.Synchronized on an instance accessor locks on the form instance,
            // so reads and writes of the port are serialized with each other and with other
            // synchronized instance members.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return this._commPort;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._commPort = value;
            }
        }

        // prevent superfluous calls to handlers
        private bool BlockCodeListSelection { get; set; }

        #endregion Declared Variables

        #region Methods

        /// <summary>
        /// The second argument is stored in DifferencesFound and the third in SameSequence; because
        /// they go to LoadDataEntryForm by ref, any change made there stays local to this
        /// constructor.
        /// </summary>
        public DataEntryForm(bool BacTrackFileOutOfDate, bool GiveBacTrackOutOfDateMessage, bool SameSequence)
        {
            InitializeComponent();
            LoadDataEntryForm(ref BacTrackFileOutOfDate, ref GiveBacTrackOutOfDateMessage, ref SameSequence);
        }

        /// <summary>
        /// Puts radio button 1 in the middle of its parent and mirrors button 0's left margin on
        /// the right for button 2; with a parent 300 wide, buttons 80 wide and button 0 at Left 10,
        /// button 1 gets Left 110 and button 2 gets Left 210, leaving 10 pixels on its right.
        /// </summary>
        private void LoadHandler(object s, EventArgs e)
        {
            // center Etest and MIC radio buttons
            this._testMethodOptions[1].Left = (int)Math.Round(this._testMethodOptions[1].Parent.Width / 2d - this._testMethodOptions[1].Width / 2d);
            this._testMethodOptions[2].Left = this._testMethodOptions[2].Parent.Width - this._testMethodOptions[0].Left - this._testMethodOptions[2].Width;
        }

        protected override void ApplyTranslations()
        {
            this.ExitButton.Text = Resources.Exit1;
            this.ViewDatabaseButton.Text = Resources.ViewDatabase1;
            this.SaveIsolateButton.Text = Resources.SaveIsolate1;
            this.FormViewPrintButton.Text = Resources.Print1;
            this.CaliperConfigurationButton.Text = Resources.Caliper1;
            this.ClearFormInputsButton.Text = Resources.Clear1;
            this.BacTrackSummaryButton.Text = Resources.BacTrackSummary1;
            this.ContinueButton.Text = Resources.Continue1;
            this.DeleteIsolateButton.Text = Resources.Delete1;
            this.EditIsolateButton.Text = Resources.EditIsolate1;
            this.DataGridPrintButton.Text = Resources.Print1;
            this.EditTableButton.Text = Resources.EditTable;
            this.ReplaceButton.Text = Resources.Replace1;
            this.FindButton.Text = Resources.Find1;

            this.SearchLabel.Text = Resources.Search;
            this.AlertsLabel.Text = Resources.Alerts;

            this.OriginLabel.Text = Resources.Origin;
            this.SelectiveAntibioticReportingGroupBox.Text = Resources.ClinicalReports;
            this.IncludeAllTestedAntibioticsLabel.Text = Resources.IncludeAllTestedAntibiotics;
            this.IncludeOrExcludeAntibioticsLabel.Text = Resources.IncludeOrExcludeAntibiotics;

            // In EGASP mode the Etest button is labelled as the confirmatory Etest and the MIC
            // button is labelled Etest, so the meaning of the options changes with the mode.
            if (Globals.Laboratory.EGASP_Mode)
            {
                this.EtestRadioButton.Text = Resources.EtestConfirmatory;
                this.MicRadioButton.Text = Resources.Etest1;
                this.DiskRadioButton.Text = Resources.Disk1;
            }
            else
            {
                this.EtestRadioButton.Text = Resources.Etest1;
                this.MicRadioButton.Text = Resources.MIC1;
                this.DiskRadioButton.Text = Resources.Disk1;
            }

            this.AntibioticPanelsLabel.Text = Resources.AntibioticPanel;
            this.DataEntryDescriptionLabel_0.Text = string.Empty;

            this.NumberOfRecordsLabel.Text = Resources.NumberOfRecords;

            // The title is the data-entry caption, a hyphen, then the file path with the file name
            // appended directly, with no separator added between them.
            this.Text = $"{Resources.DataEntry} - {Globals.s_dataEntryFileInfo.FilePath}{Globals.s_dataEntryFileInfo.FileName}";
        }

        private void LoadDataEntryForm(ref bool bacTrackFileOutOfDate, ref bool differencesFound, ref bool sameSequence)
        {
            // Created before LoadData and the positioning below because both read
            // _standardTextBoxes[0] as the reference box.
            this._standardTextBoxes = new List<TextBox>(1) { this.DataEntryTextBox_0 };

            Globals.s_calnevioSection = "DATA ENTRY";

            int j;
            bool largeFontFound = false;
            DifferencesFound = differencesFound;
            SameSequence = sameSequence;

            // make dataset to populate code grid with corresponding code and code description
            var keyDescriptionDataTable = new DataTable();
            keyDescriptionDataTable.Columns.Add(modConfigurationRoutines.CodeTableColumns.Code, typeof(string));
            keyDescriptionDataTable.Columns.Add(modConfigurationRoutines.CodeTableColumns.Description, typeof(string));
            CodeDataGridView.DataSource = keyDescriptionDataTable;
            CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].HeaderText = Resources.Code;
            CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].HeaderText = Resources.Description;
            CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Code].SortMode = DataGridViewColumnSortMode.Programmatic;
            CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description].SortMode = DataGridViewColumnSortMode.Programmatic;
            CodeDataGridView.Sort(CodeDataGridView.Columns[modConfigurationRoutines.CodeTableColumns.Description], ListSortDirection.Ascending);

            // The layout that follows reads TextBoxesPerFrame[ResultsFrame], so it has to come
            // after the data has been loaded.
            LoadData(ref largeFontFound, ref bacTrackFileOutOfDate);

            // position buttons relative to data entry textbox array
            this.AntibioticPanelsLabel.Top = this._standardTextBoxes[0].Top + (this._standardTextBoxes[0].Height * this.TextBoxesPerFrame[this.ResultsFrame]);
            this.AntibioticPanelsLabel.Left = (int)Math.Round(this._dataEntrySections[0].Width * 0.02);
            this.AntibioticPanelsComboBox.Top = this._standardTextBoxes[0].Top + (this._standardTextBoxes[0].Height * this.TextBoxesPerFrame[this.ResultsFrame]) + 2;
            this.AntibioticPanelsComboBox.Left = this._standardTextBoxes[0].Left;

            // The list is filled only when it is empty, so a second call does not add duplicates.
            // Index 0 is the all-antibiotics entry, and indexes 1 to 20 match
            // s_profileNames[1..20], so a selected index k names profile k.
            if (this.AntibioticPanelsComboBox.Items.Count == 0)
            {
                // build combo box listing antibiotic panels
                this.AntibioticPanelsComboBox.Items.Add(Resources.AllAntibiotics);
                for (j = 1; j <= 20; j++)
                {
                    this.AntibioticPanelsComboBox.Items.Add(DynamicTranslator.Organism(Globals.s_profileNames[j]));
                }
                this.AntibioticPanelsComboBox.SelectedIndex = 0;
            }

            SetTabIndicies();
        }

        /// <summary>
        /// Handles Ctrl+S. In grid view it saves only when table editing is on, and it leaves
        /// e.Handled unset there. In form view it marks the key as handled and clicks Save Isolate.
        /// </summary>
        private void Control_S(object s, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.S)
            {
                if (IsolateDisplayGrid.Visible)
                {
                    // only save if changes were made to grid
                    if (EditTable)
                    {
                        // save changes by switching focus to next control
                        base.SelectNextControl(ActiveControl, true, true, true, true);
                        if (UpdateDataEntryGrid("U", true) == DialogResult.Yes)
                        {
                            MessageBox.Show(Resources.ChangesSavedSuccessfully);
                        }
                    }
                }
                else
                {
                    e.Handled = true;
                    this.SaveIsolateButton.PerformClick();
                }
            }
        }

        /// <summary>
        /// Toggles or changes the sort of the clicked column while keeping the previously selected
        /// code selected. It expects the grid to already have a SortedColumn, which the code grid
        /// gets from the initial sort in LoadDataEntryForm.
        /// </summary>
        private void SortDataGrid(object s, DataGridViewCellMouseEventArgs e)
        {
            var dataGridView = (DoubleBufferedDataGridView)s;
            string selectedCode = string.Empty;

            // Store selected row;
            if (dataGridView.SelectedRows.Count == 1)
            {
                selectedCode = DatabaseHelper.NullSafeString(dataGridView.SelectedRows[0].Cells[modConfigurationRoutines.CodeTableColumns.Code].Value);
            }

            // Stays true while sorting and reselecting so selection-change handlers that check it
            // skip the intermediate selections; it is cleared at the end.
            this.BlockCodeListSelection = true;

            // Clicking the column that is already sorted flips its direction, and clicking any
            // other column sorts that column ascending.
            if (dataGridView.SortedColumn.Index == e.ColumnIndex) // reverse old sort
            {
                if (dataGridView.SortOrder == SortOrder.Ascending)
                {
                    dataGridView.Sort(dataGridView.SortedColumn, ListSortDirection.Descending);
                }
                else
                {
                    dataGridView.Sort(dataGridView.SortedColumn, ListSortDirection.Ascending);
                }
            }
            else // new sort
            {
                dataGridView.Sort(dataGridView.Columns[e.ColumnIndex], ListSortDirection.Ascending);
            }

            dataGridView.ClearSelection();

            if (!string.IsNullOrWhiteSpace(selectedCode))
            {
                // Finds the first row whose code equals the stored code (binary, case-sensitive
                // comparison), selects it and scrolls it to the top of the view.
                foreach (DataGridViewRow row in dataGridView.Rows)
                {
                    if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(row.Cells[modConfigurationRoutines.CodeTableColumns.Code].Value, selectedCode, false)))
                    {
                        row.Selected = true;
                        dataGridView.FirstDisplayedScrollingRowIndex = row.Index;
                        break;
                    }
                }
            }

            this.BlockCodeListSelection = false;
        }

        /// <summary>
        /// Returns two lines, the EARS-Net/CAESAR tag caption and a blank line, for the given
        /// field, or an empty list when the laboratory country has no two-letter ISO code or the
        /// field has no tag. For example, the sex field gives " EARS-Net / CAESAR = Gender"
        /// followed by "".
        /// </summary>
        private List<string> AddEARSNetCAESAR_StandardTextBoxLabels(string theFieldName)
        {
            List<string> functionReturnValue = new List<string>();

            bool isoCodeFound = false;
            modLang.GetIsoCountryCode2Letter(Globals.Laboratory.CountryCode, ref isoCodeFound);

            if (isoCodeFound)
            {
                string tag = string.Empty;
                // A null field name is compared as an empty string, and each field constant is
                // also null-coalesced, so a null constant matches only an empty or null name.
                switch (theFieldName ?? "")
                {
                    case var @case when @case == (CommonFields.Hidden.Country_A ?? ""):
                        {
                            tag = "ReportingCountry";
                            break;
                        }

                    case var case1 when case1 == (CommonFields.Hidden.Laboratory ?? ""):
                        {
                            tag = "LaboratoryCode";
                            break;
                        }

                    case var case2 when case2 == (CommonFields.Origin.PatientID ?? ""):
                        {
                            tag = "PatientCounter";
                            break;
                        }

                    case var case3 when case3 == (CommonFields.Origin.Sex ?? ""):
                        {
                            tag = "Gender";
                            break;
                        }

                    case var case4 when case4 == (CommonFields.Origin.Age ?? ""):
                        {
                            tag = "Age";
                            break;
                        }

                    case var case5 when case5 == (CommonFields.Location.Institution ?? ""):
                        {
                            tag = "HospitalId";
                            break;
                        }

                    case var case6 when case6 == (CommonFields.Location.Department ?? ""):
                        {
                            tag = "HospitalUnitType";
                            break;
                        }

                    case var case7 when case7 == (CommonFields.Location.WardType ?? ""):
                        {
                            tag = "PatientType";
                            break;
                        }

                    case var case8 when case8 == (CommonFields.Location.DateOfAdmission ?? ""):
                        {
                            tag = "DateOfHospitalisation";
                            break;
                        }

                    case var case9 when case9 == (CommonFields.Specimen.SpecimenNumber ?? ""):
                        {
                            tag = "IsolateId";
                            break;
                        }

                    case var case10 when case10 == (CommonFields.Specimen.SpecimenDate ?? ""):
                        {
                            tag = "DateUsedForStatistics";
                            break;
                        }

                    case var case11 when case11 == (CommonFields.Specimen.SpecimenType ?? ""):
                        {
                            tag = "Specimen";
                            break;
                        }

                    case var case12 when case12 == (CommonFields.Microbiology.Organism ?? ""):
                        {
                            tag = "Pathogen";
                            break;
                        }

                    case var case13 when case13 == (CommonFields.Microbiology.Serotype ?? ""):
                        {
                            tag = "Serotype";
                            break;
                        }

                    case var case14 when case14 == (CommonFields.Microbiology.MecA_PCR ?? ""):
                        {
                            tag = "ResultPCRmec";
                            break;
                        }

                    case var case15 when case15 == (CommonFields.Microbiology.PBP2A_AGGL ?? ""):
                        {
                            tag = "ResultPbp2aAggl";
                            break;
                        }

                    default:
                        {
                            // Find ESBL & Carbapenem result
                            if (theFieldName ==  (TorroTec.CommonFields.Microbiology.ESBL ?? ""))
                            {
                                tag = CommonFields.Microbiology.ESBL;
                            } else if (theFieldName ==  (TorroTec.CommonFields.Microbiology.CarbapenemResistance ?? ""))
                            {
                                tag = "ResultCarbapenemases";
                            }

                            break;
                        }
                }

                if (!string.IsNullOrEmpty(tag))
                {
                    functionReturnValue.Add(" EARS-Net / CAESAR = " + tag);
                    functionReturnValue.Add("");
                }
            }

            return functionReturnValue;
        }
        /// <summary>
        /// Lays out the code/value list and the alerts list inside the valid-entries group box.
        /// Each height uses the code list's Left offset as the bottom margin and is set only when
        /// the available space is positive.
        /// </summary>
        private void AdjustAlertListBox()
        {
            GroupBox container = ValidEntriesGroupBox;

            if (!ShowAlertsListBox)
            {
                // With no alerts, the code list fills the group box: a height of 400, top of 30
                // and left of 10 give a list height of 360.
                if (container.Height - CodeValueListBox.Top - CodeValueListBox.Left > 0)
                {
                    CodeValueListBox.Height = container.Height - CodeValueListBox.Top - CodeValueListBox.Left;
                }

                AlertsLabel.Visible = false;
                AlertsListBox.Visible = false;
                return;
            }

            // shorten height of code/value listbox as appropriate
            if (container.Height - CodeValueListBox.Top - CodeValueListBox.Left > 0)
            {
                // With alerts shown, the code list takes half the space minus two text lines: with
                // 360 available and a 13-pixel line, (360 / 2) - 26 = 154.
                CodeValueListBox.Height = (container.Height - CodeValueListBox.Top - CodeValueListBox.Left) / 2 - 2 * modMiscellaneous.TextHeight("W", Control.DefaultFont);
            }

            // position alerts grid below code/value grid
            ListBox codeListBox = CodeValueListBox;

            // The alerts list gets the same left, width and height as the code list and starts
            // three text lines below it.
            AlertsListBox.SetBounds(codeListBox.Left, codeListBox.Top + codeListBox.Height + modMiscellaneous.TextHeight("W", Control.DefaultFont) * 3, codeListBox.Width, codeListBox.Height);

            // position caption as appropriate
            ListBox codeListBoxForLabel = CodeValueListBox;

            // The caption goes two text lines below the code list, one line above the alerts list;
            // BoundsSpecified.Location moves it without changing its size.
            AlertsLabel.SetBounds(codeListBoxForLabel.Left, codeListBoxForLabel.Top + codeListBoxForLabel.Height + modMiscellaneous.TextHeight("W", Control.DefaultFont) * 2, 0, 0, BoundsSpecified.Location);

            // show alert listbox items and label
            AlertsListBox.Visible = true;
            AlertsLabel.Visible = true;
        }

        /// <summary>
        /// Recomputes interpretations, alerts and reporting flags, then redraws one drug when
        /// theDrugNumber is positive or every drug otherwise. Only the redraw runs when expert
        /// rules are off; the report array then stays empty, so every text box turns white.
        /// suppressAlertMessageBoxes hides the high-priority pop-ups while still marking those
        /// rules as seen.
        /// </summary>
        private void AdjustAntibioticBackgroundAndInterpretation(ref int theDrugNumber, bool suppressAlertMessageBoxes = false)
        {
            int drugNum;
            ExpertRule optionsDataEntry_2;
            optionsDataEntry_2 = new ExpertRule();
            optionsDataEntry_2.Initialize();
            int[] alertRuleApplies = Array.Empty<int>();
            ExpertRule theOptions3;
            theOptions3 = new ExpertRule();
            theOptions3.Initialize();
            bool[] includeAntibioticInReport = Array.Empty<bool>();
            bool[] applyThisRule = Array.Empty<bool>();

            if (Globals.s_ifUseExpertRulesDataEntry)
            {
                // The organism type is refreshed through locals because properties of
                // _dataEntryOrg cannot be passed by ref; the results are copied back before the
                // rule passes use the organism.
                int organismTypeValue = this._dataEntryOrg.TypeValue;
                string organismTypeString = this._dataEntryOrg.TypeString;
                CodeLookup.GetOrganismType(ref organismTypeValue, ref organismTypeString);
                this._dataEntryOrg.TypeValue = organismTypeValue;
                this._dataEntryOrg.TypeString = organismTypeString;

                // get listing of R and I/S/I_I interpretations (expert rules and/or raw data file)
                string TheSection = "DATA ENTRY";
                bool PrintMessages = true;
                DataField[] theDataFields = DataEntryFields;
                DataFieldOtherInfo[] theDataFieldOtherInfo = DataEntryFieldsOtherInfo;
                int tempArg = CurrentPanelNumber;
                Drug[] theDrugs = DataEntryDrugs;
                CurrentDrug[] theApplicableDrugs = DataEntryCurrentDrugs;
                bool IncludeDiscAndPipRatios = false;
                modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref TheSection, ref Globals.s_expertRulesAbxInterpretationDataEntry, ref alertRuleApplies, ref theOptions3, ref PrintMessages, ref theDataFields, ref theDataFieldOtherInfo, null, null, this._dataEntryOrg, ref tempArg, ref theDrugs, ref theApplicableDrugs, ref IncludeDiscAndPipRatios, ref applyThisRule);
                DataEntryFields = theDataFields;
                DataEntryFieldsOtherInfo = theDataFieldOtherInfo;
                CurrentPanelNumber = tempArg;
                DataEntryDrugs = theDrugs;
                DataEntryCurrentDrugs = theApplicableDrugs;

                // replace interpretation if expert rule overrides
                for (int i = 1, loopTo = Information.UBound(DataEntryCurrentDrugs, 1); i <= loopTo; i++) // include ampS/ampSI columns
                {
                    if (Globals.s_ifUseExpertRulesDataEntry)
                    {
                        DataEntryCurrentDrugs[i].TestInterpretationExpert = modAnalysisRoutines.ExpertRules.GetExpertInterpretation(Globals.s_expertRulesAbxInterpretationDataEntry, alertRuleApplies, DataEntryDrugs, DataEntryCurrentDrugs, i);
                    }
                }

                // get an alerts listing
                var situation = new int[1];
                string TheSection1 = "DATA ENTRY";
                bool PrintMessages1 = true;
                DataField[] theDataFields1 = DataEntryFields;
                DataFieldOtherInfo[] theDataFieldOtherInfo1 = DataEntryFieldsOtherInfo;
                int tempArg2 = CurrentPanelNumber;
                Drug[] theDrugs1 = DataEntryDrugs;
                CurrentDrug[] theApplicableDrugs1 = DataEntryCurrentDrugs;
                bool IncludeDiscAndPipRatios1 = false;
                modAnalysisRoutines.ExpertRules.GetApplicableExpertRules(ref TheSection1, ref Globals.s_expertRulesAlertCombinedDataEntry, ref situation, ref optionsDataEntry_2, ref PrintMessages1, ref theDataFields1, ref theDataFieldOtherInfo1, null, null, this._dataEntryOrg, ref tempArg2, ref theDrugs1, ref theApplicableDrugs1, ref IncludeDiscAndPipRatios1, ref applyThisRule);
                DataEntryFields = theDataFields1;
                DataEntryFieldsOtherInfo = theDataFieldOtherInfo1;
                CurrentPanelNumber = tempArg2;
                DataEntryDrugs = theDrugs1;
                DataEntryCurrentDrugs = theApplicableDrugs1;
                this.ShowAlertsListBox = Information.UBound(situation, 1) > 0;
                if (this.ShowAlertsListBox)
                {
                    // Each applicable rule adds a header line with source, number and priority,
                    // then indented organism, description and flag lines, its messages, and a
                    // blank separator.
                    this.AlertsListBox.Items.Clear();
                    this.AlertsListBox.Items.Add("");
                    for (int i = 1, loopTo1 = Information.UBound(situation, 1); i <= loopTo1; i++)
                    {
                        ref var theRules = ref Globals.s_expertRulesAlertCombinedDataEntry[situation[i]];

                        // For the first version, print the full rule with numbering, organism, situation, and reaction

                        this.AlertsListBox.Items.Add($" {theRules.RuleSourceDisplay}-{theRules.RuleNumber}     {theRules.RulePriority.DisplayText}");
                        this.AlertsListBox.Items.Add("    " + DynamicTranslator.Organism(theRules.OrganismNames));
                        this.AlertsListBox.Items.Add("    " + theRules.RuleDescriptionDisplay);
                        if (theRules.QualityControlAlert)
                        {
                            this.AlertsListBox.Items.Add("    " + Resources.QualityControlAlert + TextConstants.HyphenSpacer + DynamicTranslator.ExpertRule(Globals.s_qualityControlAlerts[theRules.QualityControlProblem]));
                        }

                        if (theRules.ImportantSpecies)
                        {
                            this.AlertsListBox.Items.Add("    " + Resources.ImportantSpecies);
                        }

                        if (theRules.ImportantAbxResistance)
                        {
                            this.AlertsListBox.Items.Add("    " + Resources.ImportantResistance);
                        }

                        if (theRules.SaveIsolate)
                        {
                            this.AlertsListBox.Items.Add("    " + Resources.SaveTheIsolate);
                        }

                        if (theRules.SendToReferenceLaboratory)
                        {
                            this.AlertsListBox.Items.Add("    " + Resources.SendToAReferenceLaboratory);
                        }

                        if (theRules.InfectionControlAlert)
                        {
                            this.AlertsListBox.Items.Add("    " + Resources.InfectionControlAlert);
                        }

                        if (theRules.TherapyComment)
                        {
                            this.AlertsListBox.Items.Add("    " + Resources.TherapyComment);
                        }

                        if (theRules.OtherAlert)
                        {
                            this.AlertsListBox.Items.Add("    " + Resources.OtherAlert);
                        }

                        // When the microbiologist and clinical-report messages are both present
                        // and identical, they are shown once under a combined heading; otherwise
                        // each non-blank message gets its own heading.
                        if (!string.IsNullOrWhiteSpace(theRules.MicrobiologistMessage) && !string.IsNullOrWhiteSpace(theRules.ClinicalReportMessage) && (theRules.MicrobiologistMessage ?? "") == (theRules.ClinicalReportMessage ?? ""))
                        {
                            this.AlertsListBox.Items.Add("    " + Resources.MicrobiologistAndClinicalReportMessage);
                            this.AlertsListBox.Items.Add("    " + theRules.MicrobiologistMessage);
                        }
                        else
                        {
                            if (!string.IsNullOrWhiteSpace(theRules.MicrobiologistMessage))
                            {
                                this.AlertsListBox.Items.Add("    " + Resources.MicrobiologistMessage);
                                this.AlertsListBox.Items.Add("    " + theRules.MicrobiologistMessage);
                            }

                            if (!string.IsNullOrWhiteSpace(theRules.ClinicalReportMessage))
                            {
                                if (this.AlertsListBox.Items.Count > 0)
                                {
                                    this.AlertsListBox.Items.Add(string.Empty);
                                }

                                this.AlertsListBox.Items.Add("    " + Resources.ClinicalReportMessage);
                                this.AlertsListBox.Items.Add("    " + theRules.ClinicalReportMessage);
                            }
                        }

                        this.AlertsListBox.Items.Add("");
                    }

                    // message box for high priority items
                    for (int i = 1, loopTo2 = Information.UBound(situation, 1); i <= loopTo2; i++)
                    {
                        ref var theRules = ref Globals.s_expertRulesAlertCombinedDataEntry[situation[i]];
                        if (theRules.RulePriority.Value == ExpertRule.RulePriorities.High.Value)
                        {
                            if (!this.HighPriorityAlert[theRules.RuleNumber])
                            {
                                if (!suppressAlertMessageBoxes)
                                {
                                    _ = MessageBox.Show(Resources.ThisIsAnImportantFinding + "  " + Resources.ConfirmThatThisIsNotALaboratoryError + "\r\r" + DynamicTranslator.Organism(theRules.OrganismNames) + "\r" + theRules.RuleDescriptionDisplay, Resources.HighPriority, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                }

                                this.HighPriorityAlert[theRules.RuleNumber] = true;
                            }
                        }
                    }
                }

                // Called whether or not any alert applies, so the list is hidden and the code list
                // is resized when there are none.
                this.AdjustAlertListBox();

                // Get the applicable selective antibiotics (expert rules and/or defaults)

                includeAntibioticInReport = new bool[Information.UBound(DataEntryDrugs, 1) + 1];
                bool getAllApplicable = true;
                DataField[] theDataFields2 = DataEntryFields;
                DataFieldOtherInfo[] theDataFieldOtherInfo2 = DataEntryFieldsOtherInfo;
                Drug[] theDrugs2 = DataEntryDrugs;
                CurrentDrug[] theApplicableDrugs2 = DataEntryCurrentDrugs;
                int tempArg3 = CurrentPanelNumber;
                modReports.GetSelectiveAntibioticsForReportFromDataReader(ref Globals.s_expertRulesAbxReportingDataEntry, ref includeAntibioticInReport, ref getAllApplicable, ref theDataFields2, ref theDataFieldOtherInfo2, null, null, ref this._dataEntryOrg, ref theDrugs2, ref theApplicableDrugs2, ref tempArg3, ref this._dataEntryDrugPanelsSelectiveCurrent);
                DataEntryFields = theDataFields2;
                DataEntryFieldsOtherInfo = theDataFieldOtherInfo2;
                DataEntryDrugs = theDrugs2;
                DataEntryCurrentDrugs = theApplicableDrugs2;
                CurrentPanelNumber = tempArg3;
            }

            // The report array passed down is empty when expert rules are off, and
            // AdjustBackgroundAndInterpretationText treats out-of-range drugs as included.
            if (theDrugNumber > 0)
            {
                drugNum = theDrugNumber;
                this.AdjustBackgroundAndInterpretationText(drugNum, includeAntibioticInReport);
            }
            else
            {
                for (int i = 1, loopTo3 = Information.UBound(DataEntryCurrentDrugs, 1); i <= loopTo3; i++)
                {
                    drugNum = i;
                    this.AdjustBackgroundAndInterpretationText(drugNum, includeAntibioticInReport);
                }
            }
        }

        /// <summary>
        /// Sets the interpretation label of drug drugNum to its expert (or, with expert rules off,
        /// raw) interpretation followed by any BacTrack flag text, and colours its text box by
        /// report inclusion. The drug index is 1-based and the controls are 0-based.
        /// </summary>
        private void AdjustBackgroundAndInterpretationText(int drugNum, bool[] includeAntibioticInReport)
        {
            // Avoid clearing labels so clinical summary report can be completed before results are confirmed, i.e. "Results confirmed by ..."
            string rawInterpretationText, expertInterpretationText, bactrackFlagsText;
            ref var theCurrentDrugs = ref DataEntryCurrentDrugs[drugNum];
            if (Globals.s_ifUseExpertRulesDataEntry)
            {
                expertInterpretationText = theCurrentDrugs.TestInterpretationExpert;
            }
            else
            {
                expertInterpretationText = theCurrentDrugs.TestInterpretationRaw;
            }
            // A BacTrack comment of 0 means no flag; otherwise the comment value selects the flag
            // text from s_bacTrackFlags.
            if (Globals.s_bactrackComment[drugNum] != 0)
            {
                bactrackFlagsText = Globals.s_bacTrackFlags[Globals.s_bactrackComment[drugNum]];
            }
            else
            {
                bactrackFlagsText = string.Empty;
            }
            rawInterpretationText = $"{expertInterpretationText}{bactrackFlagsText}";

            // Clear text that consists only of commas
            if (rawInterpretationText.All(c => c == ','))
            {
                rawInterpretationText = string.Empty;
            }

            this._antibioticInterpretationLabels[drugNum - 1].Text = rawInterpretationText;
            // A drug beyond the end of the array is treated as included; for example, with the
            // empty array from a run without expert rules, every drug's box is white, and only
            // drugs marked false turn light gray.
            if (drugNum >= includeAntibioticInReport.Length || includeAntibioticInReport[drugNum])
            {
                this._antibioticTextBoxes[drugNum - 1].BackColor = Color.White;
            }
            else
            {
                this._antibioticTextBoxes[drugNum - 1].BackColor = Color.LightGray;
            }
        }

        #endregion Methods
    }
}
