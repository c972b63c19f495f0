/*
 * Lets the user edit the shared location table, Globals.s_locations, in a grid. List boxes of
 * institution, department and location-type codes write the chosen code into the current row. On
 * load, the lab data field positions decide which code columns can be edited; the locations are
 * copied into a DataTable, and the grid takes that table's rows and column limits. Each paint of a
 * code cell checks its value against the matching code list and colours the cell. OK rebuilds
 * Globals.s_locations from the grid, Cancel closes without writing, and Print builds a
 * tab-separated text report. The shared arrays keep slot 0 unused, so reads start at index 1 and
 * saving never writes slot 0.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal class LocationEditor: FormTemplate
    {
        [DebuggerNonUserCode()]
        public LocationEditor()
        {
            // Builds the controls and wires every click, selection, paint and Load handler this
            // class uses; no handler is attached anywhere else.
            InitializeComponent();
        }

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            // components is created only in InitializeComponent and holds the tooltip; it is
            // disposed only on an explicit Dispose, not when Disposing is false.
            if (Disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(Disposing);
        }

        // Required by the Windows Form Designer
        private IContainer components;
        public ToolTip ToolTip1;
        public Button PrintButton;
        public Button FormCancelButton;
        public Button OkButton;
        public Button EditDepartmentsButton;
        /// <summary>
        /// Each of the three list boxes keeps in Tag the field index passed to SetupCodeList, and
        /// the Edit handlers read it back with an int cast, so Tag is set only once the matching
        /// code field exists.
        /// </summary>
        public ListBox DepartmentDescriptors;
        public ListBox LocationTypeDescriptors;
        public ListBox InstitutionDescriptors;
        public Button EditInstitutionsButton;
        public GroupBox FormFrame;
        internal DoubleBufferedDataGridView LocationDataGrid;
        internal Label Instructions;
        internal GroupBox InstitutionsGroupBox;
        internal GroupBox DepartmentsGroupBox;
        internal GroupBox LocationTypeGroupBox;
        public Button DeleteLocationButton;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(components);
            this.PrintButton = new System.Windows.Forms.Button();
            PrintButton.Click += PrintButton_Click;
            this.FormCancelButton = new System.Windows.Forms.Button();
            FormCancelButton.Click += CancelButton_Click;
            this.OkButton = new System.Windows.Forms.Button();
            OkButton.Click += OkButton_Click;
            this.EditInstitutionsButton = new System.Windows.Forms.Button();
            EditInstitutionsButton.Click += EditInstitutionsButton_Click;
            this.EditDepartmentsButton = new System.Windows.Forms.Button();
            EditDepartmentsButton.Click += EditDepartments_Click;
            this.InstitutionDescriptors = new System.Windows.Forms.ListBox();
            InstitutionDescriptors.SelectedIndexChanged += InstitutionDescriptors_SelectedIndexChanged;
            this.LocationTypeDescriptors = new System.Windows.Forms.ListBox();
            LocationTypeDescriptors.SelectedIndexChanged += LocationTypeDescriptors_SelectedIndexChanged;
            this.DepartmentDescriptors = new System.Windows.Forms.ListBox();
            DepartmentDescriptors.SelectedIndexChanged += DepartmentDescriptors_SelectedIndexChanged;
            this.FormFrame = new System.Windows.Forms.GroupBox();
            this.LocationTypeGroupBox = new System.Windows.Forms.GroupBox();
            this.DepartmentsGroupBox = new System.Windows.Forms.GroupBox();
            this.InstitutionsGroupBox = new System.Windows.Forms.GroupBox();
            this.LocationDataGrid = new TorroTec.DoubleBufferedDataGridView();
            this.LocationDataGrid.CellPainting += RepaintingCell;
            this.Instructions = new System.Windows.Forms.Label();
            this.DeleteLocationButton = new System.Windows.Forms.Button();
            this.DeleteLocationButton.Click += HandleRowDelete;
            FormFrame.SuspendLayout();
            LocationTypeGroupBox.SuspendLayout();
            DepartmentsGroupBox.SuspendLayout();
            InstitutionsGroupBox.SuspendLayout();
            ((ISupportInitialize)LocationDataGrid).BeginInit();
            SuspendLayout();
            // 
            // PrintButton
            // 
            PrintButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            PrintButton.BackColor = SystemColors.Control;
            PrintButton.Cursor = Cursors.Default;
            PrintButton.Font = Font;
            PrintButton.ForeColor = SystemColors.ControlText;
            PrintButton.Location = new Point(12, 504);
            this.PrintButton.Name = "PrintButton";
            PrintButton.RightToLeft = RightToLeft.No;
            this.PrintButton.Size = new System.Drawing.Size(104, 20);
            this.PrintButton.TabIndex = 1;
            this.PrintButton.Text = "Print";
            this.PrintButton.UseVisualStyleBackColor = true;
            // 
            // FormCancelButton
            // 
            FormCancelButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            FormCancelButton.BackColor = SystemColors.Control;
            FormCancelButton.Cursor = Cursors.Default;
            FormCancelButton.Font = Font;
            FormCancelButton.ForeColor = SystemColors.ControlText;
            FormCancelButton.Location = new Point(743, 504);
            this.FormCancelButton.Name = "FormCancelButton";
            FormCancelButton.RightToLeft = RightToLeft.No;
            this.FormCancelButton.Size = new System.Drawing.Size(104, 20);
            this.FormCancelButton.TabIndex = 4;
            this.FormCancelButton.Text = "&Cancel";
            this.FormCancelButton.UseVisualStyleBackColor = true;
            // 
            // OkButton
            // 
            OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            OkButton.BackColor = SystemColors.Control;
            OkButton.Cursor = Cursors.Default;
            OkButton.Font = Font;
            OkButton.ForeColor = SystemColors.ControlText;
            OkButton.Location = new Point(633, 504);
            this.OkButton.Name = "OkButton";
            OkButton.RightToLeft = RightToLeft.No;
            this.OkButton.Size = new System.Drawing.Size(104, 20);
            this.OkButton.TabIndex = 3;
            this.OkButton.Text = "&OK";
            this.OkButton.UseVisualStyleBackColor = true;
            // 
            // EditInstitutionsButton
            // 
            EditInstitutionsButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            EditInstitutionsButton.BackColor = SystemColors.Control;
            EditInstitutionsButton.Cursor = Cursors.Default;
            EditInstitutionsButton.Font = Font;
            EditInstitutionsButton.ForeColor = SystemColors.ControlText;
            EditInstitutionsButton.Location = new Point(115, 19);
            this.EditInstitutionsButton.Name = "EditInstitutionsButton";
            EditInstitutionsButton.RightToLeft = RightToLeft.No;
            this.EditInstitutionsButton.Size = new System.Drawing.Size(90, 20);
            this.EditInstitutionsButton.TabIndex = 0;
            this.EditInstitutionsButton.Text = "&Edit";
            this.EditInstitutionsButton.UseVisualStyleBackColor = true;
            // 
            // EditDepartmentsButton
            // 
            EditDepartmentsButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            EditDepartmentsButton.BackColor = SystemColors.Control;
            EditDepartmentsButton.Cursor = Cursors.Default;
            EditDepartmentsButton.Font = Font;
            EditDepartmentsButton.ForeColor = SystemColors.ControlText;
            EditDepartmentsButton.Location = new Point(115, 19);
            this.EditDepartmentsButton.Name = "EditDepartmentsButton";
            EditDepartmentsButton.RightToLeft = RightToLeft.No;
            this.EditDepartmentsButton.Size = new System.Drawing.Size(90, 20);
            this.EditDepartmentsButton.TabIndex = 0;
            this.EditDepartmentsButton.Text = "&Edit";
            this.EditDepartmentsButton.UseVisualStyleBackColor = true;
            // 
            // InstitutionDescriptors
            // 
            InstitutionDescriptors.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            InstitutionDescriptors.BackColor = SystemColors.Window;
            InstitutionDescriptors.Cursor = Cursors.Default;
            InstitutionDescriptors.Font = Font;
            InstitutionDescriptors.ForeColor = SystemColors.WindowText;
            InstitutionDescriptors.Location = new Point(6, 45);
            this.InstitutionDescriptors.Name = "InstitutionDescriptors";
            InstitutionDescriptors.RightToLeft = RightToLeft.No;
            this.InstitutionDescriptors.Size = new System.Drawing.Size(199, 69);
            this.InstitutionDescriptors.TabIndex = 1;
            // 
            // LocationTypeDescriptors
            // 
            LocationTypeDescriptors.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            LocationTypeDescriptors.BackColor = SystemColors.Window;
            LocationTypeDescriptors.Cursor = Cursors.Default;
            LocationTypeDescriptors.Font = Font;
            LocationTypeDescriptors.ForeColor = SystemColors.WindowText;
            LocationTypeDescriptors.Location = new Point(6, 19);
            this.LocationTypeDescriptors.Name = "LocationTypeDescriptors";
            LocationTypeDescriptors.RightToLeft = RightToLeft.No;
            this.LocationTypeDescriptors.Size = new System.Drawing.Size(199, 95);
            this.LocationTypeDescriptors.TabIndex = 0;
            // 
            // DepartmentDescriptors
            // 
            DepartmentDescriptors.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            DepartmentDescriptors.BackColor = SystemColors.Window;
            DepartmentDescriptors.Cursor = Cursors.Default;
            DepartmentDescriptors.Font = Font;
            DepartmentDescriptors.ForeColor = SystemColors.WindowText;
            DepartmentDescriptors.Location = new Point(6, 45);
            this.DepartmentDescriptors.Name = "DepartmentDescriptors";
            DepartmentDescriptors.RightToLeft = RightToLeft.No;
            this.DepartmentDescriptors.Size = new System.Drawing.Size(199, 69);
            this.DepartmentDescriptors.TabIndex = 1;
            // 
            // FormFrame
            // 
            FormFrame.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            FormFrame.BackColor = SystemColors.Control;
            FormFrame.Controls.Add(LocationTypeGroupBox);
            FormFrame.Controls.Add(DepartmentsGroupBox);
            FormFrame.Controls.Add(InstitutionsGroupBox);
            FormFrame.Controls.Add(LocationDataGrid);
            FormFrame.Font = Font;
            FormFrame.ForeColor = SystemColors.ControlText;
            FormFrame.Location = new Point(2, 24);
            this.FormFrame.Name = "FormFrame";
            FormFrame.Padding = new Padding(0);
            FormFrame.RightToLeft = RightToLeft.No;
            this.FormFrame.Size = new System.Drawing.Size(845, 474);
            this.FormFrame.TabIndex = 1;
            this.FormFrame.TabStop = false;
            // 
            // LocationTypeGroupBox
            // 
            LocationTypeGroupBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            LocationTypeGroupBox.Controls.Add(LocationTypeDescriptors);
            LocationTypeGroupBox.Location = new Point(631, 347);
            LocationTypeGroupBox.Name = "LocationTypeGroupBox";
            LocationTypeGroupBox.Size = new Size(211, 124);
            LocationTypeGroupBox.TabIndex = 3;
            LocationTypeGroupBox.TabStop = false;
            LocationTypeGroupBox.Text = "Location type";
            // 
            // DepartmentsGroupBox
            // 
            DepartmentsGroupBox.Anchor = AnchorStyles.Right;
            DepartmentsGroupBox.Controls.Add(EditDepartmentsButton);
            DepartmentsGroupBox.Controls.Add(DepartmentDescriptors);
            DepartmentsGroupBox.Location = new Point(631, 181);
            DepartmentsGroupBox.Name = "DepartmentsGroupBox";
            DepartmentsGroupBox.Size = new Size(211, 124);
            DepartmentsGroupBox.TabIndex = 2;
            DepartmentsGroupBox.TabStop = false;
            DepartmentsGroupBox.Text = "Departments";
            // 
            // InstitutionsGroupBox
            // 
            InstitutionsGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            InstitutionsGroupBox.Controls.Add(EditInstitutionsButton);
            InstitutionsGroupBox.Controls.Add(InstitutionDescriptors);
            InstitutionsGroupBox.Location = new Point(631, 16);
            InstitutionsGroupBox.Name = "InstitutionsGroupBox";
            InstitutionsGroupBox.Size = new Size(211, 124);
            InstitutionsGroupBox.TabIndex = 1;
            InstitutionsGroupBox.TabStop = false;
            InstitutionsGroupBox.Text = "Institutions";
            // 
            // LocationDataGrid
            // 
            this.LocationDataGrid.AllowUserToDeleteRows = false;
            this.LocationDataGrid.AllowUserToResizeRows = false;
            this.LocationDataGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.LocationDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.LocationDataGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.LocationDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.LocationDataGrid.Location = new System.Drawing.Point(10, 16);
            this.LocationDataGrid.Name = "LocationDataGrid";
            this.LocationDataGrid.RowTemplate.Height = 24;
            this.LocationDataGrid.Size = new System.Drawing.Size(615, 455);
            this.LocationDataGrid.TabIndex = 0;
            // 
            // Instructions
            // 
            this.Instructions.AutoSize = true;
            this.Instructions.Location = new System.Drawing.Point(12, 8);
            this.Instructions.Name = "Instructions";
            this.Instructions.Size = new System.Drawing.Size(349, 13);
            this.Instructions.TabIndex = 14;
            this.Instructions.Text = "The lists on the right will change the selected row\'s values when clicked.";
            // 
            // DeleteLocationButton
            // 
            DeleteLocationButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            DeleteLocationButton.BackColor = SystemColors.Control;
            DeleteLocationButton.Cursor = Cursors.Default;
            DeleteLocationButton.Font = Font;
            DeleteLocationButton.ForeColor = SystemColors.ControlText;
            DeleteLocationButton.Location = new Point(122, 504);
            this.DeleteLocationButton.Name = "DeleteLocationButton";
            DeleteLocationButton.RightToLeft = RightToLeft.No;
            this.DeleteLocationButton.Size = new System.Drawing.Size(159, 20);
            this.DeleteLocationButton.TabIndex = 2;
            this.DeleteLocationButton.Text = "Delete location";
            this.DeleteLocationButton.UseVisualStyleBackColor = true;
            // 
            // LocationEditor
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            ClientSize = new Size(859, 536);
            Controls.Add(DeleteLocationButton);
            Controls.Add(Instructions);
            Controls.Add(PrintButton);
            Controls.Add(FormFrame);
            Controls.Add(FormCancelButton);
            Controls.Add(OkButton);
            Cursor = Cursors.Default;
            Font = Font;
            ForeColor = Color.Black;
            KeyPreview = true;
            MinimumSize = new Size(830, 520);
            this.Name = "LocationEditor";
            this.ShowInTaskbar = false;
            Text = "Locations";
            FormFrame.ResumeLayout(false);
            LocationTypeGroupBox.ResumeLayout(false);
            DepartmentsGroupBox.ResumeLayout(false);
            InstitutionsGroupBox.ResumeLayout(false);
            ((ISupportInitialize)LocationDataGrid).EndInit();
            this.Load += FormLoadHandler;
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Sets each caption and the window title from resource strings, replacing the literal
        /// texts given in InitializeComponent.
        /// </summary>
        protected override void ApplyTranslations()
        {
            this.PrintButton.Text = Resources.Print;
            this.FormCancelButton.Text = Resources.Cancel1;
            this.OkButton.Text = Resources.OK1;
            this.EditInstitutionsButton.Text = Resources.Edit1;
            this.EditDepartmentsButton.Text = Resources.Edit2;
            this.DepartmentsGroupBox.Text = Resources.Departments1;
            this.LocationTypeGroupBox.Text = Resources.LocationType1;
            this.InstitutionsGroupBox.Text = Resources.Institutions;
            this.Instructions.Text = Resources.TheListsOnTheRightWillChangeTheSelectedRowsValuesWhenClicked;
            this.DeleteLocationButton.Text = Resources.DeleteLocation;
            this.Text = Resources.Locations;
        }

        /// <summary>
        /// Grid and DataTable column positions: CreateLocationDataTable adds its columns in this
        /// order, and RepaintingCell relies on the three code columns coming last, from Institution
        /// on.
        /// </summary>
        private enum ColumnIndicies
        {
            LocationName = 0,
            LocationCode = 1,
            Institution = 2,
            Department = 3,
            LocationType = 4
        }

        #region Major Form Events

        /// <summary>
        /// Order matters here: build and fill the table, fill the grid from it, then set up the
        /// code lists or disable the missing fields.
        /// </summary>
        private void FormLoadHandler(object eventSender, EventArgs eventArgs)
        {                                 //Loads form controls and enables/disables them as appropriate. 

            // A field position of zero or less is treated below as a field the lab data does not
            // have.
            var fieldPositions = new CoreFieldPositions();
            fieldPositions.FindStandardFields(Globals.s_labDataFields, 1);

            //****Initialize data grid****
            DataTable LocationData = CreateLocationDataTable(fieldPositions);
            // The grid is filled only after the table holds the rows, and the read-only flags
            // below need the grid columns that BindGridData creates.
            PopulateLocationTable(Globals.s_locations, LocationData);
            BindGridData(LocationData);

            //****Initialize code sources and lists****

            if (fieldPositions.Institution > 0)
                SetupCodeList(Globals.s_institutions, InstitutionDescriptors, fieldPositions.Institution);
            else
            {
                // A missing institution field disables its list and Edit button and greys the
                // column as read-only; RepaintingCell then skips these cells, so they are never
                // coloured.
                InstitutionsGroupBox.Enabled = false;
                LocationDataGrid.Columns[(int)ColumnIndicies.Institution].ReadOnly = true;
                LocationDataGrid.Columns[(int)ColumnIndicies.Institution].CellTemplate.Style.BackColor = SystemColors.ControlLight;
            }

            if (fieldPositions.Department > 0)
                SetupCodeList(Globals.s_departments, DepartmentDescriptors, fieldPositions.Department);
            else
            {
                DepartmentsGroupBox.Enabled = false;
                LocationDataGrid.Columns[(int)ColumnIndicies.Department].ReadOnly = true;
                LocationDataGrid.Columns[(int)ColumnIndicies.Department].CellTemplate.Style.BackColor = SystemColors.ControlLight;
            }

            // Location types come from a default list built from the application code path, not a
            // shared array, and RepaintingCell builds this list again on every paint of that
            // column.
            if (fieldPositions.LocationType > 0)
                SetupCodeList(LocationTypes.DefaultList(Globals.s_applicationCodePath), LocationTypeDescriptors, fieldPositions.LocationType);
            else
            {
                LocationTypeGroupBox.Enabled = false;
                LocationDataGrid.Columns[(int)ColumnIndicies.LocationType].ReadOnly = true;
                LocationDataGrid.Columns[(int)ColumnIndicies.LocationType].CellTemplate.Style.BackColor = SystemColors.ControlLight;
            }

            //****Finish up****
            LocationDataGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            // This grid-wide alignment does not override the per-column styles set in
            // BindGridData, so the name column stays left-aligned.
            LocationDataGrid.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

            // Puts focus on the grid so keyboard editing starts there.
            LocationDataGrid.Select();
        }
        
        //Allow the user to cancel any changes made to the location table
        private void CancelButton_Click(object s, EventArgs e) => Close();
        
        //Allow the user to save any changes made to the location table
        private void OkButton_Click(object s, EventArgs e)
        {
            // Saving happens before Close; Cancel skips it, so grid edits are dropped with the
            // form.
            SaveChanges();
            Close();
        }

        //Relay changes to the location table to the required variables and save changes
        private void SaveChanges()
        {
            // Counts kept rows and is incremented before use, so the first kept row lands in slot
            // 1.
            int currentIndex = 0;

            // Replaces the shared array outright; if no row is kept it stays empty, without even a
            // slot 0.
            Globals.s_locations = Array.Empty<Location>();

            foreach (DataGridViewRow r in LocationDataGrid.Rows)
            {
                // The grid's new-row placeholder is skipped.
                if (!r.IsNewRow)
                {
                    // string.Format turns a null cell value into an empty string, so Trim never
                    // sees null.
                    string name = string.Format("{0}", r.Cells[(int)ColumnIndicies.LocationName].Value).Trim();
                    string code = string.Format("{0}", r.Cells[(int)ColumnIndicies.LocationCode].Value).Trim();

                    // A row is kept when its name or its code has text. A row with only code X is
                    // saved with an empty name; a row with only an institution is dropped.
                    if (!string.IsNullOrEmpty(name) || !string.IsNullOrEmpty(code))
                    {
                        currentIndex++;
                        // Grows the array by one for each kept row: after three kept rows its
                        // length is 4, with data in slots 1 to 3.
                        Array.Resize(ref Globals.s_locations, currentIndex + 1);
                        // The ref makes the writes below land in the array element itself.
                        ref Location loc = ref Globals.s_locations[currentIndex];

                        // Called before the assignments below, so nothing it sets can overwrite
                        // them.
                        loc.Initialize();

                        loc.LocationName = name;
                        loc.LocationCode = code;
                        loc.LocationInstitution = string.Format("{0}", r.Cells[(int)ColumnIndicies.Institution].Value).Trim();
                        loc.PatientDepartment = string.Format("{0}", r.Cells[(int)ColumnIndicies.Department].Value).Trim();
                        loc.LocationType = string.Format("{0}", r.Cells[(int)ColumnIndicies.LocationType].Value).Trim();
                    }
                }
            }
        }

        /// <summary>
        /// Opens the shared editor in institution mode. Only an OK result replaces
        /// Globals.s_institutions and reloads the list, reusing the field index kept in the list's
        /// Tag.
        /// </summary>
        private void EditInstitutionsButton_Click(object s, EventArgs e)
        {
            using var instEditor = new DepartmentAndInstitutionEditor(DepartmentAndInstitutionEditor.EditorModes.Institution);

            if (FormHelper.ShowModalChild(this, instEditor) == DialogResult.OK)
            {
                Globals.s_institutions = instEditor.RetrieveFormOptions();
                SetupCodeList(Globals.s_institutions, InstitutionDescriptors, (int)InstitutionDescriptors.Tag);
                // The repaint reruns ValidateField on each visible code cell against the new list.
                LocationDataGrid.Refresh(); //backcolor of institutions may be affected
            }
        }

        private void InstitutionDescriptors_SelectedIndexChanged(object s, EventArgs e)
        {
            var list = (ListBox)s;

            if (list.Items.Count == 0)
                return;

            // Items read "code<TAB>description", so the text before the first tab is the code. The
            // None item gives an empty code, which clears the cell.
            string code = list.SelectedItem.ToString().Split('\t').First();

            // Rows.Count includes the new-row placeholder, so a count of 1 means there are no real
            // rows and nothing is written.
            if (LocationDataGrid.Rows.Count > 1)
            {
                // The current cell moves first so the code column has focus; with EditOnEnter this
                // opens the cell for editing before the value is set.
                LocationDataGrid.CurrentCell = LocationDataGrid.CurrentRow.Cells[(int)ColumnIndicies.Institution];
                LocationDataGrid.CurrentRow.Cells[(int)ColumnIndicies.Institution].Value = code;
                // Under Mono the cell is being edited already: its edit box must show the code, or ending the edit
                // writes the old value back.
                LocationDataGrid.RefreshEdit();
            }
        }

        /// <summary>
        /// Same flow as the institution editor, but in department mode and against
        /// Globals.s_departments.
        /// </summary>
        private void EditDepartments_Click(object s, EventArgs e)
        {
            using var departEditor = new DepartmentAndInstitutionEditor(DepartmentAndInstitutionEditor.EditorModes.Department);

            if (FormHelper.ShowModalChild(this, departEditor) == DialogResult.OK)
            {
                Globals.s_departments = departEditor.RetrieveFormOptions();
                SetupCodeList(Globals.s_departments, DepartmentDescriptors, (int)DepartmentDescriptors.Tag);
                LocationDataGrid.Refresh(); //backcolor of departments may be affected
            }
        }

        private void DepartmentDescriptors_SelectedIndexChanged(object s, EventArgs e)
        {
            var list = (ListBox)s;

            if (list.Items.Count == 0)
                return;

            string code = list.SelectedItem.ToString().Split('\t').First();

            if (LocationDataGrid.Rows.Count > 1)
            {
                LocationDataGrid.CurrentCell = LocationDataGrid.CurrentRow.Cells[(int)ColumnIndicies.Department];
                LocationDataGrid.CurrentRow.Cells[(int)ColumnIndicies.Department].Value = code;
                LocationDataGrid.RefreshEdit();
            }
        }

        /// <summary>
        /// Deletes after a confirmation, ignoring header indexes and the placeholder row.
        /// </summary>
        private void HandleRowDelete(object s, EventArgs e)
        {
            // A set, so several selected cells in one row count that row once: cells in rows 2, 2
            // and 5 give {2, 5}.
            var selectedRows = new HashSet<int>();

            // Fully selected rows come first; selected cells are looked at only when no whole row
            // is selected.
            if (LocationDataGrid.SelectedRows.Count > 0)
            {
                foreach (DataGridViewRow selectedRow in LocationDataGrid.SelectedRows)
                {
                    if (selectedRow.Index >= 0 && !selectedRow.IsNewRow)
                        selectedRows.Add(selectedRow.Index);
                }
            }
            else if (LocationDataGrid.SelectedCells.Count > 0)
            {
                foreach (DataGridViewCell selectedCell in LocationDataGrid.SelectedCells)
                {
                    if (selectedCell.RowIndex >= 0 && !LocationDataGrid.Rows[selectedCell.RowIndex].IsNewRow)
                        selectedRows.Add(selectedCell.RowIndex);
                }
            }

            if (selectedRows.Count > 0 &&
                MessageBox.Show(selectedRows.Count == 1 ? 
                    Resources.DoYouWantToDeleteThisRow : 
                    Resources.DoYouWantToDeleteTheseRows, 
                    Resources.DeleteLocation,
                    MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Removing from the highest index down keeps lower indexes valid, because removing
                // row 2 first would shift row 5 to 4.
                foreach (int indexToRemove in selectedRows.OrderByDescending(i => i))
                    LocationDataGrid.Rows.RemoveAt(indexToRemove);
            }
        }

        private void LocationTypeDescriptors_SelectedIndexChanged(object s, EventArgs e)
        {
            var list = (ListBox)s;

            if (list.Items.Count == 0)
                return;

            // Parsed like the other lists; the code goes into the LocationType column.
            string code = list.SelectedItem.ToString().Split('\t').First();

            if (LocationDataGrid.Rows.Count > 1)
            {
                LocationDataGrid.CurrentCell = LocationDataGrid.CurrentRow.Cells[(int)ColumnIndicies.LocationType];
                LocationDataGrid.CurrentRow.Cells[(int)ColumnIndicies.LocationType].Value = code;
                LocationDataGrid.RefreshEdit();
            }
        }

        #endregion

        #region DataGridView and List Helpers

        /// <summary>
        /// Columns are added in ColumnIndicies order. The name is capped at 80 characters, and the
        /// other four take their database lengths from Globals.s_labDataFields at the found
        /// positions. Column names are resource strings and later become the grid headers.
        /// </summary>
        private DataTable CreateLocationDataTable(CoreFieldPositions fieldPositions) 
            => new()
            {
                Columns = {
                new DataColumn(Resources.LocationName, typeof(string)) { MaxLength = 80 }, 
                new DataColumn(Resources.Code, typeof(string)) { MaxLength = Globals.s_labDataFields[fieldPositions.Location].dbLength }, 
                new DataColumn(Resources.Institution, typeof(string)) { MaxLength = Globals.s_labDataFields[fieldPositions.Institution].dbLength }, 
                new DataColumn(Resources.Department, typeof(string)) { MaxLength = Globals.s_labDataFields[fieldPositions.Department].dbLength }, 
                new DataColumn(Resources.Type, typeof(string)) { MaxLength = Globals.s_labDataFields[fieldPositions.LocationType].dbLength }}
            };

        private void PopulateLocationTable(Location[] locs, DataTable locationDataTable)
        {
            // Slot 0 of the locations array is not a location and is skipped.
            foreach (Location loc in locs.Skip(1))
            {
                DataRow row = locationDataTable.NewRow();

                // Strings.Left cuts each value to its column's MaxLength, so an over-long stored
                // value loads truncated instead of breaking the column limit.
                row[(int)ColumnIndicies.LocationName] = Strings.Left(loc.LocationName, locationDataTable.Columns[(int)ColumnIndicies.LocationName].MaxLength);
                row[(int)ColumnIndicies.LocationCode] = Strings.Left(loc.LocationCode, locationDataTable.Columns[(int)ColumnIndicies.LocationCode].MaxLength);
                row[(int)ColumnIndicies.Institution] = Strings.Left(loc.LocationInstitution, locationDataTable.Columns[(int)ColumnIndicies.Institution].MaxLength);
                row[(int)ColumnIndicies.Department] = Strings.Left(loc.PatientDepartment, locationDataTable.Columns[(int)ColumnIndicies.Department].MaxLength);
                row[(int)ColumnIndicies.LocationType] = Strings.Left(loc.LocationType, locationDataTable.Columns[(int)ColumnIndicies.LocationType].MaxLength);

                locationDataTable.Rows.Add(row);
            }

            // Marks the loaded rows as unchanged, so the table starts with no pending edits.
            locationDataTable.AcceptChanges();
        }

        /// <summary>
        /// Runs on every cell paint, so it returns early for the header row, the name and code
        /// columns, the new row and read-only cells.
        /// </summary>
        private void RepaintingCell(object s, DataGridViewCellPaintingEventArgs e)
        {
            if (e.RowIndex == -1 || 
                e.ColumnIndex < (int)ColumnIndicies.Institution ||
                LocationDataGrid.Rows[e.RowIndex].IsNewRow)
                return;

            DataGridViewCell currentCell = LocationDataGrid.Rows[e.RowIndex].Cells[e.ColumnIndex];
            
            if (currentCell.ReadOnly)
                return;

            // The enum cast maps the column index to the code list the cell is checked against.
            switch ((ColumnIndicies)e.ColumnIndex)
            {
                case ColumnIndicies.Institution:
                    ValidateField(Globals.s_institutions, currentCell);
                    break;
                case ColumnIndicies.Department:
                    ValidateField(Globals.s_departments, currentCell);
                    break;
                case ColumnIndicies.LocationType:
                    ValidateField(LocationTypes.DefaultList(Globals.s_applicationCodePath), currentCell);
                    break;
            }
        }

        /// <summary>
        /// An empty value gives a white cell with a "no code selected" tooltip. A value found in
        /// the list gives white with no tooltip. Any other value gives bold text on red with a "not
        /// found" tooltip.
        /// </summary>
        private void ValidateField(CodeText[] codes, DataGridViewCell cell)
        {
            if(string.IsNullOrEmpty(cell.Value?.ToString()))
            {
                    
                // Each property is assigned only when it differs, so repeated paints do not
                // replace the style or tooltip each time.
                if(cell.Style.BackColor != Color.White)
                    cell.Style = new DataGridViewCellStyle { BackColor = Color.White };

                if(cell.ToolTipText != Resources.NoCodeSelected)
                    cell.ToolTipText = Resources.NoCodeSelected;
                
                return;
            }

            // Slot 0 of the code list is skipped, and both sides pass through
            // NullSafeLowerInvariant before they are compared.
            if (codes.Skip(1).Any(c => c.Code.NullSafeLowerInvariant() == cell.Value.ToString().NullSafeLowerInvariant()))
            {
                if (cell.Style.BackColor != Color.White)
                    cell.Style = new DataGridViewCellStyle { BackColor = Color.White };

                if(!string.IsNullOrEmpty(cell.ToolTipText))
                    cell.ToolTipText = string.Empty;

                return;
            }

            // A red cell is recognised by its back colour, so its style is built only once while
            // the value stays unmatched.
            if (cell.Style.BackColor != Color.Red)
                cell.Style = new DataGridViewCellStyle { BackColor = Color.Red, Font = new Font(Globals.s_screenFont.Font, FontStyle.Bold) };

            if (cell.ToolTipText != Resources.ThisCodeWasNotFoundInYourCodeList)
                cell.ToolTipText = Resources.ThisCodeWasNotFoundInYourCodeList;
        }

        /// <summary>
        /// Fills the list with "code&lt;TAB&gt;text" lines from codes, skipping slot 0, and keeps
        /// the field index in Tag for the Edit handlers.
        /// </summary>
        private void SetupCodeList(CodeText[] codes, ListBox listBox, int fieldIndex)
        {
            listBox.Items.Clear();
            listBox.Tag = fieldIndex;

            // The None entry is added just before the first real code, so a list with no codes
            // past slot 0 stays empty and gives no way to clear the cell.
            bool firstPass = true;

            foreach (CodeText thisCode in codes.Skip(1))
            {
                if (firstPass)
                {
                    _ = listBox.Items.Add(string.Join("\t", new string[] { string.Empty, Resources.None }));
                    firstPass = false;
                }

                _ = listBox.Items.Add(string.Join("\t", new string[] { thisCode.Code, thisCode.Text }));
            }
        }

        private void BindGridData(DataTable LocationData)
        {
            // The grid holds the rows itself: under Mono a grid bound to a table ends the program when the
            // user types in its new row.
            LocationDataGrid.FillRows(LocationData);
            // Mono starts editing the first cell before the row gets its values; the edit box takes them now.
            LocationDataGrid.RefreshEdit();
            // With no row added, Mono leaves the columns but the last at their least width until the grid is laid out.
            LocationDataGrid.PerformLayout();

            // Each grid column takes its header from its name and its input limit from the table
            // column at the same index, so the two column sets must line up one to one. The cast
            // expects every grid column to be a text box column.
            for (int i = 0; i <= LocationDataGrid.Columns.Count - 1; i++)
            {
                DataGridViewColumn column = LocationDataGrid.Columns[i];

                column.HeaderText = column.Name;

                ((DataGridViewTextBoxColumn)LocationDataGrid.Columns[i]).MaxInputLength = LocationData.Columns[i].MaxLength;

                // Only the first, name, column is left-aligned.
                if (i == 0) { column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft; }
                else { column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter; }

                column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            }
        }

        #endregion

        #region Print
        /// <summary>
        /// Builds the whole report as one text and prints it; nothing is printed when the grid has
        /// no rows at all.
        /// </summary>
        private void PrintButton_Click(object s, EventArgs e)
        {
            if (LocationDataGrid.Rows.Count < 1)
                return;
            
            var sb = new StringBuilder();

            sb.Append("\t\t" + DateTime.Now.ToInvarientString("d-MMM-yyyy   HH:mm"));
            sb.AppendLine();
            sb.Append(Resources.Laboratory + " = " + Globals.Laboratory.LaboratoryName);
            sb.AppendLine();
            sb.AppendLine();
            sb.AppendLine();

            sb.Append(Resources.Institutions);
            sb.AppendLine();
            sb.AppendLine();

            sb.Append(Resources.Code + "\t" + Resources.Institutions);
            sb.AppendLine();
            sb.Append(new string('-', 165));
            sb.AppendLine();

            // Institutions, then departments, are listed from slot 1 up to each array's upper
            // bound in stored order. Institutions print Text, while departments print TextDisplay.
            for (int i = 1; i <= Information.UBound(Globals.s_institutions, 1); i++)
            {
                ref CodeText cur = ref Globals.s_institutions[i];

                sb.Append(cur.Code + "\t" + cur.Text);
                sb.AppendLine();
            }

            sb.Append(new string('-', 165));
            sb.AppendLine();
            sb.AppendLine();
            sb.AppendLine();

            sb.Append(Resources.Departments);
            sb.AppendLine();
            sb.AppendLine();

            sb.Append(Resources.Code + "\t" + Resources.Department);
            sb.AppendLine();
            sb.Append(new string('-', 165));
            sb.AppendLine();

            for (int i = 1; i <= Information.UBound(Globals.s_departments, 1); i++)
            {
                ref CodeText cur = ref Globals.s_departments[i];

                sb.Append(cur.Code + "\t" + cur.TextDisplay);
                sb.AppendLine();
            }

            sb.AppendLine();
            sb.AppendLine();

            sb.Append(Resources.Locations);
            sb.AppendLine();
            sb.AppendLine();

            sb.Append(Resources.LocationName + "\t" + Resources.Code + "\t" + Resources.Institution + "\t" + Resources.Department + "\t" + Resources.LocationType);
            sb.AppendLine();
            sb.Append(new string('-', 200));
            sb.AppendLine();

            DoubleBufferedDataGridView datagrid = (DoubleBufferedDataGridView)LocationDataGrid;

            if (datagrid.Rows.Count > 0)
            {
                foreach (DataGridViewRow dr in LocationDataGrid.Rows)
                {
                    // Only rows with a name are printed, which leaves out the new-row placeholder
                    // and rows that hold only a code. Each printed row lists every column value,
                    // each followed by a tab.
                    if (dr.Cells[(int)ColumnIndicies.LocationName].Value is not null && !string.IsNullOrEmpty(dr.Cells[(int)ColumnIndicies.LocationName].Value.ToString()))
                    {
                        for (int ii = 0; ii <= datagrid.Columns.Count - 1; ii++)
                            sb.Append(dr.Cells[ii].Value + "\t");

                        sb.AppendLine();
                    }
                }
            }

            sb.Append(new string('-', 200));
            sb.AppendLine();
            sb.AppendLine();

            // The using declarations keep the font and document alive until the method ends, after
            // Print has returned.
            using var printerFont = new Font(Globals.s_printerAnalysisFont.TheFontName.ToString(), 6f);

            using var printDoc = new PrintDocument();

            // Pages are split at form-feed characters. This builder adds none, so the helper gets
            // the report as one piece unless some value contains one.
            var printerSimple = new PrintHelper(printerFont, sb.ToString().Split('\f'));
            printDoc.PrintPage += printerSimple.Print_This_Page;

            // The completion handler is attached only outside batch mode.
            if (!Globals.s_batchMode)
                printDoc.EndPrint += new PrintEventHandler(PrintLibrary.PrintCompleted_EventHandler);

            printDoc.Print();
        }

        #endregion
    }
}
