/*
 * Shows a dialog where the user reviews suggested antibiotic profiles, grouped per country,
 * laboratory, profile and maximum tested count, and picks which ones to keep. The constructor adds
 * an Include column to the caller's profile table, builds the grouped table through
 * GenerateGroupedDisplay and binds it to the grid, then adds an Edit button column and sets the
 * column headers. Clicking Edit opens EditIndividualProfile for that row and writes its antibiotic
 * lists back into the grid, and the select buttons set every Include cell. Saving yields OK only
 * when at least one row is included, after which the caller reads the result through
 * RetrieveGroupings.
 */
using System.Collections.Generic;
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public class ProfileSelectionForm : FormTemplate
    {
        internal DoubleBufferedDataGridView SummaryDataGrid;
        internal Button CloseButton;
        internal Button SaveProfilesButton;
        internal Button DeselectAllButton;
        internal Button SelectAllButton;
        internal Label InstructionsLabel;

        /// <summary>
        /// Table the grid is bound to, so grid edits land in it, and RetrieveGroupings hands back
        /// this same instance.
        /// </summary>
        private DataTable GroupedData { get; set; }
        /// <summary>
        /// The caller's ungrouped table, changed by the constructor and passed to each
        /// EditIndividualProfile dialog.
        /// </summary>
        private DataTable ProfileData { get; set; }
        /// <summary>
        /// When non-empty, the Lab column is hidden and GenerateGroupedDisplay looks up available
        /// drugs under this code.
        /// </summary>
        private string SingleLabCode { get; set; }
        /// <summary>
        /// When not blank, the Country column is hidden; it is also passed on to the config drug
        /// reader.
        /// </summary>
        private string SingleLabCountryCode { get; set; }
        private string ConfigFileDirectory { get; set; }

        public ProfileSelectionForm(DataTable profileData_, string configFileDirectory_, string singleLabCode_ = "", string singleLabCountryCode_ = "")
        {
            InitializeComponent();
            ConfigFileDirectory = configFileDirectory_;
            SingleLabCode = singleLabCode_;
            SingleLabCountryCode = singleLabCountryCode_;

            ProfileData = profileData_;

            // Adds the column to the caller's own table, so that table must not already have a
            // column of this name or Add throws DuplicateNameException.
            DataColumn includeColumn = new DataColumn(ProfileExporter.GroupSchema.Include, Type.GetType("System.Boolean"));
            includeColumn.DefaultValue = false;
            ProfileData.Columns.Add(includeColumn);

            GroupedData = GenerateGroupedDisplay(ProfileData, ConfigFileDirectory, SingleLabCode, SingleLabCountryCode);

            SummaryDataGrid.DataSource = GroupedData;

            // This unbound button column is added after the DataSource is set, and OpenEditForm
            // finds it by name.
            DataGridViewButtonColumn editButtonColumn = new DataGridViewButtonColumn
            {
                Name = ProfileExporter.GroupSchema.Edit,
                HeaderText = ProfileExporter.GroupSchema.Edit,
                Text = ProfileExporter.GroupSchema.Edit,
                UseColumnTextForButtonValue = true
            };

            SummaryDataGrid.Columns.Add(editButtonColumn);

            DataGridViewColumnCollection cols = SummaryDataGrid.Columns;

            // Every bound column except Include is made read-only, so the Include checkbox is the
            // only cell the user edits in place.
            cols[ProfileExporter.GroupSchema.Country].ReadOnly = true;
            cols[ProfileExporter.GroupSchema.Country].HeaderText = Resources.Country;
            if (!String.IsNullOrWhiteSpace(SingleLabCountryCode))
            {
                cols[ProfileExporter.GroupSchema.Country].Visible = false;
            }

            cols[ProfileExporter.GroupSchema.Lab].ReadOnly = true;
            cols[ProfileExporter.GroupSchema.Lab].HeaderText = Resources.Laboratory;
            if (!String.IsNullOrWhiteSpace(SingleLabCode))
            {
                cols[ProfileExporter.GroupSchema.Lab].Visible = false;
            }

            cols[ProfileExporter.GroupSchema.Profile].ReadOnly = true;
            cols[ProfileExporter.GroupSchema.Profile].HeaderText = Resources.Profile;

            cols[ProfileExporter.GroupSchema.SelectedAbx].ReadOnly = true;
            cols[ProfileExporter.GroupSchema.SelectedAbx].HeaderText = Resources.SelectedAntibiotics;

            cols[ProfileExporter.GroupSchema.ExcludedAbx].ReadOnly = true;
            cols[ProfileExporter.GroupSchema.ExcludedAbx].HeaderText = Resources.ExcludedAntibiotics;

            // MaxNumTested and Priority stay hidden in every case; the row painter still reads
            // Priority.
            cols[ProfileExporter.GroupSchema.MaxNumTested].ReadOnly = true;
            cols[ProfileExporter.GroupSchema.MaxNumTested].Visible = false;
            cols[ProfileExporter.GroupSchema.MaxNumTested].HeaderText = Resources.NumberTested;

            cols[ProfileExporter.GroupSchema.Priority].ReadOnly = true;
            cols[ProfileExporter.GroupSchema.Priority].Visible = false;
            cols[ProfileExporter.GroupSchema.Priority].HeaderText = Resources.Priority;

            cols[ProfileExporter.GroupSchema.Include].HeaderText = Resources.Include;

            cols[ProfileExporter.GroupSchema.Edit].HeaderText = Resources.EditAntibioticProfile;
        }

        /// <summary>
        /// Creates the controls and hooks the grid's prepaint and cell-click events and the four
        /// button clicks before layout. EditOnEnter puts a cell into edit mode as soon as it gets
        /// focus.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            SummaryDataGrid = new DoubleBufferedDataGridView();
            SummaryDataGrid.RowPrePaint += new DataGridViewRowPrePaintEventHandler(SetRowBackgroundColor_Prepaint);
            SummaryDataGrid.CellClick += new DataGridViewCellEventHandler(OpenEditForm);
            CloseButton = new Button();
            CloseButton.Click += new EventHandler(CloseButton_Click);
            SaveProfilesButton = new Button();
            SaveProfilesButton.Click += new EventHandler(ContinueButton_Click);
            DeselectAllButton = new Button();
            DeselectAllButton.Click += new EventHandler(UncheckAll_Click);
            SelectAllButton = new Button();
            SelectAllButton.Click += new EventHandler(CheckAll_Click);
            InstructionsLabel = new Label();
            ((ISupportInitialize)SummaryDataGrid).BeginInit();
            this.SuspendLayout();

            SummaryDataGrid.AllowUserToAddRows = false;
            SummaryDataGrid.AllowUserToDeleteRows = false;
            SummaryDataGrid.AllowUserToResizeRows = false;
            SummaryDataGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            SummaryDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            SummaryDataGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            SummaryDataGrid.EditMode = DataGridViewEditMode.EditOnEnter;
            SummaryDataGrid.Location = new Point(12, 41);
            SummaryDataGrid.Name = "SummaryDataGrid";
            SummaryDataGrid.RowHeadersVisible = false;
            SummaryDataGrid.RowHeadersWidth = 51;
            SummaryDataGrid.Size = new Size(930, 242);
            SummaryDataGrid.TabIndex = 0;

            CloseButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            CloseButton.Location = new Point(829, 289);
            CloseButton.Name = "CloseButton";
            CloseButton.Size = new Size(113, 23);
            CloseButton.TabIndex = 1;
            CloseButton.Text = "Cancel";
            CloseButton.UseVisualStyleBackColor = true;

            SaveProfilesButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            SaveProfilesButton.Location = new Point(552, 289);
            SaveProfilesButton.Name = "SaveProfilesButton";
            SaveProfilesButton.Size = new Size(271, 23);
            SaveProfilesButton.TabIndex = 2;
            SaveProfilesButton.Text = "Save the selected profiles";
            SaveProfilesButton.UseVisualStyleBackColor = true;

            DeselectAllButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            DeselectAllButton.Location = new Point(808, 12);
            DeselectAllButton.Name = "DeselectAllButton";
            DeselectAllButton.Size = new Size(134, 23);
            DeselectAllButton.TabIndex = 3;
            DeselectAllButton.Text = "Deselect all";
            DeselectAllButton.UseVisualStyleBackColor = true;

            SelectAllButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            SelectAllButton.Location = new Point(716, 12);
            SelectAllButton.Name = "SelectAllButton";
            SelectAllButton.Size = new Size(86, 23);
            SelectAllButton.TabIndex = 4;
            SelectAllButton.Text = "Select all";
            SelectAllButton.UseVisualStyleBackColor = true;

            InstructionsLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            InstructionsLabel.Location = new Point(9, 9);
            InstructionsLabel.Margin = new Padding(2, 0, 2, 0);
            InstructionsLabel.Name = "InstructionsLabel";
            InstructionsLabel.Size = new Size(702, 29);
            InstructionsLabel.TabIndex = 5;
            InstructionsLabel.Text = "Please review the antibiotic profile suggestions below, which are based on the data you have analyzed.";

            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(954, 324);
            this.Controls.Add(InstructionsLabel);
            this.Controls.Add(SelectAllButton);
            this.Controls.Add(DeselectAllButton);
            this.Controls.Add(SaveProfilesButton);
            this.Controls.Add(CloseButton);
            this.Controls.Add(SummaryDataGrid);
            this.MinimumSize = new Size(836, 363);
            this.Name = "ProfileSelectionForm";
            this.Text = "Review automatic antibiotic profiles";
            ((ISupportInitialize)SummaryDataGrid).EndInit();
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Replaces the fixed English texts set in InitializeComponent with resource strings.
        /// </summary>
        protected override void ApplyTranslations()
        {
            this.Text = Resources.ReviewAutomaticAntibioticProfiles;
            InstructionsLabel.Text = Resources.PleaseReviewTheAntibioticProfileSuggestionsBelow;
            SelectAllButton.Text = Resources.SelectAll;
            DeselectAllButton.Text = Resources.DeselectAll;
            SaveProfilesButton.Text = Resources.SaveTheSelectedProfiles;
            CloseButton.Text = Resources.Cancel1;
        }


        /// <summary>
        /// Builds one row per distinct country, lab, profile and maximum tested count among the
        /// profile rows whose country and lab both appear in the config drug map. A null
        /// MaxNumTested is grouped as 0. For each group, PriorityAlgorithm fills the selected and
        /// excluded antibiotic strings and the priority from the drugs available to that lab. Rows
        /// with an unknown country or lab are dropped, so an empty map gives an empty table that
        /// still has every column.
        /// </summary>
        public static DataTable GenerateGroupedDisplay(DataTable profileData, string configFileDirectory, string singleLabCode, string singleLabCountryCode)
        {
            DataTable groupedData = new DataTable();

            // Nested map keyed by country, then lab, then a string key per drug.
            Dictionary<string, Dictionary<string, Dictionary<string, Drug>>> availableDrugsPerCountryAndLab = ProfileExporter.ReadAllAvailableConfigDrugs(configFileDirectory, singleLabCode, singleLabCountryCode);

            groupedData.Columns.Add(new DataColumn(ProfileExporter.GroupSchema.Country, Type.GetType("System.String")));
            groupedData.Columns.Add(new DataColumn(ProfileExporter.GroupSchema.Lab, Type.GetType("System.String")));
            groupedData.Columns.Add(new DataColumn(ProfileExporter.GroupSchema.Profile, Type.GetType("System.String")));
            groupedData.Columns.Add(new DataColumn(ProfileExporter.GroupSchema.SelectedAbx, Type.GetType("System.String")));
            groupedData.Columns.Add(new DataColumn(ProfileExporter.GroupSchema.ExcludedAbx, Type.GetType("System.String")));
            groupedData.Columns.Add(new DataColumn(ProfileExporter.GroupSchema.MaxNumTested, Type.GetType("System.Int64")));
            groupedData.Columns.Add(new DataColumn(ProfileExporter.GroupSchema.Priority, Type.GetType("System.String")));
            groupedData.Columns.Add(new DataColumn(ProfileExporter.GroupSchema.Include, Type.GetType("System.Boolean")));

            profileData.Select().Where(row => availableDrugsPerCountryAndLab.Keys.Contains(DatabaseHelper.NullSafeString(row[ProfileGenerator.ProfileSchema.Country]))
                                              && availableDrugsPerCountryAndLab[DatabaseHelper.NullSafeString(row[ProfileGenerator.ProfileSchema.Country])].Keys.Contains(DatabaseHelper.NullSafeString(row[ProfileGenerator.ProfileSchema.Lab])))
                .GroupBy(r => new
                {
                    Country = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.Country]),
                    Lab = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.Lab]),
                    Profile = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.Profile]),
                    MaxNumTested = DatabaseHelper.NullSafeLong(r[ProfileGenerator.ProfileSchema.MaxNumTested], 0L)
                }).ToList().ForEach(g =>
                {
                    DataRow newRow = groupedData.NewRow();
                    string selectedAbx = String.Empty;
                    string excludedAbx = String.Empty;
                    string priority = String.Empty;
                    string gCountry = g.Key.Country;
                    string gLab = g.Key.Lab;

                    // With a single lab code, the drug lookup uses that code instead of the
                    // grouped lab, while the row still shows the lab value from the data.
                    if (!String.IsNullOrEmpty(singleLabCode))
                    {
                        gLab = singleLabCode;
                    }

                    PriorityAlgorithm.GenerateGroupedPriorities(g.ToList(), g.Key.Profile, ref selectedAbx, ref excludedAbx, ref priority, availableDrugsPerCountryAndLab[gCountry][gLab]);

                    newRow[ProfileExporter.GroupSchema.Country] = g.Key.Country;
                    newRow[ProfileExporter.GroupSchema.Lab] = g.Key.Lab;
                    newRow[ProfileExporter.GroupSchema.Profile] = g.Key.Profile;
                    newRow[ProfileExporter.GroupSchema.SelectedAbx] = selectedAbx;
                    newRow[ProfileExporter.GroupSchema.ExcludedAbx] = excludedAbx;
                    newRow[ProfileExporter.GroupSchema.MaxNumTested] = g.Key.MaxNumTested;
                    newRow[ProfileExporter.GroupSchema.Priority] = priority;
                    // A group whose priority comes back empty starts unchecked; any group with a
                    // priority starts checked.
                    newRow[ProfileExporter.GroupSchema.Include] = !String.IsNullOrEmpty(priority);

                    groupedData.Rows.Add(newRow);
                });

            return groupedData;
        }

        /// <summary>
        /// Colors a row before it is painted, based on its Priority cell: a comma-separated string
        /// whose first part parses as a decimal and whose second part parses as an int. For
        /// example, "1.5,2" picks the entry in PrioritySets for the row's profile whose first two
        /// items are 1.5 and 2, and that entry's third item becomes the back color. Rows with an
        /// empty priority keep their default color.
        /// </summary>
        private void SetRowBackgroundColor_Prepaint(object s, DataGridViewRowPrePaintEventArgs e)
        {
            var dg = (DoubleBufferedDataGridView)s;
            var row = dg.Rows[e.RowIndex];
            var priorityColumnValue = DatabaseHelper.NullSafeString(row.Cells[ProfileGenerator.ProfileSchema.Priority].Value);
            var profileColumnValue = DatabaseHelper.NullSafeString(row.Cells[ProfileGenerator.ProfileSchema.Profile].Value);

            if (!String.IsNullOrEmpty(priorityColumnValue))
            {
                var rowPriorityValues = priorityColumnValue.Split(new char[] { ',' });
                var rowColor = PriorityAlgorithm.PrioritySets[profileColumnValue].FirstOrDefault(p => p.Item1 == rowPriorityValues[0].ToInvariantDecimal() && p.Item2 == rowPriorityValues[1].ToInvariantInt()).Item3;
                row.DefaultCellStyle.BackColor = rowColor;
            }
        }

        private void CloseButton_Click(object sender, EventArgs e)
        {
            // Cancel tells the caller to ignore the groupings.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void ContinueButton_Click(object sender, EventArgs e)
        {
            // If no row is included, the form closes without setting OK.
            if (GroupedData.Select().Any(r => DatabaseHelper.NullSafeBool(r[ProfileExporter.GroupSchema.Include])))
            {
                DialogResult = DialogResult.OK;
            }

            Close();
        }

        /// <summary>
        /// Returns the bound table itself, including Include flags and antibiotic lists changed
        /// through the grid.
        /// </summary>
        public DataTable RetrieveGroupings()
        {
            return GroupedData;
        }

        private void OpenEditForm(object s, DataGridViewCellEventArgs e)
        {
            // Reacts only to clicks in the Edit column; RowIndex >= 0 skips the header row.
            if (e.RowIndex >= 0 && e.ColumnIndex == SummaryDataGrid.Columns[ProfileExporter.GroupSchema.Edit].Index)
            {
                var row = SummaryDataGrid.Rows[e.RowIndex];

                var profileCountry = DatabaseHelper.NullSafeString(row.Cells[ProfileExporter.GroupSchema.Country].Value);
                var profileLab = DatabaseHelper.NullSafeString(row.Cells[ProfileExporter.GroupSchema.Lab].Value);

                // Reads the config drugs again with no single-lab filter, then looks them up by
                // the country and lab shown in the row.
                var drugData = ProfileExporter.ReadAllAvailableConfigDrugs(ConfigFileDirectory, "", "");

                var availableDrugsPerLab = drugData[profileCountry][profileLab];

                // The dialog is modal and is disposed after use. On OK, its antibiotic lists
                // replace the row's, and Include follows whether any antibiotic is still selected.
                using (EditIndividualProfile editProfile = new EditIndividualProfile(row, ProfileData, availableDrugsPerLab))
                {
                    if (editProfile.ShowDialog() == DialogResult.OK)
                    {
                        var selectedAbx = string.Empty;
                        var excludedAbx = string.Empty;
                        editProfile.RetrieveAbxUpdates(ref selectedAbx, ref excludedAbx);

                        row.Cells[ProfileExporter.GroupSchema.SelectedAbx].Value = selectedAbx;
                        row.Cells[ProfileExporter.GroupSchema.ExcludedAbx].Value = excludedAbx;
                        row.Cells[ProfileExporter.GroupSchema.Include].Value = !String.IsNullOrEmpty(selectedAbx);
                    }
                }
            }
        }

        private void CheckAll_Click(object sender, EventArgs e)
        {
            SetAllIncludedCheckboxes(true);
        }

        private void UncheckAll_Click(object sender, EventArgs e)
        {
            SetAllIncludedCheckboxes(false);
        }

        /// <summary>
        /// Sets the Include cell of every grid row, writing only the cells whose value differs. The
        /// cast needs each Include value to be a bool, which GenerateGroupedDisplay sets for every
        /// row it creates.
        /// </summary>
        private void SetAllIncludedCheckboxes(bool setTo)
        {
            foreach (DataGridViewRow row in SummaryDataGrid.Rows)
            {
                var includedCell = row.Cells[ProfileExporter.GroupSchema.Include];
                if ((bool)includedCell.Value != setTo)
                {
                    includedCell.Value = setTo;
                }
            }
        }
    }
}
