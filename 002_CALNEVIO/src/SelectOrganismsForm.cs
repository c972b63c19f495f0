using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Choice of organisms (twin of VB frmBrowseOrganisms): the laboratory's organism list on the left, the chosen organisms on
    /// the right. The organism arrays are 1-based (slot 0 unused). In SingleOrganism mode a new choice replaces the old one.
    /// </summary>
    internal class SelectOrganismsForm : FormTemplate
    {
        public enum FormModeOptions
        {
            SingleOrganism,
            MultiSelect
        }

        private readonly FormModeOptions FormMode;
        private Organism[] m_Organisms = new Organism[1];
        private string SearchText = string.Empty;

        public SelectOrganismsForm(FormModeOptions formMode)
        {
            InitializeComponent();
            FormMode = formMode;
            chkGroupOrganisms.Visible = formMode == FormModeOptions.MultiSelect;
        }

        public void InitializeOrganismList(Organism[] theOrganisms, bool groupOrganisms = false)
        {
            m_Organisms = (Organism[])(theOrganisms ?? new Organism[1]).Clone();
            if (m_Organisms.Length == 0) m_Organisms = new Organism[1];
            chkGroupOrganisms.Checked = groupOrganisms;
            lstAnalysisOrganisms.Items.Clear();
            for (int i = 1; i < m_Organisms.Length; i++)
                lstAnalysisOrganisms.Items.Add(m_Organisms[i].Code + "\t" + DynamicTranslator.Organism(m_Organisms[i].Name));
        }

        public void RetrieveFormOptions(ref Organism[] theOrganisms, ref bool groupOrganisms)
        {
            theOrganisms = m_Organisms;
            groupOrganisms = chkGroupOrganisms.Checked;
        }

        private void FillOrganismList(bool organismGroups)
        {
            int fieldNumber = 0;
            string listVariable = organismGroups ? "ORGANISMGROUPS" : "ORGANISM";
            string variableType = FieldTypes.Text;
            string description = string.Empty;
            int maxTextLength = 0;
            string sourceType = "HUMAN";
            bool setBreakpoints = false;
            string serotypeOrganism = string.Empty;
            DoubleBufferedDataGridView dataGrid = null;
            string listLength = organismGroups ? "0" : ((int)chkExtendedList.CheckState).ToString();
            modConfigurationRoutines.UpdateValueList(ref fieldNumber, ref Globals.s_labDataFields, ref listVariable, ref variableType, ref description, lstOrganismList, listLength, ref maxTextLength, ref sourceType, ref setBreakpoints, ref serotypeOrganism, null, ref dataGrid, false);
        }

        private void AddOrganism(string theOrganismCode)
        {
            string code = (theOrganismCode ?? string.Empty).Trim();
            if (code.Length == 0) return;
            if (FormMode == FormModeOptions.SingleOrganism)
            {
                m_Organisms = new Organism[1];
                lstAnalysisOrganisms.Items.Clear();
            }
            string organismName = string.Empty;
            bool userMessage = true;
            modAnalysisRoutines.AddOrganismToAnalysisList(ref m_Organisms, ref code, ref organismName, ref userMessage);
            if (code != string.Empty)
                lstAnalysisOrganisms.Items.Add(code + "\t" + organismName);
        }

        // the code is the text before the first tab of a list line
        private static string CodeOf(string listLine)
        {
            int tab = (listLine ?? string.Empty).IndexOf('\t');
            return tab > 0 ? listLine.Substring(0, tab) : (listLine ?? string.Empty);
        }

        private void AddOrganismsToList()
        {
            int added = 0;
            for (int i = 0; i < lstOrganismList.Items.Count; i++)
            {
                if (!lstOrganismList.GetSelected(i)) continue;
                AddOrganism(CodeOf(lstOrganismList.Items[i].ToString()));
                added++;
            }
            lstOrganismList.ClearSelected();
            if (added == 0) AddOrganism(txtOrganismCode.Text);
            txtOrganismCode.Text = string.Empty;
            txtSearchValue.Text = string.Empty;
        }

        private void SelectOrganismsForm_Load(object sender, EventArgs e)
        {
            FillOrganismList(false);
        }

        private void cmdOrgMoveRight_Click(object sender, EventArgs e)
        {
            AddOrganismsToList();
        }

        private void cmdOrgMoveLeft_Click(object sender, EventArgs e)
        {
            int keepSelected = lstAnalysisOrganisms.SelectedIndex;
            for (int i = lstAnalysisOrganisms.Items.Count - 1; i >= 0; i--)
            {
                if (!lstAnalysisOrganisms.GetSelected(i)) continue;
                // list position i holds organism i + 1
                for (int n = i + 1; n < m_Organisms.Length - 1; n++)
                    m_Organisms[n] = m_Organisms[n + 1];
                Array.Resize(ref m_Organisms, m_Organisms.Length - 1);
                lstAnalysisOrganisms.Items.RemoveAt(i);
            }
            if (keepSelected >= 0 && keepSelected < lstAnalysisOrganisms.Items.Count)
                lstAnalysisOrganisms.SelectedIndex = keepSelected;
        }

        private void cmdClearList_Click(object sender, EventArgs e)
        {
            m_Organisms = new Organism[1];
            lstAnalysisOrganisms.Items.Clear();
        }

        private void chkExtendedList_CheckStateChanged(object sender, EventArgs e)
        {
            FillOrganismList(false);
        }

        private void chkOrganismGroups_CheckStateChanged(object sender, EventArgs e)
        {
            chkExtendedList.Enabled = !chkOrganismGroups.Checked;
            FillOrganismList(chkOrganismGroups.Checked);
        }

        private void lstOrganismList_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lstOrganismList.SelectedIndex >= 0)
                txtOrganismCode.Text = CodeOf(lstOrganismList.Text);
        }

        private void txtOrganismCode_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar != (char)Keys.Return) return;
            e.Handled = true;
            if (txtOrganismCode.Text.Trim() != string.Empty)
                AddOrganism(txtOrganismCode.Text);
            txtOrganismCode.Text = string.Empty;
        }

        private void txtSearchValue_TextChanged(object sender, EventArgs e)
        {
            DoubleBufferedDataGridView dataGrid = null;
            TextBox searchBox = txtSearchValue;
            ListBox valueList = lstOrganismList;
            modDatabaseTools.SearchValueList(ref SearchText, ref searchBox, ref valueList, ref dataGrid);
        }

        #region Designer

        private GroupBox Frame1;
        private ListBox lstOrganismList;
        private ListBox lstAnalysisOrganisms;
        private TextBox txtOrganismCode;
        private TextBox txtSearchValue;
        private Label lblOrganismCode;
        private Label lblSearch;
        private CheckBox chkExtendedList;
        private CheckBox chkOrganismGroups;
        private CheckBox chkGroupOrganisms;
        private Button cmdOrgMoveRight;
        private Button cmdOrgMoveLeft;
        private Button cmdClearList;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            Frame1 = new GroupBox();
            lstOrganismList = new ListBox();
            lstAnalysisOrganisms = new ListBox();
            txtOrganismCode = new TextBox();
            txtSearchValue = new TextBox();
            lblOrganismCode = new Label();
            lblSearch = new Label();
            chkExtendedList = new CheckBox();
            chkOrganismGroups = new CheckBox();
            chkGroupOrganisms = new CheckBox();
            cmdOrgMoveRight = new Button();
            cmdOrgMoveLeft = new Button();
            cmdClearList = new Button();
            cmdOK = new Button();
            cmdCancel = new Button();
            Frame1.SuspendLayout();
            SuspendLayout();
            //
            // Frame1
            //
            Frame1.Controls.Add(lblOrganismCode);
            Frame1.Controls.Add(txtOrganismCode);
            Frame1.Controls.Add(lblSearch);
            Frame1.Controls.Add(txtSearchValue);
            Frame1.Controls.Add(lstOrganismList);
            Frame1.Controls.Add(chkExtendedList);
            Frame1.Controls.Add(chkOrganismGroups);
            Frame1.Location = new Point(12, 8);
            Frame1.Name = "Frame1";
            Frame1.Size = new Size(330, 330);
            Frame1.Text = TorroTec_Resources.Resources.OrganismList;
            //
            // lblOrganismCode
            //
            lblOrganismCode.Location = new Point(8, 22);
            lblOrganismCode.Name = "lblOrganismCode";
            lblOrganismCode.Size = new Size(110, 20);
            lblOrganismCode.Text = TorroTec_Resources.Resources.OrganismCode;
            //
            // txtOrganismCode
            //
            txtOrganismCode.Location = new Point(120, 20);
            txtOrganismCode.Name = "txtOrganismCode";
            txtOrganismCode.Size = new Size(80, 20);
            txtOrganismCode.KeyPress += txtOrganismCode_KeyPress;
            //
            // lblSearch
            //
            lblSearch.Location = new Point(8, 48);
            lblSearch.Name = "lblSearch";
            lblSearch.Size = new Size(110, 20);
            lblSearch.Text = "Search";
            //
            // txtSearchValue
            //
            txtSearchValue.Location = new Point(120, 46);
            txtSearchValue.Name = "txtSearchValue";
            txtSearchValue.Size = new Size(200, 20);
            txtSearchValue.TextChanged += txtSearchValue_TextChanged;
            //
            // lstOrganismList
            //
            lstOrganismList.Location = new Point(8, 74);
            lstOrganismList.Name = "lstOrganismList";
            lstOrganismList.SelectionMode = SelectionMode.MultiExtended;
            lstOrganismList.Size = new Size(312, 212);
            lstOrganismList.SelectedIndexChanged += lstOrganismList_SelectedIndexChanged;
            lstOrganismList.DoubleClick += cmdOrgMoveRight_Click;
            //
            // chkExtendedList
            //
            chkExtendedList.Location = new Point(8, 298);
            chkExtendedList.Name = "chkExtendedList";
            chkExtendedList.Size = new Size(150, 22);
            chkExtendedList.Text = TorroTec_Resources.Resources.ExtendedList1;
            chkExtendedList.CheckStateChanged += chkExtendedList_CheckStateChanged;
            //
            // chkOrganismGroups
            //
            chkOrganismGroups.Location = new Point(165, 298);
            chkOrganismGroups.Name = "chkOrganismGroups";
            chkOrganismGroups.Size = new Size(155, 22);
            chkOrganismGroups.Text = TorroTec_Resources.Resources.OrganismGroups1;
            chkOrganismGroups.CheckStateChanged += chkOrganismGroups_CheckStateChanged;
            //
            // cmdOrgMoveRight
            //
            cmdOrgMoveRight.Location = new Point(350, 140);
            cmdOrgMoveRight.Name = "cmdOrgMoveRight";
            cmdOrgMoveRight.Size = new Size(36, 25);
            cmdOrgMoveRight.Text = ">";
            cmdOrgMoveRight.Click += cmdOrgMoveRight_Click;
            //
            // cmdOrgMoveLeft
            //
            cmdOrgMoveLeft.Location = new Point(350, 175);
            cmdOrgMoveLeft.Name = "cmdOrgMoveLeft";
            cmdOrgMoveLeft.Size = new Size(36, 25);
            cmdOrgMoveLeft.Text = "<";
            cmdOrgMoveLeft.Click += cmdOrgMoveLeft_Click;
            //
            // lstAnalysisOrganisms
            //
            lstAnalysisOrganisms.Location = new Point(394, 16);
            lstAnalysisOrganisms.Name = "lstAnalysisOrganisms";
            lstAnalysisOrganisms.SelectionMode = SelectionMode.MultiExtended;
            lstAnalysisOrganisms.Size = new Size(300, 290);
            lstAnalysisOrganisms.DoubleClick += cmdOrgMoveLeft_Click;
            //
            // chkGroupOrganisms
            //
            chkGroupOrganisms.Location = new Point(394, 312);
            chkGroupOrganisms.Name = "chkGroupOrganisms";
            chkGroupOrganisms.Size = new Size(300, 22);
            chkGroupOrganisms.Text = "Group organisms";
            //
            // cmdClearList
            //
            cmdClearList.Location = new Point(394, 348);
            cmdClearList.Name = "cmdClearList";
            cmdClearList.Size = new Size(90, 25);
            cmdClearList.Text = "Clear list";
            cmdClearList.Click += cmdClearList_Click;
            //
            // cmdOK
            //
            cmdOK.DialogResult = DialogResult.OK;
            cmdOK.Location = new Point(514, 348);
            cmdOK.Name = "cmdOK";
            cmdOK.Size = new Size(86, 25);
            cmdOK.Text = TorroTec_Resources.Resources.OK1;
            //
            // cmdCancel
            //
            cmdCancel.DialogResult = DialogResult.Cancel;
            cmdCancel.Location = new Point(608, 348);
            cmdCancel.Name = "cmdCancel";
            cmdCancel.Size = new Size(86, 25);
            cmdCancel.Text = TorroTec_Resources.Resources.Cancel1;
            //
            // SelectOrganismsForm
            //
            CancelButton = cmdCancel;
            ClientSize = new Size(706, 385);
            Controls.Add(Frame1);
            Controls.Add(cmdOrgMoveRight);
            Controls.Add(cmdOrgMoveLeft);
            Controls.Add(lstAnalysisOrganisms);
            Controls.Add(chkGroupOrganisms);
            Controls.Add(cmdClearList);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmBrowseOrganisms";
            Text = TorroTec_Resources.Resources.OrganismList;
            Load += SelectOrganismsForm_Load;
            Frame1.ResumeLayout(false);
            Frame1.PerformLayout();
            ResumeLayout(false);
        }

        #endregion
    }
}
