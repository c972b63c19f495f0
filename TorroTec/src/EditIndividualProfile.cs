using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace TorroTec
{
    /// <summary>
    /// Dialog for editing individual antibiotic profiles.
    /// </summary>
    public partial class EditIndividualProfile : FormTemplate
    {
        /// <summary>
        /// Datagrid representing this summary profile.
        /// </summary>
        private DataGridViewRow SummaryRow { get; set; }

        /// <summary>
        /// Profile data to display.
        /// </summary>
        private DataTable RestrictedProfileData { get; set; }

        /// <summary>
        /// Lookup table for antibiotics available to the lab.
        /// </summary>
        private Dictionary<string, Drug> AvailableDrugsForLab { get; set; }

        /// <summary>
        /// Initialize the profile editor dialog.
        /// </summary>
        /// <param name="summaryRow_">Summary gridview row representing a profile at a lab.</param>
        /// <param name="profileData_">Profile to display.</param>
        /// <param name="availableDrugsForLab">Lookup table of antibiotics available to this lab.</param>
        public EditIndividualProfile(DataGridViewRow summaryRow_, DataTable profileData_, Dictionary<string, Drug> availableDrugsForLab)
        {
            // Initialize controls.
            InitializeComponent();
            
            // Setup properties.
            AvailableDrugsForLab = availableDrugsForLab;
            SummaryRow = summaryRow_;

            // Update antibiotics for this profile to include/exclude from settings.
            HashSet<string> drugCodesToInclude = new HashSet<string>();
            // The SelectedAbx cell must hold a comma-separated list of codes; whitespace around
            // each code is trimmed before matching.
            foreach (string incItem in SummaryRow.Cells[ProfileExporter.GroupSchema.SelectedAbx].Value.ToString()
                .Split(',').Select((string abx) => abx.Trim()))
            {
                drugCodesToInclude.Add(incItem);
            }

            // Get all relevant attributes for this group from the DataSource.
            RestrictedProfileData = profileData_.Clone();
            // Clone copies only the schema. The empty default marks rows without a priority, which
            // the row painter leaves uncoloured.
            RestrictedProfileData.Columns.Add(new DataColumn(ProfileExporter.GroupSchema.Priority, typeof(string))
            {
                DefaultValue = string.Empty
            });

            string countryFilter = DatabaseHelper.NullSafeString(SummaryRow.Cells[ProfileExporter.GroupSchema.Country].Value);
            string labFilter = DatabaseHelper.NullSafeString(SummaryRow.Cells[ProfileExporter.GroupSchema.Lab].Value);
            string profileFilter = DatabaseHelper.NullSafeString(SummaryRow.Cells[ProfileExporter.GroupSchema.Profile].Value);

            HashSet<string> uniqueAbx = new HashSet<string>();

            // Single quotes are doubled because DataTable.Select filter strings use
            // quote-delimited literals; a lab value of O'Neil becomes 'O''Neil'.
            foreach (DataRow rowToAdd in profileData_.Select($@"[{ProfileExporter.GroupSchema.Country}] = '{countryFilter.Replace("'", "''")}' AND [{ProfileExporter.GroupSchema.Lab}] = '{labFilter.Replace("'", "''")}' AND [{ProfileExporter.GroupSchema.Profile}] = '{profileFilter.Replace("'", "''")}'"))
            {
                string drugCode = DatabaseHelper.NullSafeString(rowToAdd[ProfileGenerator.ProfileSchema.DrugCode]).ToUpper();
                // The first row for each upper-cased code wins and later ones are dropped, so
                // "AMP" followed by "amp" keeps only the first. Codes that start with any
                // always-excluded prefix are skipped.
                if (uniqueAbx.Contains(drugCode) || PriorityAlgorithm.AlwaysExcludedDrugs.Exists((string excluded) => DatabaseHelper.NullSafeString(rowToAdd[ProfileGenerator.ProfileSchema.DrugCode]).ToUpper().StartsWith(excluded)))
                {
                    continue;
                }

                DataRow newRow = RestrictedProfileData.NewRow();
                // Values are copied by position, which relies on the clone having the source's
                // columns in the same order ahead of the added Priority column.
                newRow.ItemArray = rowToAdd.ItemArray;
                // The include list is matched against the code as stored, not upper-cased, so its
                // case must match the SelectedAbx text.
                if (drugCodesToInclude.Contains(DatabaseHelper.NullSafeString(rowToAdd[ProfileGenerator.ProfileSchema.DrugCode])))
                {
                    // Include is set to true for codes in the list and to false for all other
                    // rows.
                    newRow[ProfileGenerator.ProfileSchema.Include] = true;
                }
                else
                {
                    newRow[ProfileGenerator.ProfileSchema.Include] = false;
                }

                uniqueAbx.Add(drugCode);
                RestrictedProfileData.Rows.Add(newRow);
            }

            // Process priority sets.
            PriorityAlgorithm.GenerateDetailPriorities(RestrictedProfileData, profileFilter);

            // Populate profile data grid.
            ProfileDataGrid.DataSource = RestrictedProfileData;
            // Columns are looked up by name after binding auto-generates them.
            // ProfileGenerator.ProfileSchema.Priority must name the column added above as
            // ProfileExporter.GroupSchema.Priority.
            DataGridViewColumnCollection columns = this.ProfileDataGrid.Columns;
            columns[ProfileGenerator.ProfileSchema.Country].ReadOnly = true;
            columns[ProfileGenerator.ProfileSchema.Country].Visible = false;
            columns[ProfileGenerator.ProfileSchema.Country].HeaderText = TorroTec.TorroTec_Resources.Resources.Country;
            columns[ProfileGenerator.ProfileSchema.Lab].ReadOnly = true;
            columns[ProfileGenerator.ProfileSchema.Lab].Visible = false;
            columns[ProfileGenerator.ProfileSchema.Lab].HeaderText = TorroTec.TorroTec_Resources.Resources.Laboratory;
            columns[ProfileGenerator.ProfileSchema.DrugCode].ReadOnly = true;
            columns[ProfileGenerator.ProfileSchema.DrugCode].HeaderText = TorroTec.TorroTec_Resources.Resources.AntibioticCode;
            columns[ProfileGenerator.ProfileSchema.MaxNumTested].Visible = false;
            columns[ProfileGenerator.ProfileSchema.MaxNumTested].HeaderText = TorroTec.TorroTec_Resources.Resources.NumberTested;
            columns[ProfileGenerator.ProfileSchema.MaxNumTested].ReadOnly = true;
            columns[ProfileGenerator.ProfileSchema.PercentInt].ReadOnly = true;
            columns[ProfileGenerator.ProfileSchema.PercentInt].HeaderText = TorroTec.TorroTec_Resources.Resources.PercentI;
            columns[ProfileGenerator.ProfileSchema.PercentTested].ReadOnly = true;
            columns[ProfileGenerator.ProfileSchema.PercentTested].HeaderText = TorroTec.TorroTec_Resources.Resources.PercentTested;
            columns[ProfileGenerator.ProfileSchema.Priority].ReadOnly = true;
            columns[ProfileGenerator.ProfileSchema.Priority].Visible = false;
            columns[ProfileGenerator.ProfileSchema.Priority].HeaderText = TorroTec.TorroTec_Resources.Resources.Priority;
            columns[ProfileGenerator.ProfileSchema.Profile].ReadOnly = true;
            columns[ProfileGenerator.ProfileSchema.Profile].HeaderText = TorroTec.TorroTec_Resources.Resources.Profile;
            columns[ProfileGenerator.ProfileSchema.Tested].ReadOnly = true;
            columns[ProfileGenerator.ProfileSchema.Tested].HeaderText = TorroTec.TorroTec_Resources.Resources.Tested;
            // Include is the only column left editable, so it is the only change the user can
            // make.
            columns[ProfileGenerator.ProfileSchema.Include].HeaderText = TorroTec.TorroTec_Resources.Resources.Include;
        }

        /// <summary>
        /// Apply translations to all labels in the dialog.
        /// </summary>
        protected override void ApplyTranslations()
        {
            Text = TorroTec.TorroTec_Resources.Resources.EditAntibioticProfile;
            OkButton.Text = TorroTec.TorroTec_Resources.Resources.OK1;
            CancelChangesButton.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
        }

        /// <summary>
        /// Highlight all cells on a row based on its priority.
        /// </summary>
        /// <param name="s">Originating object.</param>
        /// <param name="e">Parameters.</param>
        private void SetRowBackgroundColor_Prepaint(object s, DataGridViewRowPrePaintEventArgs e)
        {
            DoubleBufferedDataGridView sender = (DoubleBufferedDataGridView)s;
            DataGridViewRow row = sender.Rows[e.RowIndex];
            DataGridViewCellCollection cells = row.Cells;

            // Change background color based on priority.
            string rowPriority = DatabaseHelper.NullSafeString(cells[ProfileGenerator.ProfileSchema.Priority].Value);
            string profile = DatabaseHelper.NullSafeString(cells[ProfileGenerator.ProfileSchema.Profile].Value);
            // Rows with an empty priority keep the grid's default background.
            if (!string.IsNullOrEmpty(rowPriority))
            {
                string[] rowPriorityValues = rowPriority.Split(',');
                // The priority text is "decimal,int", so "2.5,3" picks the entry of this profile's
                // set with Item1 2.5 and Item2 3. Both parts must be present, and the profile must
                // be a key in PrioritySets.
                var priority = PriorityAlgorithm.PrioritySets[profile]
                    .FirstOrDefault(p => p.Item1 == rowPriorityValues[0].ToInvariantDecimal() && p.Item2 == rowPriorityValues[1].ToInvariantInt());
                row.DefaultCellStyle.BackColor = priority.Item3;
            }
        }

        /// <summary>
        /// Close the form with an OK result.
        /// </summary>
        /// <param name="sender">Object from where the click event originated.</param>
        /// <param name="e">Event arguments from the click.</param>
        private void OkButton_Click(object sender, EventArgs e)
        {
            // The caller reads DialogResult to decide whether to call RetrieveAbxUpdates.
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Close the form with a cancel result.
        /// </summary>
        /// <param name="sender">Object from where the click event originated.</param>
        /// <param name="e">Event arguments from the click.</param>
        private void CancelChangesButton_Click(object sender, EventArgs e)
        {
            // The Cancel result tells the caller to discard the grid edits.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        /// <summary>
        /// Retrieve antibiotic updates from this dialog.
        /// </summary>
        /// <param name="includedAbx">List of antibiotics to include.</param>
        /// <param name="excludedAbx">List of antibiotics to exclude.</param>
        public void RetrieveAbxUpdates(ref string includedAbx, ref string excludedAbx)
        {
            // Codes are ordered by English drug name when the lab knows the drug, otherwise by the
            // code itself. The output is comma-joined with no spaces, and it is empty when no rows
            // match.
            includedAbx = string.Join(",", RestrictedProfileData.Select()
                            .Where((DataRow r) => DatabaseHelper.NullSafeBool(r[ProfileGenerator.ProfileSchema.Include]) == true)
                            .Select((DataRow r) => DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]))
                            .OrderBy((string drugCode) => (!AvailableDrugsForLab.ContainsKey(drugCode) ? drugCode : AvailableDrugsForLab[drugCode].DrugNameEnglish)));

            // Rows whose Include reads as false are listed here, with the same ordering as the
            // included list.
            excludedAbx = string.Join(",", RestrictedProfileData.Select()
                            .Where((DataRow r) => DatabaseHelper.NullSafeBool(r[ProfileGenerator.ProfileSchema.Include]) == false)
                            .Select((DataRow r) => DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]))
                            .OrderBy((string drugCode) => (!AvailableDrugsForLab.ContainsKey(drugCode) ? drugCode : AvailableDrugsForLab[drugCode].DrugNameEnglish)));
        }
    }
}
