/*
 * Edits which antibiotics belong to each laboratory panel. Each named panel is listed. Selecting
 * one first writes the grid back to the panel shown until then and then reloads the grid from the
 * working copy, so edits survive a change of panel. The order and conditional-reporting buttons
 * also save first, hand the working arrays to a child dialog, and take the results back only when
 * that dialog returns OK. The caller reads the final arrays through RetrieveFormOptions, which
 * saves the current panel before handing them over.
 */
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The laboratory's antibiotic panels (AntibioticConfigurationForm): which antibiotics each of the 20 panels holds.
    /// A panel value is the antibiotic's position in the panel, 0 when it is not in it; positions follow the antibiotic
    /// list order. Conditional (first/second line) reporting of a panel is edited in PanelConditionalAntibioticReporting.
    /// The arrays passed in are copied; RetrieveFormOptions hands back the edited copies.
    /// </summary>
    internal class AntibioticPanels : FormTemplate
    {
        /// <summary>
        /// Indexed [panel, antibiotic]; the value is the antibiotic's position in the panel.
        /// </summary>
        private int[,] _drugPanels;
        /// <summary>
        /// Same indexing; SavePanel sets an entry to 0 when its antibiotic leaves the panel.
        /// </summary>
        private int[,] _drugPanelsSelective;
        /// <summary>
        /// A null argument becomes an empty array; ToArray copies the array itself, so replacing
        /// its elements leaves the caller's array as it was.
        /// </summary>
        private ExpertAbxSelectivePanels[] _expertRulesAbxPanels;
        private ExpertRule[] _expertRulesAbxReporting;
        /// <summary>
        /// Backs the grid with one row per antibiotic: a hidden number, the name and an in-panel
        /// checkbox.
        /// </summary>
        private readonly DataTable _panelTable = new DataTable();
        /// <summary>
        /// Stays 0 until a panel is loaded; SavePanel and the order button do nothing while it is
        /// 0.
        /// </summary>
        private int _currentPanelNumber;
        /// <summary>
        /// While set, selection changes in the panel list neither save nor reload.
        /// </summary>
        private bool _loading;

        public AntibioticPanels(int[,] TheDrugPanels, int[,] TheDrugPanelsSelective, ExpertAbxSelectivePanels[] expertRulesAbxPanels_, ExpertRule[] expertRulesAbxReporting_)
        {
            InitializeComponent();

            // The caller's arrays stay as they were unless RetrieveFormOptions is called.
            _drugPanels = (int[,])TheDrugPanels.Clone();
            _drugPanelsSelective = (int[,])TheDrugPanelsSelective.Clone();
            _expertRulesAbxPanels = (expertRulesAbxPanels_ ?? new ExpertAbxSelectivePanels[0]).ToArray();
            _expertRulesAbxReporting = (expertRulesAbxReporting_ ?? new ExpertRule[0]).ToArray();

            _panelTable.Columns.Add("ABX_NUMBER", typeof(int));
            _panelTable.Columns.Add("ANTIBIOTIC", typeof(string));
            _panelTable.Columns.Add("IN_PANEL", typeof(bool));
            PanelGrid.DataSource = _panelTable;
            // Column indexes follow the order in which the columns were added above.
            PanelGrid.Columns[0].Visible = false;
            PanelGrid.Columns[1].HeaderText = TorroTec_Resources.Resources.Antibiotics;
            PanelGrid.Columns[1].ReadOnly = true;
            PanelGrid.Columns[1].Width = 260;
            PanelGrid.Columns[2].HeaderText = "Panel";

            // panel 0 is unused; unnamed panels are not offered
            for (int t = 1; t <= Information.UBound(_drugPanels, 1); t++)
            {
                // Panels with no name, or beyond the end of the name array, are skipped.
                string name = Globals.s_profileNames != null && t < Globals.s_profileNames.Length ? Globals.s_profileNames[t] : null;
                if (!string.IsNullOrEmpty(name))
                    PanelList.Items.Add(new PanelItem(t, DynamicTranslator.Organism(name)));
            }
            // Selecting the first item raises the selection handler, which loads that panel;
            // SavePanel returns there because no panel was current yet.
            if (PanelList.Items.Count > 0) PanelList.SelectedIndex = 0;
        }

        public void RetrieveFormOptions(ref int[,] DrugPanels, ref int[,] DrugPanelsSelective, ref ExpertAbxSelectivePanels[] expertRulesAbxPanels_, ref ExpertRule[] expertRulesAbxReporting_)
        {
            // Saves first, so checks not yet saved on the shown panel are included.
            SavePanel();
            DrugPanels = _drugPanels;
            DrugPanelsSelective = _drugPanelsSelective;
            expertRulesAbxPanels_ = _expertRulesAbxPanels;
            expertRulesAbxReporting_ = _expertRulesAbxReporting;
        }

        /// <summary>
        /// List entry that shows the translated panel name and keeps the panel's number.
        /// </summary>
        private sealed class PanelItem
        {
            public readonly int Number;
            private readonly string Text;
            public PanelItem(int number, string text) { Number = number; Text = text; }
            public override string ToString() => Text;
        }

        private void LoadPanel(int panelNumber)
        {
            _loading = true;
            _currentPanelNumber = panelNumber;
            _panelTable.Rows.Clear();
            // Stops at the smaller of the two bounds, so the index stays valid in both the
            // antibiotic list and the panel array.
            int lastDrug = Math.Min(Information.UBound(Globals.s_labDrugs, 1), _drugPanels.GetUpperBound(1));
            for (int k = 1; k <= lastDrug; k++)
                _panelTable.Rows.Add(k, Globals.s_labDrugs[k].DrugNameComplete, _drugPanels[panelNumber, k] > 0);
            _loading = false;
        }

        /// <summary>
        /// Writes the grid back to the current panel: antibiotics in the panel are numbered 1, 2, 3... keeping the panel's
        /// own order, with antibiotics just added coming last in list order; an antibiotic taken out of the panel loses its
        /// conditional reporting there.
        /// </summary>
        private void SavePanel()
        {
            if (_currentPanelNumber <= 0) return;
            // Commits a checkbox that is still being edited, so the table holds it.
            PanelGrid.EndEdit();
            // Read from the old positions and materialised before any are rewritten. For example,
            // drug 5 at position 1, drug 2 at position 3 and newly checked drug 3 give the order
            // 5, 2, 3, which becomes positions 1, 2, 3 and closes the gap.
            var inPanel = _panelTable.Rows.Cast<DataRow>().Where(row => (bool)row["IN_PANEL"]).Select(row => (int)row["ABX_NUMBER"])
                .OrderBy(k => _drugPanels[_currentPanelNumber, k] > 0 ? 0 : 1).ThenBy(k => _drugPanels[_currentPanelNumber, k]).ThenBy(k => k).ToList();
            foreach (DataRow row in _panelTable.Rows)
            {
                int k = (int)row["ABX_NUMBER"];
                if (!(bool)row["IN_PANEL"])
                {
                    _drugPanels[_currentPanelNumber, k] = 0;
                    _drugPanelsSelective[_currentPanelNumber, k] = 0;
                }
            }
            for (int position = 1; position <= inPanel.Count; position++)
                _drugPanels[_currentPanelNumber, inPanel[position - 1]] = position;
        }

        private void SequenceButton_Click(object sender, EventArgs e)
        {
            if (_currentPanelNumber <= 0) return;
            SavePanel();
            int lastDrug = Math.Min(Information.UBound(Globals.s_labDrugs, 1), _drugPanels.GetUpperBound(1));
            // Collects the panel's antibiotics in position order; Math.Max keeps the count from
            // going negative.
            int[] sequence = Enumerable.Range(1, Math.Max(0, lastDrug)).Where(k => _drugPanels[_currentPanelNumber, k] > 0)
                .OrderBy(k => _drugPanels[_currentPanelNumber, k]).ToArray();
            using (var form = new frmAbxPanelSequence(sequence))
            {
                if (FormHelper.ShowModalChild(this, form) != DialogResult.OK) return;
                // The returned antibiotics get positions 1, 2, 3 in the order given; any result
                // other than OK leaves the panel unchanged.
                int[] ordered = form.RetrieveFormOptions();
                for (int position = 1; position <= ordered.Length; position++)
                    _drugPanels[_currentPanelNumber, ordered[position - 1]] = position;
            }
        }

        private void PanelList_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!(PanelList.SelectedItem is PanelItem item) || _loading) return;
            // The old panel is saved before the new one loads, so the grid's edits are not lost.
            SavePanel();
            LoadPanel(item.Number);
        }

        private void ConditionalReportingButton_Click(object sender, EventArgs e)
        {
            SavePanel();
            // The child dialog gets the working arrays and, on OK, replaces them through the ref
            // parameters.
            using (var form = new PanelConditionalAntibioticReporting(_drugPanels, _drugPanelsSelective, _expertRulesAbxPanels, _expertRulesAbxReporting))
            {
                if (FormHelper.ShowModalChild(this, form) == DialogResult.OK)
                    form.RetrieveFormOptions(ref _drugPanels, ref _drugPanelsSelective, ref _expertRulesAbxPanels, ref _expertRulesAbxReporting);
            }
            // Reloads the grid so its checks match the arrays as they now stand.
            if (_currentPanelNumber > 0) LoadPanel(_currentPanelNumber);
        }

        #region Designer

        private ListBox PanelList;
        private DataGridView PanelGrid;
        private Button ConditionalReportingButton;
        private Button SequenceButton;
        private Button OKButton;
        private Button CancelButton_;

        /// <summary>
        /// OK and Cancel close the dialog with their DialogResult, and AcceptButton and
        /// CancelButton bind them to Enter and Escape.
        /// </summary>
        private void InitializeComponent()
        {
            PanelList = new ListBox();
            PanelGrid = new DataGridView();
            ConditionalReportingButton = new Button();
            SequenceButton = new Button { Name = "SequenceButton", Text = "Order in the panel", Location = new Point(244, 392), Size = new Size(150, 25) };
            SequenceButton.Click += SequenceButton_Click;
            OKButton = new Button();
            CancelButton_ = new Button();
            ((System.ComponentModel.ISupportInitialize)PanelGrid).BeginInit();
            SuspendLayout();
            //
            // PanelList
            //
            PanelList.Location = new Point(12, 12);
            PanelList.Name = "PanelList";
            PanelList.Size = new Size(220, 368);
            PanelList.SelectedIndexChanged += PanelList_SelectedIndexChanged;
            //
            // PanelGrid
            //
            PanelGrid.AllowUserToAddRows = false;
            PanelGrid.AllowUserToDeleteRows = false;
            PanelGrid.Location = new Point(244, 12);
            PanelGrid.Name = "PanelGrid";
            PanelGrid.RowHeadersVisible = false;
            PanelGrid.Size = new Size(380, 368);
            //
            // ConditionalReportingButton
            //
            ConditionalReportingButton.Location = new Point(12, 392);
            ConditionalReportingButton.Name = "ConditionalReportingButton";
            ConditionalReportingButton.Size = new Size(220, 25);
            ConditionalReportingButton.Text = "Conditional antibiotic reporting";
            ConditionalReportingButton.Click += ConditionalReportingButton_Click;
            //
            // OKButton
            //
            OKButton.DialogResult = DialogResult.OK;
            OKButton.Location = new Point(448, 392);
            OKButton.Name = "OKButton";
            OKButton.Size = new Size(84, 25);
            OKButton.Text = TorroTec_Resources.Resources.OK;
            //
            // CancelButton_
            //
            CancelButton_.DialogResult = DialogResult.Cancel;
            CancelButton_.Location = new Point(540, 392);
            CancelButton_.Name = "CancelButton_";
            CancelButton_.Size = new Size(84, 25);
            CancelButton_.Text = TorroTec_Resources.Resources.Cancel;
            //
            // AntibioticPanels
            //
            AcceptButton = OKButton;
            CancelButton = CancelButton_;
            ClientSize = new Size(636, 429);
            Controls.Add(PanelList);
            Controls.Add(PanelGrid);
            Controls.Add(ConditionalReportingButton);
            Controls.Add(SequenceButton);
            Controls.Add(OKButton);
            Controls.Add(CancelButton_);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "AntibioticPanels";
            Text = "Antibiotic panels";
            ((System.ComponentModel.ISupportInitialize)PanelGrid).EndInit();
            ResumeLayout(false);
        }

        #endregion
    }
}
