/*
 * Lets the user build a list of organisms, typed by code or picked from a value list, and keeps it
 * twice: in the right-hand list and in the _organisms array, where list row i is array slot i + 1.
 * The caller fills both through InitializeOrganismList and reads them back through
 * RetrieveFormOptions. Adding passes the array by ref to
 * modAnalysisRoutines.AddOrganismToAnalysisList, and removing shifts slots down and shrinks the
 * array by one. The left list comes from modConfigurationRoutines.UpdateValueList and is filtered
 * by the search box, and in single mode the add controls switch off once one organism is chosen.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Picks the organisms of an analysis or export (twin of the old frmBrowseOrganisms). The
    /// chosen organisms are kept from index 1; slot 0 is never used. Every list entry is
    /// "code&lt;Tab&gt;name".
    /// </summary>
    public partial class SelectOrganismsForm : FormTemplate
    {
        public enum FormModeOptions
        {
            MultiSelect,
            SingleOrganism
        }

        private readonly FormModeOptions _formMode;
        /// <summary>
        /// A one-slot array is the empty state, because slot 0 is never used.
        /// </summary>
        private Organism[] _organisms = new Organism[1];
        private string _searchText = string.Empty;

        public SelectOrganismsForm(FormModeOptions formMode)
        {
            InitializeComponent();
            _formMode = formMode;
            GroupOrganismsCheckbox.Visible = formMode == FormModeOptions.MultiSelect;
            // Single mode allows only one row to be picked at a time in the left list.
            OrganismListBox.SelectionMode = formMode == FormModeOptions.MultiSelect ? SelectionMode.MultiExtended : SelectionMode.One;
        }

        public void InitializeOrganismList(Organism[] organisms, bool groupOrganisms = false)
        {
            // The shallow copy means the slot shifts in RemoveButton_Click never write into the
            // caller's array.
            _organisms = (Organism[])organisms.Clone();
            GroupOrganismsCheckbox.Checked = groupOrganisms;

            AnalysisOrganismsListBox.Items.Clear();
            // UBound is the last index, so a one-slot array adds no rows.
            for (int i = 1; i <= Information.UBound(_organisms); i++)
                AnalysisOrganismsListBox.Items.Add(_organisms[i].Code + "\t" + DynamicTranslator.Organism(_organisms[i].Name));

            UpdateAddControls();
        }

        public void RetrieveFormOptions(ref Organism[] organisms, ref bool groupOrganisms)
        {
            // This hands back the form's own array, not a copy.
            organisms = _organisms;
            groupOrganisms = GroupOrganismsCheckbox.Checked;
        }

        private static string CodeOf(string listEntry)
        {
            // For example, "ABC<Tab>Name" gives "ABC", and an entry with no tab is returned whole.
            int tab = listEntry.IndexOf('\t');
            return tab < 0 ? listEntry : listEntry.Substring(0, tab);
        }

        // One organism at most in single mode: adding stops once it is chosen.
        private void UpdateAddControls()
        {
            // In multi mode adding is always allowed; in single mode it is allowed only while the
            // right list is empty.
            bool canAdd = _formMode == FormModeOptions.MultiSelect || AnalysisOrganismsListBox.Items.Count == 0;
            AddButton.Enabled = canAdd;
            OrganismCodeTextBox.Enabled = canAdd;
            OrganismListBox.Enabled = canAdd;
        }

        private void AddOrganismsToList(bool loadFromListBox)
        {
            int itemCounter = 0;
            if (loadFromListBox)
            {
                for (int i = 0; i < OrganismListBox.Items.Count; i++)
                {
                    if (!OrganismListBox.GetSelected(i))
                        continue;

                    itemCounter++;
                    AddOrganismToAnalysisListAndDisplay(CodeOf(OrganismListBox.Items[i].ToString()));
                    // Deselecting each row after it is added means a second click does not add it
                    // again.
                    OrganismListBox.SetSelected(i, false);
                }
            }

            // The typed code is used only when nothing in the list was selected.
            if (itemCounter == 0 && OrganismCodeTextBox.Text.Trim() != string.Empty)
                AddOrganismToAnalysisListAndDisplay(OrganismCodeTextBox.Text.Trim());

            // Clearing after the loop also removes any code that the SelectedIndexChanged handler
            // copied in while selections changed, and clearing the search box runs the search
            // again with empty text.
            OrganismCodeTextBox.Text = string.Empty;
            SearchTextBox.Text = string.Empty;
            UpdateAddControls();
        }

        private void AddOrganismToAnalysisListAndDisplay(string organismCode)
        {
            // This refuses the add whichever path called it, once single mode already holds an
            // organism.
            if (_formMode == FormModeOptions.SingleOrganism && AnalysisOrganismsListBox.Items.Count > 0)
                return;

            string organismName = string.Empty;
            bool userMessage = true;
            // The list row is built only from the code and name the routine hands back through
            // ref.
            modAnalysisRoutines.AddOrganismToAnalysisList(ref _organisms, ref organismCode, ref organismName, ref userMessage);
            // The routine clears the code of an organism it refuses.
            if (organismCode != string.Empty)
                AnalysisOrganismsListBox.Items.Add(organismCode + "\t" + organismName);
        }

        private void LoadOrganismList()
        {
            int fieldNumber = 0, maxTextLength = 0;
            // The group checkbox decides which value list fills OrganismListBox.
            string listVariable = OrganismGroupsCheckbox.Checked ? "ORGANISMGROUPS" : "ORGANISM";
            string variableType = FieldTypes.Text, description = Resources.Organism, sourceType = string.Empty, organismForSerotype = string.Empty;
            bool setBreakpoints = false;
            TorroTec.DoubleBufferedDataGridView dataGrid = null;
            // The group list ignores the extended setting.
            string listLength = !OrganismGroupsCheckbox.Checked && ExtendedListCheckbox.Checked ? "1" : "0";
            modConfigurationRoutines.UpdateValueList(ref fieldNumber, ref Globals.s_labDataFields, ref listVariable, ref variableType, ref description,
                OrganismListBox, listLength, ref maxTextLength, ref sourceType, ref setBreakpoints, ref organismForSerotype, null, ref dataGrid);
        }

        private void SelectOrganismsForm_Load(object sender, EventArgs e)
        {
            OrganismCodeTextBox.Text = string.Empty;
            SearchTextBox.Text = string.Empty;
            LoadOrganismList();
            // Focus starts on the code box, so a code can be typed and confirmed with Enter
            // straight away.
            OrganismCodeTextBox.Select();
        }

        private void ExtendedListCheckbox_CheckedChanged(object sender, EventArgs e) => LoadOrganismList();

        private void OrganismGroupsCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            // The extended setting is disabled while groups are shown, because the group list
            // ignores it.
            ExtendedListCheckbox.Enabled = !OrganismGroupsCheckbox.Checked;
            LoadOrganismList();
        }

        private void AddButton_Click(object sender, EventArgs e) => AddOrganismsToList(true);

        private void RemoveButton_Click(object sender, EventArgs e)
        {
            // In extended mode this is the first selected row, or -1 when none is selected.
            int keepSelected = AnalysisOrganismsListBox.SelectedIndex;
            // Walks backwards so each removal leaves the indexes still to visit unchanged; list
            // item i is array slot i + 1.
            for (int i = AnalysisOrganismsListBox.Items.Count - 1; i >= 0; i--)
            {
                if (!AnalysisOrganismsListBox.GetSelected(i))
                    continue;

                // Example: with 3 rows (slots 1 to 3), removing row 0 copies slot 2 into 1 and
                // slot 3 into 2, and the resize then drops slot 3.
                for (int n = i + 1; n < AnalysisOrganismsListBox.Items.Count; n++)
                    _organisms[n] = _organisms[n + 1];

                AnalysisOrganismsListBox.Items.RemoveAt(i);
                Array.Resize(ref _organisms, _organisms.Length - 1);
            }

            if (keepSelected < AnalysisOrganismsListBox.Items.Count)
                AnalysisOrganismsListBox.SelectedIndex = keepSelected;

            UpdateAddControls();
        }

        private void ClearListButton_Click(object sender, EventArgs e)
        {
            // This resets to the one-slot empty state, not to a zero-length array.
            _organisms = new Organism[1];
            AnalysisOrganismsListBox.Items.Clear();
            UpdateAddControls();
        }

        private void OrganismListBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (OrganismListBox.SelectedIndex >= 0)
                OrganismCodeTextBox.Text = CodeOf(OrganismListBox.Items[OrganismListBox.SelectedIndex].ToString());
        }

        private void OrganismCodeTextBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar != (char)Keys.Return)
                return;

            // Marking the key handled keeps Enter from being processed further by the text box.
            e.Handled = true;
            // Enter on an empty code box closes the dialog with the choices made.
            if (OrganismCodeTextBox.Text.Trim() != string.Empty)
                AddOrganismsToList(false);
            else
                OkButton.PerformClick();
        }

        private void SearchTextBox_TextChanged(object sender, EventArgs e)
        {
            var searchBox = SearchTextBox;
            var listBox = OrganismListBox;
            TorroTec.DoubleBufferedDataGridView noDataGrid = null;
            // The ref parameters receive local copies, so the routine cannot reassign the form's
            // control fields. _searchText is passed directly and keeps whatever the routine writes
            // back between keystrokes.
            modDatabaseTools.SearchValueList(ref _searchText, ref searchBox, ref listBox, ref noDataGrid);
        }
    }
}
