/*
 * Lets the user edit either the institution list or the department list in a grid, then returns
 * the edited list. The constructor fixes the mode. LoadForm then picks the caption, the default
 * code length and the global list for that mode, takes the code length from the lab's matching
 * data field when one exists, and fills the grid. RetrieveFormOptions rebuilds a 1-based list from
 * the grid rows, and cmdOK_Click commits any pending cell edit before closing.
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
    /// Editor of the laboratory's institution or department list (name and code per row), opened from LocationEditor.
    /// The lists are 1-based (element 0 unused); RetrieveFormOptions returns the rows with a name or a code.
    /// </summary>
    internal class DepartmentAndInstitutionEditor : FormTemplate
    {
        public enum EditorModes
        {
            Institution = 0,
            Department = 1
        }

        /// <summary>
        /// Set once in the constructor; it selects the caption, code length and source list in
        /// LoadForm, and decides whether RetrieveFormOptions also fills TextDisplay.
        /// </summary>
        private readonly EditorModes EditorMode;

        public DepartmentAndInstitutionEditor(EditorModes selectedEditorMode)
        {
            InitializeComponent();

            // An enum variable can hold any int, so a value such as (EditorModes)5 is rejected
            // here; otherwise LoadForm would treat it as Department.
            if (selectedEditorMode == EditorModes.Institution || selectedEditorMode == EditorModes.Department)
                EditorMode = selectedEditorMode;
            else
                throw new ArgumentException(string.Format("{0}: '{1}'", "Selected editor mode is not supported", selectedEditorMode));

            LoadForm();
        }

        private void LoadForm()
        {
            int codeLength;
            string fieldName;
            CodeText[] theList;
            if (EditorMode == EditorModes.Institution)
            {
                Text = TorroTec_Resources.Resources.Institution;
                lblInstructions.Text = "Indicate the names and codes of the institutions which send specimens to your laboratory.";
                // Default code lengths, used when no lab data field named INSTITUT or DEPARTMENT
                // is found below.
                codeLength = 3;
                fieldName = "INSTITUT";
                theList = Globals.s_institutions;
            }
            else
            {
                Text = TorroTec_Resources.Resources.Department;
                lblInstructions.Text = "Indicate the names and codes of the departments in your institution.";
                codeLength = 6;
                fieldName = "DEPARTMENT";
                theList = Globals.s_departments;
            }

            // the code length is the laboratory's own field length where the field is defined
            if (Globals.s_labDataFields != null)
            {
                // Starts at 1 because element 0 is unused; the first field with a matching name
                // wins.
                for (int i = 1; i < Globals.s_labDataFields.Length; i++)
                {
                    if (Globals.s_labDataFields[i].dbName == fieldName)
                    {
                        codeLength = Globals.s_labDataFields[i].dbLength;
                        break;
                    }
                }
            }

            // The grid holds the rows itself: under Mono a grid bound to a table throws when the user types in its new row
            PrimaryDataGrid.Columns.Add("Text", Text);
            // Typing in the editing cell is capped at 80 characters for names and codeLength for
            // codes; loaded names are cut to 80 below to match.
            PrimaryDataGrid.Columns.Add("Code", TorroTec_Resources.Resources.Code);
            ((DataGridViewTextBoxColumn)PrimaryDataGrid.Columns[0]).MaxInputLength = 80;
            ((DataGridViewTextBoxColumn)PrimaryDataGrid.Columns[1]).MaxInputLength = codeLength;
            if (theList != null)
            {
                for (int i = 1; i < theList.Length; i++)
                {
                    // Institutions show Text and departments show TextDisplay; RetrieveFormOptions
                    // sets TextDisplay for departments, so the shown field round-trips.
                    string name = EditorMode == EditorModes.Institution ? theList[i].Text : theList[i].TextDisplay;
                    name = name ?? "";
                    // A null name becomes empty so Substring cannot fail; a 95-character name
                    // keeps its first 80 characters, while a 20-character name is kept whole.
                    PrimaryDataGrid.Rows.Add(name.Substring(0, Math.Min(80, name.Length)), theList[i].Code);
                }
            }

            PrimaryDataGrid.Columns[0].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            PrimaryDataGrid.Columns[1].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
        }

        /// <summary>
        /// The edited list: rows with neither name nor code are dropped; element 0 stays unused.
        /// </summary>
        public CodeText[] RetrieveFormOptions()
        {
            // The blank first entry keeps the result 1-based, like the global lists.
            var theList = new List<CodeText> { new CodeText() };
            foreach (DataGridViewRow row in PrimaryDataGrid.Rows)
            {
                if (row.IsNewRow) continue;
                // Formatting a null cell gives an empty string, so untouched cells and cells of
                // spaces both end up empty after Trim.
                string sName = string.Format("{0}", row.Cells[0].Value).Trim();
                string sCode = string.Format("{0}", row.Cells[1].Value).Trim();
                // Example: name "Surgery" with a blank code is kept; a row whose name and code are
                // both spaces is dropped.
                if (sName != "" || sCode != "")
                {
                    var entry = new CodeText(sCode, sName);
                    if (EditorMode == EditorModes.Department) entry.TextDisplay = sName;
                    theList.Add(entry);
                }
            }
            return theList.ToArray();
        }

        private void cmdDeleteDepartment_Click(object sender, EventArgs e)
        {
            // The uncommitted new row at the bottom cannot be removed, so it is treated the same
            // as no selection.
            if (PrimaryDataGrid.CurrentRow == null || PrimaryDataGrid.CurrentRow.IsNewRow)
            {
                MessageBox.Show("No record has been selected.");
                return;
            }
            // Deleting rows by key is turned off in the designer, so this confirmed button is the
            // only way to delete a row.
            if (MessageBox.Show("Do you want to delete this row?", "Delete Location", MessageBoxButtons.YesNo) == DialogResult.Yes)
                PrimaryDataGrid.Rows.Remove(PrimaryDataGrid.CurrentRow);
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // Commits the cell still being edited; without it the value typed last would be
            // missing from RetrieveFormOptions.
            PrimaryDataGrid.EndEdit();
            DialogResult = DialogResult.OK;
            Close();
        }

        private void cmdCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

        #region Designer

        private Label lblInstructions;
        private DoubleBufferedDataGridView PrimaryDataGrid;
        private Button cmdDeleteDepartment;
        private Button cmdOK;
        private Button cmdCancel;

        private void InitializeComponent()
        {
            lblInstructions = new Label();
            PrimaryDataGrid = new DoubleBufferedDataGridView();
            cmdDeleteDepartment = new Button();
            cmdOK = new Button();
            cmdCancel = new Button();
            ((System.ComponentModel.ISupportInitialize)PrimaryDataGrid).BeginInit();
            SuspendLayout();
            //
            // lblInstructions
            //
            lblInstructions.Location = new Point(16, 8);
            lblInstructions.Name = "lblInstructions";
            lblInstructions.Size = new Size(562, 25);
            //
            // PrimaryDataGrid
            //
            PrimaryDataGrid.Location = new Point(10, 36);
            PrimaryDataGrid.Name = "PrimaryDataGrid";
            PrimaryDataGrid.Size = new Size(420, 213);
            PrimaryDataGrid.AllowUserToAddRows = true;
            PrimaryDataGrid.AllowUserToDeleteRows = false;
            PrimaryDataGrid.AllowUserToResizeColumns = true;
            //
            // cmdDeleteDepartment
            //
            cmdDeleteDepartment.Location = new Point(324, 255);
            cmdDeleteDepartment.Name = "cmdDeleteDepartment";
            cmdDeleteDepartment.Size = new Size(106, 25);
            cmdDeleteDepartment.Text = "&Delete";
            cmdDeleteDepartment.Click += cmdDeleteDepartment_Click;
            //
            // cmdOK
            //
            cmdOK.Location = new Point(453, 41);
            cmdOK.Name = "cmdOK";
            cmdOK.Size = new Size(97, 25);
            cmdOK.Text = "&OK";
            cmdOK.Click += cmdOK_Click;
            //
            // cmdCancel
            //
            cmdCancel.Location = new Point(453, 88);
            cmdCancel.Name = "cmdCancel";
            cmdCancel.Size = new Size(97, 25);
            cmdCancel.Text = "&Cancel";
            cmdCancel.Click += cmdCancel_Click;
            //
            // DepartmentAndInstitutionEditor
            //
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(590, 290);
            Controls.Add(lblInstructions);
            Controls.Add(PrimaryDataGrid);
            Controls.Add(cmdDeleteDepartment);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmDepartmentInstitutionList";
            StartPosition = FormStartPosition.CenterParent;
            ((System.ComponentModel.ISupportInitialize)PrimaryDataGrid).EndInit();
            ResumeLayout(false);
        }

        #endregion
    }
}
