/*
 * Lets the user pick how data-entry isolates are printed and which ones, then hands the choice
 * back to the caller. The caller runs LoadForm before showing the dialog and RetrieveFormOptions
 * after it closes. In between, radio and combo events copy the controls into the m_ fields, and
 * UpdateEnabled keeps the inputs consistent with each other. The combo box and m_FieldNumbers are
 * parallel lists, so a combo index maps to a field number. On Print with by-field selection,
 * SelectionCriteria builds a two-slot Criteria array that is stored in Globals.s_criteria before
 * the form closes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Print options of data entry (twin of VB frmPrintRecords): clinical report or listing, and the isolates to print,
    /// either those shown (selected rows or the record on screen) or those whose chosen field (patient, name, location,
    /// specimen, organism, dates) takes the given values or falls in the given date range. The choice of isolates is left
    /// in Globals.s_criteria[1], as the twin leaves it.
    /// </summary>
    internal class PrintResultsConfiguration : FormTemplate
    {
        /// <summary>
        /// Indexed by field number. LoadForm offers no field number 0 and none at or past the array
        /// length.
        /// </summary>
        private DataField[] m_DataEntryFields = new DataField[1];
        // field number of each line of the field list
        private readonly List<int> m_FieldNumbers = new List<int>();
        /// <summary>
        /// 1 means listing and 0 means clinical report, as Options_CheckedChanged sets it.
        /// </summary>
        private int m_PrintFormatOption;
        /// <summary>
        /// 1 means isolates chosen by field values and 0 means the isolates shown.
        /// </summary>
        private int m_PrintIsolatesOption;
        private int m_SelectedFieldNumber;
        /// <summary>
        /// Stays true unless cmdPrint_Click accepts the choice, so closing by Cancel or the title
        /// bar reports a cancelled printout.
        /// </summary>
        private bool m_CancelPrintout = true;

        public PrintResultsConfiguration()
        {
            InitializeComponent();
        }

        /// <param name="fieldNumbers">the fields isolates can be chosen by, in list order (patient, names, location, department, specimen
        /// number and date, organism, date of data entry); 0 for a field the data file lacks</param>
        /// <param name="dateDataEntryFieldNumber">the field offered first when none was chosen before</param>
        public void LoadForm(DataField[] dataEntryFields, int[] fieldNumbers, int dateDataEntryFieldNumber, int printFormatOption, int printIsolatesOption, int selectedFieldNumber)
        {
            // A null array becomes one element long, so the range check in the loop below still
            // has a bound and offers no field.
            m_DataEntryFields = dataEntryFields ?? new DataField[1];
            m_PrintFormatOption = printFormatOption;
            m_PrintIsolatesOption = printIsolatesOption;
            // For example, a selectedFieldNumber of 0 with date field 12 gives 12, while a
            // selectedFieldNumber of 5 stays 5.
            m_SelectedFieldNumber = selectedFieldNumber == 0 && dateDataEntryFieldNumber > 0 ? dateDataEntryFieldNumber : selectedFieldNumber;

            // Both lists are cleared together because index i of the combo box must match index i
            // of m_FieldNumbers.
            cmbDataField.Items.Clear();
            m_FieldNumbers.Clear();
            foreach (int fieldNumber in fieldNumbers ?? Array.Empty<int>())
            {
                // A 0 marks a field the data file lacks, so the combo box can have fewer lines
                // than fieldNumbers.
                if (fieldNumber <= 0 || fieldNumber >= m_DataEntryFields.Length) continue;
                // The number is added before the combo line, so the SelectedIndexChanged event
                // raised on the next lines can already look it up.
                m_FieldNumbers.Add(fieldNumber);
                cmbDataField.Items.Add(DynamicTranslator.DataField(m_DataEntryFields[fieldNumber].Description));
                // Setting SelectedIndex raises cmbDataField_SelectedIndexChanged, which copies
                // this field number into m_SelectedFieldNumber.
                if (fieldNumber == m_SelectedFieldNumber) cmbDataField.SelectedIndex = cmbDataField.Items.Count - 1;
            }
            // When the wanted field is not offered, the first line is chosen instead. With an
            // empty list, m_SelectedFieldNumber keeps the value set above.
            if (cmbDataField.SelectedIndex < 0 && cmbDataField.Items.Count > 0) cmbDataField.SelectedIndex = 0;

            (m_PrintFormatOption == 1 ? optListing : optClinicalReport).Checked = true;
            (m_PrintIsolatesOption == 1 ? optSelectedIsolates : optShownIsolates).Checked = true;
            // Called once more so the enabled and visible state matches the options, even when
            // setting Checked raised no event.
            UpdateEnabled();
        }

        /// <summary>
        /// cancelPrintout comes back false only after Print closed the form with a valid choice.
        /// </summary>
        public void RetrieveFormOptions(ref int printFormatOption, ref int printIsolatesOption, ref int selectedFieldNumber, ref bool cancelPrintout)
        {
            printFormatOption = m_PrintFormatOption;
            printIsolatesOption = m_PrintIsolatesOption;
            selectedFieldNumber = m_SelectedFieldNumber;
            cancelPrintout = m_CancelPrintout;
        }

        /// <summary>
        /// The check for a number above 0 keeps slot 0 of m_DataEntryFields from being read as a
        /// field.
        /// </summary>
        private bool SelectedFieldIsDate => m_SelectedFieldNumber > 0 && m_DataEntryFields[m_SelectedFieldNumber].dbType == FieldTypes.Date_;

        private void UpdateEnabled()
        {
            // a listing always prints the selected isolates
            optShownIsolates.Enabled = !optListing.Checked;
            // Checking the by-field option raises Options_CheckedChanged, which records option 1
            // and calls this method again. On that second pass the button is already checked, so
            // no further event follows.
            if (optListing.Checked) optSelectedIsolates.Checked = true;
            bool byField = optSelectedIsolates.Checked;
            cmbDataField.Enabled = byField;
            // The text box and the start picker share one spot on the form, so only one of the two
            // inputs is shown, and the pickers only for a date field.
            txtFieldValues.Visible = byField && !SelectedFieldIsDate;
            dtpStartDate.Visible = byField && SelectedFieldIsDate;
            dtpEndDate.Visible = byField && SelectedFieldIsDate;
        }

        private void Options_CheckedChanged(object sender, EventArgs e)
        {
            // Both options are read back from the controls because each click raises
            // CheckedChanged for the button that loses its check and for the one that gains it.
            m_PrintFormatOption = optListing.Checked ? 1 : 0;
            m_PrintIsolatesOption = optSelectedIsolates.Checked ? 1 : 0;
            UpdateEnabled();
        }

        private void cmbDataField_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Clearing the items leaves the index at -1, which must not be used to index
            // m_FieldNumbers.
            if (cmbDataField.SelectedIndex < 0) return;
            m_SelectedFieldNumber = m_FieldNumbers[cmbDataField.SelectedIndex];
            UpdateEnabled();
        }

        /// <summary>
        /// The isolates chosen by field, as one criterion: a date range, or the values typed (separated by commas),
        /// kept tab-delimited with a tab before and after. Null when nothing is chosen.
        /// </summary>
        internal Criteria[] SelectionCriteria()
        {
            // cmdPrint_Click calls this only with a field number above 0.
            var criterion = new Criteria { VariableFieldNumber = m_SelectedFieldNumber, FieldName = m_DataEntryFields[m_SelectedFieldNumber].dbName };
            if (SelectedFieldIsDate)
            {
                // Only the date parts of the pickers are kept. A date field never yields null
                // here.
                criterion.StartDate = dtpStartDate.Value.Date;
                criterion.EndDate = dtpEndDate.Value.Date;
                criterion.DisplayText = criterion.StartDate.ToString("d-MMM-yyyy") + " -- " + criterion.EndDate.ToString("d-MMM-yyyy");
            }
            else
            {
                // For example, the text " 12, ,A7 " gives the values 12 and A7. TextValues becomes
                // a tab, 12, a tab, A7 and a tab, and DisplayText becomes "12, A7".
                string[] values = txtFieldValues.Text.Split(',').Select(v => v.Trim()).Where(v => v.Length > 0).ToArray();
                if (values.Length == 0) return null;
                criterion.TextValues = "\t" + string.Join("\t", values) + "\t";
                criterion.DisplayText = string.Join(", ", values);
            }
            // No translation is applied, so the English text is the same as the display text.
            criterion.DisplayTextEnglish = criterion.DisplayText;
            // Slot 0 holds a blank Criteria, so the chosen criterion sits at index 1.
            return new[] { new Criteria(), criterion };
        }

        private void cmdPrint_Click(object sender, EventArgs e)
        {
            // Printing the isolates shown leaves Globals.s_criteria as it was.
            if (m_PrintIsolatesOption == 1)
            {
                Criteria[] criteria = m_SelectedFieldNumber > 0 ? SelectionCriteria() : null;
                if (criteria == null)
                {
                    // The form stays open and m_CancelPrintout stays true, so the user can correct
                    // the values.
                    MessageBox.Show("You have not selected any isolates to print.", Text);
                    return;
                }
                Globals.s_criteria = criteria;
            }
            // Cleared before closing, so RetrieveFormOptions reports that the printout goes ahead.
            m_CancelPrintout = false;
            DialogResult = DialogResult.OK;
            Close();
        }

        #region Designer

        private GroupBox fraPrintOptions;
        private RadioButton optClinicalReport;
        private RadioButton optListing;
        private GroupBox fraIsolateSelection;
        private RadioButton optShownIsolates;
        private RadioButton optSelectedIsolates;
        private ComboBox cmbDataField;
        private TextBox txtFieldValues;
        private DateTimePicker dtpStartDate;
        private DateTimePicker dtpEndDate;
        private Button cmdPrint;
        private Button cmdCancel;

        /// <summary>
        /// The text box and the start picker share one location, and UpdateEnabled shows only one
        /// of them. Cancel closes the form through its DialogResult alone, without touching
        /// m_CancelPrintout.
        /// </summary>
        private void InitializeComponent()
        {
            fraPrintOptions = new GroupBox { Name = "fraPrintOptions", Text = "Print", Location = new Point(12, 8), Size = new Size(440, 70) };
            optClinicalReport = new RadioButton { Name = "optClinicalReport", Text = TorroTec_Resources.Resources.ClinicalReport, Location = new Point(12, 18), Size = new Size(400, 22) };
            optListing = new RadioButton { Name = "optListing", Text = "Listing", Location = new Point(12, 42), Size = new Size(400, 22) };
            fraIsolateSelection = new GroupBox { Name = "fraIsolateSelection", Text = "Isolates", Location = new Point(12, 86), Size = new Size(440, 150) };
            optShownIsolates = new RadioButton { Name = "optShownIsolates", Text = "Isolates shown", Location = new Point(12, 18), Size = new Size(400, 22) };
            optSelectedIsolates = new RadioButton { Name = "optSelectedIsolates", Text = "Isolates with these values", Location = new Point(12, 42), Size = new Size(400, 22) };
            cmbDataField = new ComboBox { Name = "cmbDataField", DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(30, 70), Size = new Size(390, 21) };
            txtFieldValues = new TextBox { Name = "txtFieldValues", Location = new Point(30, 100), Size = new Size(390, 20) };
            dtpStartDate = new DateTimePicker { Name = "dtpStartDate", Format = DateTimePickerFormat.Short, Location = new Point(30, 100), Size = new Size(180, 20) };
            dtpEndDate = new DateTimePicker { Name = "dtpEndDate", Format = DateTimePickerFormat.Short, Location = new Point(240, 100), Size = new Size(180, 20) };
            cmdPrint = new Button { Name = "cmdPrint", Text = "&Print", Location = new Point(276, 248), Size = new Size(84, 25) };
            cmdCancel = new Button { Name = "cmdCancel", Text = TorroTec_Resources.Resources.Cancel, Location = new Point(368, 248), Size = new Size(84, 25), DialogResult = DialogResult.Cancel };
            SuspendLayout();
            fraPrintOptions.Controls.AddRange(new Control[] { optClinicalReport, optListing });
            fraIsolateSelection.Controls.AddRange(new Control[] { optShownIsolates, optSelectedIsolates, cmbDataField, txtFieldValues, dtpStartDate, dtpEndDate });
            optClinicalReport.CheckedChanged += Options_CheckedChanged;
            optListing.CheckedChanged += Options_CheckedChanged;
            optShownIsolates.CheckedChanged += Options_CheckedChanged;
            optSelectedIsolates.CheckedChanged += Options_CheckedChanged;
            cmbDataField.SelectedIndexChanged += cmbDataField_SelectedIndexChanged;
            cmdPrint.Click += cmdPrint_Click;
            //
            // PrintResultsConfiguration
            //
            AcceptButton = cmdPrint;
            CancelButton = cmdCancel;
            ClientSize = new Size(464, 285);
            Controls.AddRange(new Control[] { fraPrintOptions, fraIsolateSelection, cmdPrint, cmdCancel });
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmPrintRecords";
            Text = "Print";
            ResumeLayout(false);
        }

        #endregion
    }
}
