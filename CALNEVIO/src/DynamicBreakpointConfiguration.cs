/*
 * Shows the dynamic-breakpoint interpretation settings in a dialog and writes the user's changes
 * into one configuration object. The constructor clones the given configuration, or the default
 * one when null, refreshes its sites of infection and copies its values into the controls. The
 * arrow buttons reorder the two lists through MoveSelected. OkButton_Click copies every control
 * back into the clone, which RetrieveFormOptions returns.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// Sets the interpretation engine's breakpoint choices for an analysis with dynamic
    /// breakpoints: guideline year, the order of breakpoint types, the order of the sites of
    /// infection (unchecked sites are disabled) and a file of user-defined breakpoints. Works on
    /// a copy; the caller takes it with RetrieveFormOptions after OK.
    /// </summary>
    public partial class DynamicBreakpointConfiguration : FormTemplate
    {
        /// <summary>
        /// Only OkButton_Click writes to it after construction, so after Cancel it still holds the
        /// values the form opened with.
        /// </summary>
        private readonly AMR_Engine.InterpretationConfiguration _configuration;

        public DynamicBreakpointConfiguration(AMR_Engine.InterpretationConfiguration configuration)
        {
            InitializeComponent();
            _configuration = (configuration ?? AMR_Engine.InterpretationConfiguration.DefaultConfiguration()).Clone();
            _configuration.UpdateSitesOfInfection();

            GuidelineYearUpDown.Maximum = AMR_Engine.Constants.BreakpointTableRevisionYear;
            // Clamps into the control's range so that setting Value cannot throw; a year of 1995
            // shows as 2000, and a year above the table revision year shows as that year.
            GuidelineYearUpDown.Value = Math.Min(Math.Max(_configuration.GuidelineYear, (int)GuidelineYearUpDown.Minimum), (int)GuidelineYearUpDown.Maximum);

            foreach (var breakpointType in _configuration.PrioritizedBreakpointTypes ?? Enumerable.Empty<string>())
                BreakpointTypesListBox.Items.Add(breakpointType);

            // A site is checked unless it appears in DisabledSitesOfInfection.
            foreach (var site in _configuration.PrioritizedSitesOfInfection)
                SitesOfInfectionListBox.Items.Add(site, !_configuration.DisabledSitesOfInfection.Contains(site));

            UserDefinedBreakpointsFileTextBox.Text = _configuration.UserDefinedBreakpointsFile;
        }

        public AMR_Engine.InterpretationConfiguration RetrieveFormOptions() => _configuration;

        // Moves the selected entry of the list the button belongs to one place up or down.
        private static void MoveSelected(ListBox listBox, int step)
        {
            int index = listBox.SelectedIndex;
            int target = index + step;
            // With no selection the index is -1; moving the first entry up or the last entry down
            // leaves the list unchanged.
            if (index < 0 || target < 0 || target >= listBox.Items.Count)
                return;

            var checkedListBox = listBox as CheckedListBox;
            // The check state is read before RemoveAt because the reinserted item would otherwise
            // come back unchecked; a plain ListBox gives false and skips SetItemChecked.
            bool isChecked = checkedListBox?.GetItemChecked(index) ?? false;
            var item = listBox.Items[index];
            listBox.Items.RemoveAt(index);
            listBox.Items.Insert(target, item);
            checkedListBox?.SetItemChecked(target, isChecked);
            // Reselecting the moved item lets repeated clicks keep moving it.
            listBox.SelectedIndex = target;
        }

        private void BreakpointTypeUpButton_Click(object sender, EventArgs e) => MoveSelected(BreakpointTypesListBox, -1);

        private void BreakpointTypeDownButton_Click(object sender, EventArgs e) => MoveSelected(BreakpointTypesListBox, 1);

        private void SiteUpButton_Click(object sender, EventArgs e) => MoveSelected(SitesOfInfectionListBox, -1);

        private void SiteDownButton_Click(object sender, EventArgs e) => MoveSelected(SitesOfInfectionListBox, 1);

        private void BrowseButton_Click(object sender, EventArgs e)
        {
            using (var dialog = new OpenFileDialog())
            {
                dialog.FileName = UserDefinedBreakpointsFileTextBox.Text;
                if (dialog.ShowDialog(this) == DialogResult.OK)
                    UserDefinedBreakpointsFileTextBox.Text = dialog.FileName;
            }
        }

        private void OkButton_Click(object sender, EventArgs e)
        {
            _configuration.GuidelineYear = (int)GuidelineYearUpDown.Value;
            _configuration.PrioritizedBreakpointTypes = BreakpointTypesListBox.Items.Cast<string>().ToList();
            _configuration.PrioritizedSitesOfInfection = SitesOfInfectionListBox.Items.Cast<string>().ToList();
            // The index from this Where overload is the item's position, so it matches
            // GetItemChecked; the unchecked sites become the disabled list.
            _configuration.DisabledSitesOfInfection = SitesOfInfectionListBox.Items.Cast<string>()
                .Where((site, index) => !SitesOfInfectionListBox.GetItemChecked(index)).ToList();
            _configuration.UserDefinedBreakpointsFile = UserDefinedBreakpointsFileTextBox.Text.Trim();

            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
