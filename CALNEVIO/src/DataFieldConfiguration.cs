/*
 * Lists the laboratory's non-antibiotic data fields and edits the selected one directly in the
 * shared Globals.s_labDataFields array, so changes take effect without a separate save step.
 * Selecting a list entry sets m_CurrentFieldNumber and loads that field into the controls. While
 * the controls are being loaded, m_Updating stops the change handlers from writing values back.
 * Leave handlers check and write back text input, and the Up and Down buttons swap neighbouring
 * fields along with their numbers in the clinical report format. The code and field-list dialogs
 * edit the same globals, and the form reloads its display when each one closes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The laboratory's data fields (twin of VB frmConfigFieldsList), opened from ModifyLaboratory: order of the fields, their
    /// data-entry section, origin types, isolate listing, and for user-defined (X_) fields name, description, type and length;
    /// code lists through frmConfigFieldsCodes, the list of fields through frmConfigFieldsAdd. Edits
    /// Globals.s_labDataFields (1-based; the non-antibiotic fields come first) and keeps the clinical report's field numbers
    /// in step when fields move.
    /// </summary>
    internal class DataFieldConfiguration : FormTemplate
    {
        /// <summary>
        /// The order must match the items added to cmbDataEntrySection in Load, because a combo
        /// index is used directly as an index into this array. Index 5 ("OTHER") is the fallback
        /// for an unknown category.
        /// </summary>
        private static readonly string[] Sections = { "ORIGIN", "LOCATION", "SPECIMEN", "MICROSCOPY", "MICROBIOLOGY", "OTHER", "HIDDEN" };

        /// <summary>
        /// A 1-based index into Globals.s_labDataFields, equal to the list index plus 1. It stays 0
        /// until a field is selected, and the edit handlers do nothing while it is below 1.
        /// </summary>
        private int m_CurrentFieldNumber;
        /// <summary>
        /// True only inside UpdateCodeDescriptors, so that setting checkboxes and combo indexes
        /// there does not echo back into the field. The Leave handlers don't check it.
        /// </summary>
        private bool m_Updating;

        public DataFieldConfiguration()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Field numbers of the clinical report follow a field that moves one place up or down (swapped with its neighbour).
        /// </summary>
        internal static void MoveFieldInClinicalReportFormat(string theDirection, int theFieldNumber, int[] theReportFieldNumbers)
        {
            // A missing report array is left alone.
            if (theReportFieldNumbers == null) return;
            // Index 0 is skipped because the field-number arrays are 1-based like the field array.
            for (int i = 1; i < theReportFieldNumbers.Length; i++)
            {
                int n = theReportFieldNumbers[i];
                // For "UP" with field 5, entries equal to 4 become 5 and entries equal to 5 become
                // 4. Any other direction is treated as down: with field 5, entries 5 become 6 and
                // 6 become 5. The else-if works on the value read before the change, so an entry
                // is never changed twice.
                if (theDirection == "UP")
                {
                    if (n == theFieldNumber - 1) theReportFieldNumbers[i] = n + 1;
                    else if (n == theFieldNumber) theReportFieldNumbers[i] = n - 1;
                }
                else
                {
                    if (n == theFieldNumber) theReportFieldNumbers[i] = n + 1;
                    else if (n == theFieldNumber + 1) theReportFieldNumbers[i] = n - 1;
                }
            }
        }

        private void UpdateLocalFieldList()
        {
            lstLocalDataFields.Items.Clear();
            // List position k-1 shows field k; MoveField and the description handler depend on
            // this mapping.
            for (int k = 1; k <= Globals.s_numLabDataFieldsWithoutAbx; k++)
                lstLocalDataFields.Items.Add(DynamicTranslator.DataField(Globals.s_labDataFields[k].Description));
            // After Clear the index is -1, so setting 0 raises SelectedIndexChanged and loads the
            // first field's details.
            if (Globals.s_numLabDataFieldsWithoutAbx > 0) lstLocalDataFields.SelectedIndex = 0;
            lblNumberOfFields.Text = "Number of fields = " + Globals.s_numLabDataFieldsWithoutAbx;
        }

        private void DataFieldConfiguration_Load(object sender, EventArgs e)
        {
            fraLocalDataFields.Text = Globals.Laboratory.LaboratoryName;
            // Index 1 must stay "Date"; UpdateCodeDescriptors and
            // cmbFieldType_SelectedIndexChanged test for index 1.
            cmbFieldType.Items.AddRange(new object[] { "Text", "Date" });
            cmbDataEntrySection.Items.AddRange(new object[] { "Origin", "Location", "Specimen", "Microscopy", "Microbiology", "Other", "Hidden" });
            UpdateLocalFieldList();
        }

        private void lstLocalDataFields_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lstLocalDataFields.SelectedIndex >= 0) UpdateCodeDescriptors();
        }

        private void UpdateCodeDescriptors()
        {
            m_Updating = true;
            // The list index is 0-based and fields are 1-based, so list item 0 becomes field 1.
            m_CurrentFieldNumber = lstLocalDataFields.SelectedIndex + 1;
            var field = Globals.s_labDataFields[m_CurrentFieldNumber];
            fraFieldLabels.Text = DynamicTranslator.DataField(field.Description);
            txtFieldName.Text = field.dbName;
            txtFieldDescription.Text = DynamicTranslator.DataField(field.Description);
            txtFieldLength.Text = field.dbLength.ToString();
            cmbFieldType.SelectedIndex = field.dbType == FieldTypes.Date_ ? 1 : 0;
            int section = Array.IndexOf(Sections, field.Category);
            // A category not found in Sections shows as "Other" (index 5), but the field's
            // Category is left as it is.
            cmbDataEntrySection.SelectedIndex = section >= 0 ? section : 5;

            bool allowTextBoxes;
            bool allowCodeDescriptors;
            // Date fields get no code list and no editable name, description, type or length.
            if (field.dbType == FieldTypes.Date_)
            {
                allowTextBoxes = false;
                allowCodeDescriptors = false;
                lblCodeListType.Text = "Date";
            }
            else
            {
                // The fixed field names listed here keep their codes and definitions locked. Any
                // other field may have codes, but only names starting with "X_" may have their
                // name, description and type edited.
                switch (field.dbName)
                {
                    case "COUNTRY_A": case "LABORATORY": case "ORIGIN": case "SEX": case "AGE": case "WARD_TYPE": case "PAT_TYPE":
                    case "SPEC_CODE": case "SPEC_REAS": case "ORG_TYPE":
                    case "BETA_LACT": case "ESBL": case "MRSA": case "VRE": case "MRSA_SCRN": case "OXA_SCREEN": case "INDUC_CLI": case "MLS_DTEST": case "DTEST_ERY":
                    case "ANIM_TYPE": case "FOOD_TYPE": case "TYPE_ORIG": case "SPECIES": case "MARKET_CAT":
                    case "MECA_PCR": case "PBP2A_AGGL": case "CARBAPENEM": case "TESTMETHOD":
                    case "ORGANISM": case "SPEC_TYPE":
                        allowCodeDescriptors = false;
                        allowTextBoxes = false;
                        break;
                    default:
                        allowCodeDescriptors = true;
                        allowTextBoxes = Strings.Left(field.dbName, 2) == "X_";
                        break;
                }
                switch (field.CodeList.DictListType)
                {
                    case "TABLE": lblCodeListType.Text = "Table"; break;
                    // A file list shows its DisplayName, or the FileName when DisplayName is null.
                    case "FILE": lblCodeListType.Text = field.CodeList.DictFileInfo.DisplayName ?? field.CodeList.DictFileInfo.FileName; break;
                    default: lblCodeListType.Text = "None"; break;
                }
            }
            chkHuman.Checked = field.Human;
            chkAnimal.Checked = field.Animal;
            chkFood.Checked = field.Food;
            chkIsolateListing.Checked = field.IsolateListing;
            cmdDataCodes.Enabled = allowCodeDescriptors;
            txtFieldName.ReadOnly = !allowTextBoxes;
            txtFieldDescription.ReadOnly = !allowTextBoxes;
            cmbFieldType.Enabled = allowTextBoxes;
            // Length is editable only where codes are allowed and the field is not a date, so
            // every field in the fixed list above and every date field keeps its length locked.
            txtFieldLength.ReadOnly = !allowCodeDescriptors || field.dbType == FieldTypes.Date_;
            // Cleared last, after every control has been set, so that user changes from now on are
            // written back.
            m_Updating = false;
        }

        private void chkOriginType_CheckedChanged(object sender, EventArgs e)
        {
            if (m_Updating || m_CurrentFieldNumber < 1) return;
            // A ref local makes the assignments go into the array element itself.
            ref var field = ref Globals.s_labDataFields[m_CurrentFieldNumber];
            // One handler serves all three boxes, so it writes all three flags from the current
            // box states.
            field.Human = chkHuman.Checked;
            field.Animal = chkAnimal.Checked;
            field.Food = chkFood.Checked;
        }

        private void chkIsolateListing_CheckedChanged(object sender, EventArgs e)
        {
            if (m_Updating || m_CurrentFieldNumber < 1) return;
            Globals.s_labDataFields[m_CurrentFieldNumber].IsolateListing = chkIsolateListing.Checked;
        }

        private void cmbFieldType_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_Updating || m_CurrentFieldNumber < 1) return;
            // Choosing Date shows a length of 8 and locks the box. Choosing Text unlocks it.
            if (cmbFieldType.SelectedIndex == 1)
            {
                txtFieldLength.Text = "8";
                txtFieldLength.ReadOnly = true;
                Globals.s_labDataFields[m_CurrentFieldNumber].dbType = FieldTypes.Date_;
            }
            else
            {
                txtFieldLength.ReadOnly = false;
                Globals.s_labDataFields[m_CurrentFieldNumber].dbType = FieldTypes.Text;
            }
        }

        private void cmbDataEntrySection_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A negative index, meaning nothing is chosen, would be out of range for Sections.
            if (m_Updating || m_CurrentFieldNumber < 1 || cmbDataEntrySection.SelectedIndex < 0) return;
            Globals.s_labDataFields[m_CurrentFieldNumber].Category = Sections[cmbDataEntrySection.SelectedIndex];
        }

        private void txtFieldDescription_Leave(object sender, EventArgs e)
        {
            if (m_CurrentFieldNumber < 1 || txtFieldDescription.ReadOnly) return;
            // Empty text keeps the old description. Double quotes are replaced with single quotes
            // before storing.
            if (txtFieldDescription.Text != string.Empty)
                Globals.s_labDataFields[m_CurrentFieldNumber].Description = txtFieldDescription.Text.Replace("\"", "'");
            // The box and the list entry at m_CurrentFieldNumber - 1 are refreshed with the
            // translated stored value, so both show what was kept.
            txtFieldDescription.Text = DynamicTranslator.DataField(Globals.s_labDataFields[m_CurrentFieldNumber].Description);
            lstLocalDataFields.Items[m_CurrentFieldNumber - 1] = txtFieldDescription.Text;
        }

        private void txtFieldLength_Leave(object sender, EventArgs e)
        {
            if (m_CurrentFieldNumber < 1 || txtFieldLength.ReadOnly) return;
            ref var field = ref Globals.s_labDataFields[m_CurrentFieldNumber];
            // Val reads the leading number, Abs turns a negative into a positive and the cast
            // drops decimals. For example "-15" gives 15, "12.7" gives 12, "abc" gives 0 (stored
            // as 10) and "250" gives 200 after the message.
            int length = (int)Math.Abs(Conversion.Val(txtFieldLength.Text));
            if (length == 0)
                field.dbLength = 10;
            else if (length <= 200)
                field.dbLength = length;
            else
            {
                MessageBox.Show("The maximum length is 200 characters.");
                field.dbLength = 200;
                txtFieldLength.Focus();
            }
            // The box is rewritten with the stored length, so it always shows the adjusted value.
            txtFieldLength.Text = field.dbLength.ToString();
        }

        private void txtFieldName_Leave(object sender, EventArgs e)
        {
            if (m_CurrentFieldNumber < 1 || txtFieldName.ReadOnly) return;
            // Empty text keeps the old name. Otherwise the quote-replaced text passes through
            // ValidateDBaseFieldName, and the box then shows the result so the user sees any
            // change.
            if (txtFieldName.Text != string.Empty)
                Globals.s_labDataFields[m_CurrentFieldNumber].dbName = modDatabaseTools.ValidateDBaseFieldName(txtFieldName.Text.Replace("\"", "'"));
            txtFieldName.Text = Globals.s_labDataFields[m_CurrentFieldNumber].dbName;
        }

        private void MoveField(int offset)
        {
            int selected = lstLocalDataFields.SelectedIndex;
            int target = selected + offset;
            // The call does nothing when no field is selected or when the move would go past
            // either end of the list.
            if (selected < 0 || target < 0 || target >= lstLocalDataFields.Items.Count) return;
            // list position i holds field i + 1
            var f = Globals.s_labDataFields[selected + 1];
            // The two array entries are swapped, and the list items are swapped next so that list
            // position i still shows field i + 1.
            Globals.s_labDataFields[selected + 1] = Globals.s_labDataFields[target + 1];
            Globals.s_labDataFields[target + 1] = f;
            object item = lstLocalDataFields.Items[selected];
            lstLocalDataFields.Items[selected] = lstLocalDataFields.Items[target];
            lstLocalDataFields.Items[target] = item;
            string direction = offset < 0 ? "UP" : "DOWN";
            // The field number passed is the original position, which
            // MoveFieldInClinicalReportFormat swaps with its neighbour. Moving list index 3 up
            // swaps fields 4 and 3, and report entries 3 and 4 swap too.
            MoveFieldInClinicalReportFormat(direction, selected + 1, Globals.s_clinicalReportFormat.DataFieldsClinical1);
            MoveFieldInClinicalReportFormat(direction, selected + 1, Globals.s_clinicalReportFormat.DataFieldsClinical2);
            MoveFieldInClinicalReportFormat(direction, selected + 1, Globals.s_clinicalReportFormat.DataFieldsResults);
            // Selecting the new position raises SelectedIndexChanged, which moves
            // m_CurrentFieldNumber with the field and reloads its details.
            lstLocalDataFields.SelectedIndex = target;
        }

        private void cmdMoveUp_Click(object sender, EventArgs e)
        {
            MoveField(-1);
        }

        private void cmdMoveDown_Click(object sender, EventArgs e)
        {
            MoveField(1);
        }

        private void cmdDataCodes_Click(object sender, EventArgs e)
        {
            using (var frm = new frmConfigFieldsCodes())
            {
                // The field number is passed by ref, so the dialog may change it.
                frm.LoadFormDataFieldCodes(ref m_CurrentFieldNumber);
                FormHelper.ShowModalChild(this, frm);
            }
            // Reloaded after the dialog closes so the code-list label and locks reflect any
            // changes made there.
            UpdateCodeDescriptors();
        }

        private void cmdModifyList_Click(object sender, EventArgs e)
        {
            using (var frm = new frmConfigFieldsAdd())
                FormHelper.ShowModalChild(this, frm);
            // The field list dialog may change the count and order of fields, so the list is
            // rebuilt and selection goes back to the first field.
            UpdateLocalFieldList();
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        #region Designer

        private GroupBox fraLocalDataFields;
        private ListBox lstLocalDataFields;
        private Label lblNumberOfFields;
        private Button cmdMoveUp;
        private Button cmdMoveDown;
        private Button cmdModifyList;
        private GroupBox fraFieldLabels;
        private TextBox txtFieldName;
        private TextBox txtFieldDescription;
        private TextBox txtFieldLength;
        private ComboBox cmbFieldType;
        private ComboBox cmbDataEntrySection;
        private Label lblCodeListType;
        private Button cmdDataCodes;
        private CheckBox chkHuman;
        private CheckBox chkAnimal;
        private CheckBox chkFood;
        private CheckBox chkIsolateListing;
        private Button cmdClose;

        /// <summary>
        /// Builds the fixed-size caption labels placed to the left of each edit control.
        /// </summary>
        private static Label NewLabel(string text, int left, int top) => new Label { Text = text, Location = new Point(left, top), Size = new Size(110, 18) };

        private void InitializeComponent()
        {
            fraLocalDataFields = new GroupBox { Name = "fraLocalDataFields", Location = new Point(12, 8), Size = new Size(260, 400) };
            lstLocalDataFields = new ListBox { Name = "lstLocalDataFields", Location = new Point(8, 18), Size = new Size(244, 342) };
            lblNumberOfFields = new Label { Name = "lblNumberOfFields", Location = new Point(8, 370), Size = new Size(244, 20) };
            cmdMoveUp = new Button { Name = "cmdMoveUp", Text = "Up", Location = new Point(280, 150), Size = new Size(60, 25) };
            cmdMoveDown = new Button { Name = "cmdMoveDown", Text = "Down", Location = new Point(280, 184), Size = new Size(60, 25) };
            cmdModifyList = new Button { Name = "cmdModifyList", Text = "Modify the list", Location = new Point(12, 416), Size = new Size(260, 25) };
            fraFieldLabels = new GroupBox { Name = "fraFieldLabels", Location = new Point(350, 8), Size = new Size(380, 400) };
            txtFieldName = new TextBox { Name = "txtFieldName", Location = new Point(130, 22), Size = new Size(236, 20) };
            txtFieldDescription = new TextBox { Name = "txtFieldDescription", Location = new Point(130, 50), Size = new Size(236, 20) };
            cmbFieldType = new ComboBox { Name = "cmbFieldType", DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(130, 78), Size = new Size(120, 21) };
            txtFieldLength = new TextBox { Name = "txtFieldLength", Location = new Point(130, 106), Size = new Size(60, 20) };
            cmbDataEntrySection = new ComboBox { Name = "cmbDataEntrySection", DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(130, 134), Size = new Size(160, 21) };
            lblCodeListType = new Label { Name = "lblCodeListType", Location = new Point(130, 166), Size = new Size(236, 18) };
            cmdDataCodes = new Button { Name = "cmdDataCodes", Text = "Codes", Location = new Point(130, 190), Size = new Size(120, 25) };
            chkHuman = new CheckBox { Name = "chkHuman", Text = "Human", Location = new Point(14, 236), Size = new Size(110, 22) };
            chkAnimal = new CheckBox { Name = "chkAnimal", Text = "Animal", Location = new Point(130, 236), Size = new Size(110, 22) };
            chkFood = new CheckBox { Name = "chkFood", Text = "Food", Location = new Point(246, 236), Size = new Size(110, 22) };
            chkIsolateListing = new CheckBox { Name = "chkIsolateListing", Text = "Isolate listing", Location = new Point(14, 266), Size = new Size(250, 22) };
            cmdClose = new Button { Name = "cmdClose", Text = TorroTec_Resources.Resources.Close1, Location = new Point(646, 416), Size = new Size(84, 25) };
            SuspendLayout();
            fraLocalDataFields.Controls.Add(lstLocalDataFields);
            fraLocalDataFields.Controls.Add(lblNumberOfFields);
            fraFieldLabels.Controls.AddRange(new Control[] { NewLabel("Field name", 14, 24), txtFieldName, NewLabel("Field description", 14, 52), txtFieldDescription,
                NewLabel("Data type", 14, 80), cmbFieldType, NewLabel("Length", 14, 108), txtFieldLength, NewLabel("Section", 14, 136), cmbDataEntrySection,
                NewLabel("Code list", 14, 166), lblCodeListType, cmdDataCodes, chkHuman, chkAnimal, chkFood, chkIsolateListing });
            lstLocalDataFields.SelectedIndexChanged += lstLocalDataFields_SelectedIndexChanged;
            cmdMoveUp.Click += cmdMoveUp_Click;
            cmdMoveDown.Click += cmdMoveDown_Click;
            cmdModifyList.Click += cmdModifyList_Click;
            cmdDataCodes.Click += cmdDataCodes_Click;
            cmdClose.Click += cmdClose_Click;
            chkHuman.CheckedChanged += chkOriginType_CheckedChanged;
            chkAnimal.CheckedChanged += chkOriginType_CheckedChanged;
            chkFood.CheckedChanged += chkOriginType_CheckedChanged;
            chkIsolateListing.CheckedChanged += chkIsolateListing_CheckedChanged;
            cmbFieldType.SelectedIndexChanged += cmbFieldType_SelectedIndexChanged;
            cmbDataEntrySection.SelectedIndexChanged += cmbDataEntrySection_SelectedIndexChanged;
            txtFieldDescription.Leave += txtFieldDescription_Leave;
            txtFieldLength.Leave += txtFieldLength_Leave;
            txtFieldName.Leave += txtFieldName_Leave;
            //
            // DataFieldConfiguration
            //
            CancelButton = cmdClose;
            ClientSize = new Size(742, 453);
            Controls.AddRange(new Control[] { fraLocalDataFields, cmdMoveUp, cmdMoveDown, cmdModifyList, fraFieldLabels, cmdClose });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmConfigFieldsList";
            Text = "Data fields";
            Load += DataFieldConfiguration_Load;
            ResumeLayout(false);
        }

        #endregion
    }
}
