/*
 * The dialog keeps the antibiotic numbers in a list that stays aligned row by row with
 * lstSequence. The constructor fills both in the given order, Up and Down swap the selected entry
 * with its neighbour in both at once, and RetrieveFormOptions copies the list out, so the returned
 * order is the order the user sees.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The order of the antibiotics of one panel (opened from AntibioticPanels): the antibiotics, given by number in their
    /// panel order, are moved up or down; RetrieveFormOptions returns them in the new order.
    /// </summary>
    internal class frmAbxPanelSequence : FormTemplate
    {
        /// <summary>
        /// Row i of lstSequence shows antibiotic m_Sequence[i]; every change is made to both at the
        /// same index.
        /// </summary>
        private readonly System.Collections.Generic.List<int> m_Sequence;

        public frmAbxPanelSequence(int[] drugNumbersInOrder)
        {
            InitializeComponent();
            // A null argument gives an empty list, so the dialog opens empty and returns an empty
            // array.
            m_Sequence = (drugNumbersInOrder ?? Array.Empty<int>()).ToList();
            foreach (int k in m_Sequence)
                lstSequence.Items.Add(Globals.s_labDrugs[k].DrugCodeCompleteDisplay + "\t" + Globals.s_labDrugs[k].DrugNameComplete);
            // Preselects the first row so Up and Down work at once; skipped on an empty list,
            // where index 0 does not exist.
            if (lstSequence.Items.Count > 0) lstSequence.SelectedIndex = 0;
        }

        public int[] RetrieveFormOptions() => m_Sequence.ToArray();

        private void Move(int offset)
        {
            int selected = lstSequence.SelectedIndex;
            int target = selected + offset;
            // With three entries, Up on row 0 gives target -1 and Down on row 2 gives target 3;
            // both return unchanged, as does a click with no selection (-1).
            if (selected < 0 || target < 0 || target >= m_Sequence.Count) return;
            (m_Sequence[selected], m_Sequence[target]) = (m_Sequence[target], m_Sequence[selected]);
            // The row texts are swapped like the numbers, so the two lists stay aligned.
            object item = lstSequence.Items[selected];
            lstSequence.Items[selected] = lstSequence.Items[target];
            lstSequence.Items[target] = item;
            // The selection follows the moved entry, so repeated clicks keep moving the same
            // antibiotic.
            lstSequence.SelectedIndex = target;
        }

        private void cmdMoveUp_Click(object sender, EventArgs e) => Move(-1);

        private void cmdMoveDown_Click(object sender, EventArgs e) => Move(1);

        #region Designer

        private ListBox lstSequence;
        private Button cmdMoveUp;
        private Button cmdMoveDown;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            lstSequence = new ListBox { Name = "lstSequence", Location = new Point(12, 12), Size = new Size(300, 316) };
            cmdMoveUp = new Button { Name = "cmdMoveUp", Text = "Up", Location = new Point(320, 140), Size = new Size(70, 25) };
            cmdMoveDown = new Button { Name = "cmdMoveDown", Text = "Down", Location = new Point(320, 175), Size = new Size(70, 25) };
            cmdOK = new Button { Name = "cmdOK", Text = TorroTec_Resources.Resources.OK, Location = new Point(136, 340), Size = new Size(84, 25), DialogResult = DialogResult.OK };
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(228, 340), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            SuspendLayout();
            cmdMoveUp.Click += cmdMoveUp_Click;
            cmdMoveDown.Click += cmdMoveDown_Click;
            //
            // frmAbxPanelSequence
            //
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(402, 377);
            Controls.AddRange(new Control[] { lstSequence, cmdMoveUp, cmdMoveDown, cmdOK, cmdCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmAbxPanelSequence";
            Text = "Order in the panel";
            ResumeLayout(false);
        }

        #endregion
    }
}
