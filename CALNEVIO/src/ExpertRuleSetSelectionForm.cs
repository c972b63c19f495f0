/*
 * Lets the user choose expert rule sets from two lists: the left shows every offered set's display
 * text, the right shows the chosen sets. The constructor only builds the controls, and LoadForm
 * fills them from the laboratory's stored names. AddSelected and cmdMoveLeft_Click change
 * m_ExpertRuleSetsSelected and the right list together, and RetrieveFormOptions hands back the
 * stored names as a 1-based array.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Choice of the predefined expert rule sets the laboratory uses (AlertEditor): the available sets on the left,
    /// the laboratory's sets on the right. The chosen list is 1-based (slot 0 unused), as ReadPredefinedExpertRules reads it.
    /// </summary>
    internal class ExpertRuleSetSelectionForm : FormTemplate
    {
        // the sets offered: stored name and shown text
        private static readonly string[,] ExpertRuleSets =
        {
            { DataFileFormats.CALNEVIO, DataFileFormats.CALNEVIO },
            { "KRC", "KRC" },
            { "Japan", "Japan" },
            { "Elretia", "Elretia" },
            { DataFileFormats.EARSS, DataFileFormats.EARSS + " (European Union)" },
            { "SFM", "Societé Française de Microbiologie" }
        };

        /// <summary>
        /// Holds the stored names in the same order as the items of lstLocalAlertRules, so index i
        /// means the same set in both; cmdMoveLeft_Click removes by that shared index.
        /// </summary>
        private readonly List<string> m_ExpertRuleSetsSelected = new List<string>();

        public ExpertRuleSetSelectionForm()
        {
            InitializeComponent();
        }

        public void LoadForm()
        {
            fraLocalAlertRules.Text = Globals.Laboratory.LaboratoryName;
            lstAlertRules.Items.Clear();
            for (int i = 0; i < ExpertRuleSets.GetLength(0); i++)
                lstAlertRules.Items.Add(ExpertRuleSets[i, 1]);

            // entries start at 1; a name that matches no known set is not kept
            string[] selected = Globals.Laboratory.PredefinedExpertRuleSets ?? Array.Empty<string>();
            for (int i = 1; i < selected.Length; i++)
            {
                int j = IndexOfSet(selected[i]);
                if (j >= 0) AddSelected(j);
            }
        }

        public void RetrieveFormOptions(ref string[] theExpertRuleSets)
        {
            // Slot 0 is an empty string, so choosing KRC then SFM gives {"", "KRC", "SFM"}.
            var result = new List<string> { string.Empty };
            result.AddRange(m_ExpertRuleSetsSelected);
            theExpertRuleSets = result.ToArray();
        }

        private static int IndexOfSet(string setName)
        {
            for (int j = 0; j < ExpertRuleSets.GetLength(0); j++)
                if (ExpertRuleSets[j, 0] == setName) return j;
            return -1;
        }

        private void AddSelected(int setIndex)
        {
            // A set already chosen is ignored, so adding it twice leaves both lists unchanged.
            if (m_ExpertRuleSetsSelected.Contains(ExpertRuleSets[setIndex, 0])) return;
            m_ExpertRuleSetsSelected.Add(ExpertRuleSets[setIndex, 0]);
            lstLocalAlertRules.Items.Add(ExpertRuleSets[setIndex, 1]);
        }

        private void cmdMoveRight_Click(object sender, EventArgs e)
        {
            if (lstAlertRules.SelectedIndex < 0) return;
            // The left list's index equals the row in ExpertRuleSets because LoadForm adds the
            // rows in table order.
            AddSelected(lstAlertRules.SelectedIndex);
        }

        private void cmdMoveLeft_Click(object sender, EventArgs e)
        {
            int selIdx = lstLocalAlertRules.SelectedIndex;
            // Walks from the last item down so that each RemoveAt leaves the indexes still to be
            // checked unchanged.
            for (int i = lstLocalAlertRules.Items.Count - 1; i >= 0; i--)
            {
                if (lstLocalAlertRules.GetSelected(i))
                {
                    m_ExpertRuleSetsSelected.RemoveAt(i);
                    lstLocalAlertRules.Items.RemoveAt(i);
                }
            }
            // Selects the same position again if it still exists, so the next item can be removed
            // straight away.
            if (selIdx >= 0 && selIdx < lstLocalAlertRules.Items.Count)
                lstLocalAlertRules.SelectedIndex = selIdx;
        }

        #region Designer

        private GroupBox fraAlertRules;
        private GroupBox fraLocalAlertRules;
        private ListBox lstAlertRules;
        private ListBox lstLocalAlertRules;
        private Button cmdMoveRight;
        private Button cmdMoveLeft;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            fraAlertRules = new GroupBox();
            fraLocalAlertRules = new GroupBox();
            lstAlertRules = new ListBox();
            lstLocalAlertRules = new ListBox();
            cmdMoveRight = new Button();
            cmdMoveLeft = new Button();
            cmdOK = new Button();
            cmdCancel = new Button();
            fraAlertRules.SuspendLayout();
            fraLocalAlertRules.SuspendLayout();
            SuspendLayout();
            //
            // fraAlertRules
            //
            fraAlertRules.Controls.Add(lstAlertRules);
            fraAlertRules.Location = new Point(12, 12);
            fraAlertRules.Name = "fraAlertRules";
            fraAlertRules.Size = new Size(250, 220);
            fraAlertRules.Text = "Expert rules";
            //
            // lstAlertRules
            //
            lstAlertRules.Location = new Point(8, 20);
            lstAlertRules.Name = "lstAlertRules";
            lstAlertRules.Size = new Size(234, 186);
            lstAlertRules.DoubleClick += cmdMoveRight_Click;
            //
            // fraLocalAlertRules
            //
            fraLocalAlertRules.Controls.Add(lstLocalAlertRules);
            fraLocalAlertRules.Location = new Point(318, 12);
            fraLocalAlertRules.Name = "fraLocalAlertRules";
            fraLocalAlertRules.Size = new Size(250, 220);
            //
            // lstLocalAlertRules
            //
            lstLocalAlertRules.Location = new Point(8, 20);
            lstLocalAlertRules.Name = "lstLocalAlertRules";
            lstLocalAlertRules.SelectionMode = SelectionMode.MultiExtended;
            lstLocalAlertRules.Size = new Size(234, 186);
            lstLocalAlertRules.DoubleClick += cmdMoveLeft_Click;
            //
            // cmdMoveRight
            //
            cmdMoveRight.Location = new Point(272, 90);
            cmdMoveRight.Name = "cmdMoveRight";
            cmdMoveRight.Size = new Size(36, 25);
            cmdMoveRight.Text = ">";
            cmdMoveRight.Click += cmdMoveRight_Click;
            //
            // cmdMoveLeft
            //
            cmdMoveLeft.Location = new Point(272, 125);
            cmdMoveLeft.Name = "cmdMoveLeft";
            cmdMoveLeft.Size = new Size(36, 25);
            cmdMoveLeft.Text = "<";
            cmdMoveLeft.Click += cmdMoveLeft_Click;
            //
            // cmdOK
            //
            cmdOK.DialogResult = DialogResult.OK;
            cmdOK.Location = new Point(394, 242);
            cmdOK.Name = "cmdOK";
            cmdOK.Size = new Size(84, 25);
            cmdOK.Text = TorroTec_Resources.Resources.OK;
            //
            // cmdCancel
            //
            cmdCancel.DialogResult = DialogResult.Cancel;
            cmdCancel.Location = new Point(484, 242);
            cmdCancel.Name = "cmdCancel";
            cmdCancel.Size = new Size(84, 25);
            cmdCancel.Text = TorroTec_Resources.Resources.Cancel;
            //
            // ExpertRuleSetSelectionForm
            //
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(580, 279);
            Controls.Add(fraAlertRules);
            Controls.Add(fraLocalAlertRules);
            Controls.Add(cmdMoveRight);
            Controls.Add(cmdMoveLeft);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmBrowseAlertRules";
            Text = "Expert rules";
            fraAlertRules.ResumeLayout(false);
            fraLocalAlertRules.ResumeLayout(false);
            ResumeLayout(false);
        }

        #endregion
    }
}
