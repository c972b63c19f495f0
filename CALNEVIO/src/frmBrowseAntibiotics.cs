/*
 * GetAntibiotics fills the left list with every antibiotic of the laboratory and the right list
 * with the current choice from CurrentSelection. The buttons and double-clicks move antibiotics
 * between the two lists, while m_Selected holds the antibiotic numbers aligned row by row with
 * lstSelectedAntibiotics. OK clears m_Cancel, and RetrieveFormOptions then writes m_Selected back
 * with a leading 0. Both switch statements use the same reason strings; any other reason shows no
 * current choice and writes nothing.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Choice of antibiotics of the laboratory for an analysis option, named by p_BrowseAntibioticsReason:
    /// "ANALYSIS: HISTOGRAMS" edits Globals.Analysis.HistogramAntibiotics, "ANALYSIS: ONE-PER-PATIENT BY PHENOTYPE" edits
    /// Globals.s_analysisOptions.ByPhenotypeAntibiotics. Both are 1-based lists of antibiotic numbers (slot 0 unused);
    /// the chosen antibiotics keep the order in which they were chosen.
    /// </summary>
    internal class frmBrowseAntibiotics : FormTemplate
    {
        /// <summary>
        /// Read by GetAntibiotics and by RetrieveFormOptions, so it has to be set before
        /// GetAntibiotics is called.
        /// </summary>
        public string p_BrowseAntibioticsReason = string.Empty;
        private readonly List<int> m_Selected = new List<int>();
        /// <summary>
        /// Only OK clears it; any other way of closing leaves both global lists as they were.
        /// </summary>
        private bool m_Cancel = true;

        public frmBrowseAntibiotics()
        {
            InitializeComponent();
        }

        private int[] CurrentSelection()
        {
            switch (p_BrowseAntibioticsReason)
            {
                case "ANALYSIS: HISTOGRAMS":
                    return Globals.Analysis.HistogramAntibiotics;
                case "ANALYSIS: ONE-PER-PATIENT BY PHENOTYPE":
                    return Globals.s_analysisOptions.ByPhenotypeAntibiotics;
                default:
                    return null;
            }
        }

        public void GetAntibiotics()
        {
            lstAntibiotics.Items.Clear();
            for (int k = 1; k <= Information.UBound(Globals.s_labDrugs, 1); k++)
                lstAntibiotics.Items.Add(Globals.s_labDrugs[k].DrugCodeCompleteDisplay + "\t" + Globals.s_labDrugs[k].DrugNameComplete);
            m_Selected.Clear();
            lstSelectedAntibiotics.Items.Clear();
            // An unknown reason or a null list gives an empty choice.
            int[] current = CurrentSelection() ?? new int[1];
            // Starts at 1 to skip slot 0; with 10 antibiotics, {0, 3, 3, 99} shows antibiotic 3
            // only once and drops 99.
            for (int i = 1; i < current.Length; i++)
                AddAntibiotic(current[i]);
        }

        /// <summary>Writes the choice back to the list named by p_BrowseAntibioticsReason, unless the dialog was cancelled.</summary>
        public void RetrieveFormOptions()
        {
            if (m_Cancel) return;
            // Choosing antibiotic 4 and then 2 gives {0, 4, 2}.
            int[] chosen = new[] { 0 }.Concat(m_Selected).ToArray();
            switch (p_BrowseAntibioticsReason)
            {
                case "ANALYSIS: HISTOGRAMS":
                    Globals.Analysis.HistogramAntibiotics = chosen;
                    break;
                case "ANALYSIS: ONE-PER-PATIENT BY PHENOTYPE":
                    Globals.s_analysisOptions.ByPhenotypeAntibiotics = chosen;
                    break;
            }
        }

        private void AddAntibiotic(int drugNumber)
        {
            // Numbers outside 1 to UBound and repeats are ignored, so each antibiotic appears at
            // most once.
            if (drugNumber < 1 || drugNumber > Information.UBound(Globals.s_labDrugs, 1) || m_Selected.Contains(drugNumber)) return;
            m_Selected.Add(drugNumber);
            lstSelectedAntibiotics.Items.Add(Globals.s_labDrugs[drugNumber].DrugCodeCompleteDisplay + "\t" + Globals.s_labDrugs[drugNumber].DrugNameComplete);
        }

        private void cmdMoveRight_Click(object sender, EventArgs e)
        {
            // list position i holds antibiotic i + 1
            foreach (int index in lstAntibiotics.SelectedIndices.Cast<int>().ToList())
                AddAntibiotic(index + 1);
            // Clears the left selection once its antibiotics have been added.
            lstAntibiotics.ClearSelected();
        }

        private void cmdMoveLeft_Click(object sender, EventArgs e)
        {
            // Walks backwards so removing row i does not shift the rows still to be checked;
            // removing at the same index in m_Selected keeps the two aligned.
            for (int i = lstSelectedAntibiotics.Items.Count - 1; i >= 0; i--)
            {
                if (!lstSelectedAntibiotics.GetSelected(i)) continue;
                m_Selected.RemoveAt(i);
                lstSelectedAntibiotics.Items.RemoveAt(i);
            }
        }

        private void cmdClearList_Click(object sender, EventArgs e)
        {
            // Both are cleared together to keep them aligned.
            m_Selected.Clear();
            lstSelectedAntibiotics.Items.Clear();
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // cmdOK has no DialogResult of its own, so it is set here; RetrieveFormOptions writes
            // only after this.
            m_Cancel = false;
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Designer

        private ListBox lstAntibiotics;
        private ListBox lstSelectedAntibiotics;
        private Button cmdMoveRight;
        private Button cmdMoveLeft;
        private Button cmdClearList;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            lstAntibiotics = new ListBox { Name = "lstAntibiotics", SelectionMode = SelectionMode.MultiExtended, Location = new Point(12, 12), Size = new Size(280, 316) };
            lstSelectedAntibiotics = new ListBox { Name = "lstSelectedAntibiotics", SelectionMode = SelectionMode.MultiExtended, Location = new Point(344, 12), Size = new Size(280, 316) };
            cmdMoveRight = new Button { Name = "cmdMoveRight", Text = ">", Location = new Point(300, 140), Size = new Size(36, 25) };
            cmdMoveLeft = new Button { Name = "cmdMoveLeft", Text = "<", Location = new Point(300, 175), Size = new Size(36, 25) };
            cmdClearList = new Button { Name = "cmdClearList", Text = "Clear list", Location = new Point(344, 340), Size = new Size(90, 25) };
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(448, 340), Size = new Size(84, 25) };
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(540, 340), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            SuspendLayout();
            lstAntibiotics.DoubleClick += cmdMoveRight_Click;
            lstSelectedAntibiotics.DoubleClick += cmdMoveLeft_Click;
            cmdMoveRight.Click += cmdMoveRight_Click;
            cmdMoveLeft.Click += cmdMoveLeft_Click;
            cmdClearList.Click += cmdClearList_Click;
            cmdOK.Click += cmdOK_Click;
            //
            // frmBrowseAntibiotics
            //
            CancelButton = cmdCancel;
            ClientSize = new Size(636, 377);
            Controls.AddRange(new Control[] { lstAntibiotics, lstSelectedAntibiotics, cmdMoveRight, cmdMoveLeft, cmdClearList, cmdOK, cmdCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmBrowseAntibiotics";
            Text = TorroTec_Resources.Resources.Antibiotics;
            ResumeLayout(false);
        }

        #endregion
    }
}
