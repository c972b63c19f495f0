/*
 * Lets the user pick an organism and an antibiotic for a new species-specific breakpoint, then
 * hands the choice back to the caller. LoadUserSpeciesForm is the only place that sets the test
 * method and resets the result state, so it needs to run before the form loads. The Load handler
 * fills the organism list through UpdateValueList. It also fills the antibiotic list with drugs
 * whose test method maps to the same s_mic value, keeping a position-to-drug map. The two list
 * handlers record the chosen organism and drug and enable OK only when both code labels are
 * filled. After the form closes, RetrieveFormOptions reports either the choice or a cancel.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;
using static CALNEVIO.modConfigurationRoutines;

namespace CALNEVIO
{
    partial class frmAbxBreakpointsSpeciesAdd
    {
        #region Definitions, Translations, Local Data
        /// <summary>
        /// Set from elements 1 and 2 of the parsed organism line, or to empty when that line yields
        /// fewer than three elements.
        /// </summary>
        private string _locOrganismCode;
        private string _locOrganismName;
        /// <summary>
        /// Index into Globals.s_labDrugs; 0 means no drug is chosen, which RetrieveFormOptions
        /// treats as a cancel.
        /// </summary>
        private int _locDrugNumber;
        /// <summary>
        /// Stays true until OK is clicked; the Cancel button and a plain close both leave it true.
        /// </summary>
        private bool _locCancel;
        /// <summary>
        /// Maps a list position plus one to a drug index; slot 0 is never filled by the load loop,
        /// so it keeps the value 0.
        /// </summary>
        private int[] _locLocalAbxNumber;
        /// <summary>
        /// Compared only through Globals.s_mic, so drugs with different test codes still match when
        /// s_mic maps them to the same value.
        /// </summary>
        private Drug.TestCodes TestMethod { get; set; }
        #endregion

        [System.Diagnostics.DebuggerNonUserCode()]
        public frmAbxBreakpointsSpeciesAdd() : base()
        {
            InitializeComponent();
        }

        protected override void ApplyTranslations()
        {
            Frame3.Text = TorroTec_Resources.Resources.OrganismList;
            chkExtendedList.Text = TorroTec_Resources.Resources.ExtendedList1;
            chkOrganismGroups.Text = TorroTec_Resources.Resources.OrganismGroups1;
            Frame2.Text = TorroTec_Resources.Resources.AntibioticList;
            cmdCancel.Text = TorroTec_Resources.Resources.Cancel1;
            cmdOK.Text = TorroTec_Resources.Resources.OK1;
            Label6.Text = TorroTec_Resources.Resources.AntibioticCode;
            Label4.Text = TorroTec_Resources.Resources.OrganismCode;
            Label5.Text = TorroTec_Resources.Resources.ClickOnTheOrganismAndTheAntibioticForTheNewBreakpoint;
            Text = TorroTec_Resources.Resources.AddSpeciesSpecificBreakpoint;
        }

        #region Public Methods
        public void LoadUserSpeciesForm(Drug.TestCodes testMethod_)
        {
            TestMethod = testMethod_;
            // Reset so RetrieveFormOptions reports a cancel until OK is pressed with both an
            // organism and a drug chosen.
            _locCancel = true;
            _locOrganismCode = string.Empty;
            _locDrugNumber = 0;
        }

        /// <summary>
        /// On a cancel only Cancel is written and the other outputs keep the caller's values; on
        /// success Cancel is not touched, so it keeps whatever the caller passed in.
        /// </summary>
        public void RetrieveFormOptions(ref string orgCode, ref string orgName, ref int drugNumber, ref bool Cancel)
        {
            if (_locCancel || string.IsNullOrEmpty(_locOrganismCode) || _locDrugNumber == 0)
            {
                Cancel = true;
            }
            else
            {
                orgCode = _locOrganismCode;
                orgName = _locOrganismName;
                drugNumber = _locDrugNumber;
            }
        }
        #endregion

        #region Event Handlers
        private void chkExtendedList_CheckStateChanged(object eventSender, EventArgs eventArgs)
        {
            int ImportType = 0;
            string XMLElementName = CommonFields.Microbiology.Organism;
            string StruVarType = FieldTypes.Text;
            string UseOnly = "";
            int TypeNumber = 0;
            string DataSource = "HUMAN";
            bool AddOrganismGroups = true;
            string OrganismSpecies = "";
            DoubleBufferedDataGridView BTDataGrid = null;
            // The check state goes in as its integer text: "0" when unchecked, "1" when checked.
            modConfigurationRoutines.UpdateValueList(ref ImportType, ref Globals.s_labDataFields, ref XMLElementName, ref StruVarType, ref UseOnly, lstOrganismList, ((int)chkExtendedList.CheckState).ToString(), ref TypeNumber, ref DataSource, ref AddOrganismGroups, ref OrganismSpecies, null, ref BTDataGrid, false);
            // Clears the selection so that no row from the previous list stays selected after the
            // reload.
            lstOrganismList.SelectedItems.Clear();
        }

        private void chkOrganismGroups_CheckStateChanged(object eventSender, EventArgs eventArgs)
        {
            // If the checkbox is checked than display the list of organism groups. If it is not checked then display the normal organism list.
            if (chkOrganismGroups.Checked)
            {
                // The group list is loaded with a fixed "0" in place of the extended-list state,
                // so that checkbox has no effect while groups are shown.
                chkExtendedList.Enabled = false;
                int ImportType = 0;
                string XMLElementName = "ORGANISMGROUPS";
                string StruVarType = FieldTypes.Text;
                string UseOnly = "";
                int TypeNumber = 0;
                string DataSource = "HUMAN";
                bool AddOrganismGroups = true;
                string OrganismSpecies = "";
                DoubleBufferedDataGridView BTDataGrid = null;
                modConfigurationRoutines.UpdateValueList(ref ImportType, ref Globals.s_labDataFields, ref XMLElementName, ref StruVarType, ref UseOnly, lstOrganismList, 0.ToString(), ref TypeNumber, ref DataSource, ref AddOrganismGroups, ref OrganismSpecies, null, ref BTDataGrid, false);
            }
            else
            {
                chkExtendedList.Enabled = true;
                int ImportType = 0;
                string XMLElementName = CommonFields.Microbiology.Organism;
                string StruVarType = FieldTypes.Text;
                string UseOnly = "";
                int TypeNumber = 0;
                string DataSource = "HUMAN";
                bool AddOrganismGroups = true;
                string OrganismSpecies = "";
                DoubleBufferedDataGridView BTDataGrid = null;
                // Returning to the plain list reloads it with the current extended-list state.
                modConfigurationRoutines.UpdateValueList(ref ImportType, ref Globals.s_labDataFields, ref XMLElementName, ref StruVarType, ref UseOnly, lstOrganismList, ((int)chkExtendedList.CheckState).ToString(), ref TypeNumber, ref DataSource, ref AddOrganismGroups, ref OrganismSpecies, null, ref BTDataGrid, false);
            }

            lstOrganismList.SelectedItems.Clear();
        }

        private void cmdCancel_Click(object eventSender, EventArgs eventArgs)
        {
            _locCancel = true;
            Close();
        }

        private void cmdOK_Click(object eventSender, EventArgs eventArgs)
        {
            _locCancel = false;
            // Only this path sets _locCancel to false; RetrieveFormOptions still checks the
            // organism code and drug number.
            Close();
        }

        private void frmAbxBreakpointsSpeciesAdd_Load(object eventSender, EventArgs eventArgs)
        {
            // Both code labels start empty, so OK stays disabled until an organism and a drug have
            // both been picked.
            lblOrganismCode.Text = string.Empty;
            lblAntibioticCode.Text = string.Empty;

            int ImportType = 0;
            string XMLElementName = CommonFields.Microbiology.Organism;
            string StruVarType = FieldTypes.Text;
            string UseOnly = "";
            int TypeNumber = 0;
            string DataSource = "HUMAN";
            bool AddOrganismGroups = true;
            string OrganismSpecies = "";
            DoubleBufferedDataGridView BTDataGrid = null;
            modConfigurationRoutines.UpdateValueList(ref ImportType, ref Globals.s_labDataFields, ref XMLElementName, ref StruVarType, ref UseOnly, lstOrganismList, ((int)chkExtendedList.CheckState).ToString(), ref TypeNumber, ref DataSource, ref AddOrganismGroups, ref OrganismSpecies, null, ref BTDataGrid, false);

            lstOrganismList.SelectedItems.Clear();

            // Load antibiotic list with the antibiotics that can be added, based on selected test method.
            _locLocalAbxNumber = new int[Information.UBound(Globals.s_labDrugs, 1) + 1];
            var locLocalAbxList = lstLocalAntibioticList;
            // Starts at 1, so entry 0 of s_labDrugs is never offered.
            for (int X = 1, loopTo = Information.UBound(Globals.s_labDrugs, 1); X <= loopTo; X++)
            {
                if (Globals.s_mic[(int)Globals.s_labDrugs[X].TestMethod] == Globals.s_mic[(int)TestMethod])
                {
                    locLocalAbxList.Items.Add(Globals.s_labDrugs[X].DrugNameComplete);
                    // After Add, Items.Count is the new item's 1-based position. For example, if
                    // drugs 2 and 5 match, map[1] is 2 and map[2] is 5.
                    _locLocalAbxNumber[locLocalAbxList.Items.Count] = X;
                }
            }
            // Trims the map to one slot per listed drug plus the unused slot 0.
            Array.Resize(ref _locLocalAbxNumber, locLocalAbxList.Items.Count + 1);
        }

        private void lstLocalAntibioticList_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            // The +1 lines SelectedIndex up with the 1-based map; a SelectedIndex of -1 reads slot
            // 0, which holds 0.
            _locDrugNumber = _locLocalAbxNumber[lstLocalAntibioticList.SelectedIndex + 1];
            lblAntibioticCode.Text = Globals.s_labDrugs[_locDrugNumber].DrugCodeComplete;
            // Both codes must be present before OK is enabled; the organism handler repeats the
            // same check.
            if (!string.IsNullOrEmpty(lblOrganismCode.Text) && !string.IsNullOrEmpty(lblAntibioticCode.Text))
            {
                cmdOK.Enabled = true;
            }
            else
            {
                cmdOK.Enabled = false;
            }
        }

        private void lstOrganismList_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            var ColumnArray = new string[1];
            string NewLine = lstOrganismList.Text;
            int NumberOfFields = 0;
            // Splits the selected line on tabs into ColumnArray, which the call replaces by ref.
            Misc.ParseDelimitedLine(NewLine, "\t", true, ref NumberOfFields, ref ColumnArray, 2);
            // At least three elements are needed because elements 1 and 2 are read; a shorter line
            // clears the organism, which disables OK.
            if (ColumnArray.Count() >= 3)
            {
                _locOrganismCode = ColumnArray[1];
                _locOrganismName = ColumnArray[2];
            }
            else
            {
                _locOrganismCode = string.Empty;
                _locOrganismName = string.Empty;
            }
            lblOrganismCode.Text = _locOrganismCode;
            if (!string.IsNullOrEmpty(lblOrganismCode.Text) && !string.IsNullOrEmpty(lblAntibioticCode.Text))
            {
                cmdOK.Enabled = true;
            }
            else
            {
                cmdOK.Enabled = false;
            }
        }
        #endregion
    }
}
