/*
 * Lets the user pick a date filter for results: all results, an explicit range with optional start
 * and end bounds, or a number of days before today, plus which date field the filter applies to.
 * The constructor copies a Selections object into the controls, the change handlers enable the
 * panel for the chosen mode and keep the displayed dates current, and OK checks the range before
 * closing the dialog. Nothing is stored apart from the controls, so the caller reads the outcome
 * with RetrieveFormOptions after the dialog closes.
 */
using System;
using System.Windows.Forms;

using CALNEVIO.Properties;

namespace CALNEVIO
{
    public partial class DateRangeSelection : TorroTec.FormTemplate
    {
        public DateRangeSelection(Selections initialSelections)
        {
            InitializeComponent();
            // Widens a two-digit year in the saved format so the pickers show four digits, e.g.
            // "dd/MM/yy" becomes "dd/MM/yyyy".
            RangeStartDatePicker.CustomFormat = Settings.Default.DefaultDateFormat.Replace("yy", "yyyy");
            RangeEndDatePicker.CustomFormat = Settings.Default.DefaultDateFormat.Replace("yy", "yyyy");

            // Default start of thirty days ago; only the DateRange case below replaces it with a
            // saved value.
            RangeStartDatePicker.Value = DateTime.Now.Date.AddDays(-30);

            switch (initialSelections.SelectedOption)
            {
                case Selections.FilterOption.AllResults:
                    {
                        AllResultsRadioButton.Checked = true;
                        break;
                    }

                case Selections.FilterOption.DateRange:
                    {
                        DateRangeRadioButton.Checked = true;
                        StartDateCheckbox.Checked = initialSelections.UseStartDate;
                        // DateTimePicker.Value throws if the date lies outside the picker's
                        // MinDate..MaxDate, so saved dates must fall in that range.
                        RangeStartDatePicker.Value = initialSelections.StartDate;
                        EndDateCheckbox.Checked = initialSelections.UseEndDate;
                        RangeEndDatePicker.Value = initialSelections.EndDate;
                        break;
                    }

                case Selections.FilterOption.RecentDates:
                    {
                        RecentDatesRadioButton.Checked = true;
                        // NumericUpDown.Value throws outside Minimum..Maximum, which the designer
                        // sets to 1..10000.
                        DaysPriorUpDown.Value = initialSelections.NumberOfPriorDays;
                        break;
                    }
            }

            switch (initialSelections.SelectedDateField)
            {
                case Selections.DateFieldOption.SpecimenDate:
                    {
                        SpecimenDateRadioButton.Checked = true;
                        break;
                    }

                case Selections.DateFieldOption.DateOfDataEntry:
                    {
                        DateOfDataEntryRadioButton.Checked = true;
                        break;
                    }
            }
        }

        /// <summary>
        /// Swaps the designer's fixed English captions for localized resource strings; the two
        /// calculated date labels are left alone because NumberOfDaysChanged fills them.
        /// </summary>
        protected override void ApplyTranslations()
        {
            this.Text = TorroTec.TorroTec_Resources.Resources.Dates;
            AllResultsRadioButton.Text = TorroTec.TorroTec_Resources.Resources.AllResults;
            DateRangeRadioButton.Text = TorroTec.TorroTec_Resources.Resources.DateRange;
            StartDateCheckbox.Text = TorroTec.TorroTec_Resources.Resources.StartDate;
            EndDateCheckbox.Text = TorroTec.TorroTec_Resources.Resources.EndDate;
            RecentDatesRadioButton.Text = TorroTec.TorroTec_Resources.Resources.RecentDates;
            NumberOfDaysBeforeTodayLabel.Text = TorroTec.TorroTec_Resources.Resources.NumberOfDaysBeforeToday;
            StartDateLabel.Text = TorroTec.TorroTec_Resources.Resources.StartDate;
            EndDateLabel.Text = TorroTec.TorroTec_Resources.Resources.EndDate;
            ApplyTheDateFilterTo.Text = TorroTec.TorroTec_Resources.Resources.ApplyTheDateFilterTo;
            SpecimenDateRadioButton.Text = TorroTec.TorroTec_Resources.Resources.SpecimenDate;
            DateOfDataEntryRadioButton.Text = TorroTec.TorroTec_Resources.Resources.DateOfDataEntry;
            OK_Button.Text = TorroTec.TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
        }

        private void OK_Button_Click(object sender, EventArgs e)
        {
            // Check for errors
            if (DateRangeRadioButton.Checked & !(StartDateCheckbox.Checked | EndDateCheckbox.Checked))
            {
                MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustSelectAtLeastOneDate, TorroTec.TorroTec_Resources.Resources.InvalidEntry, MessageBoxButtons.OK);
            }
            else if ((DateRangeRadioButton.Checked & StartDateCheckbox.Checked & EndDateCheckbox.Checked) && (RangeStartDatePicker.Value.Date > RangeEndDatePicker.Value.Date))
            {
                MessageBox.Show(TorroTec.TorroTec_Resources.Resources.TheEndDateCannotPrecedeTheStartDate, TorroTec.TorroTec_Resources.Resources.InvalidEntry, MessageBoxButtons.OK);
            }
            else
            {
                // Setting DialogResult is what tells the caller that the selections are accepted.
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }

        private void ModeCheckboxes_CheckedChanged(object sender, EventArgs e)
        {
            // Shared by all three mode radio buttons, so it fires both for the button being
            // cleared and the one being set; only the newly checked button acts.
            var selection = (RadioButton)sender;
            if (selection.Checked)
            {
                // The buttons are matched by their Name strings, so renaming a control without
                // updating its Name breaks the match.
                switch (selection.Name ?? "")
                {
                    case var @case when @case == (AllResultsRadioButton.Name ?? ""):
                        {
                            DateRangePanel.Enabled = false;
                            RecentDatesPanel.Enabled = false;
                            // The date field choice only matters when dates are filtered, so it is
                            // disabled for all results.
                            SelectDateFieldPanel.Enabled = false;
                            break;
                        }

                    case var case1 when case1 == (DateRangeRadioButton.Name ?? ""):
                        {
                            DateRangePanel.Enabled = true;
                            RecentDatesPanel.Enabled = false;
                            SelectDateFieldPanel.Enabled = true;
                            break;
                        }

                    case var case2 when case2 == (RecentDatesRadioButton.Name ?? ""):
                        {
                            DateRangePanel.Enabled = false;
                            RecentDatesPanel.Enabled = true;
                            SelectDateFieldPanel.Enabled = true;
                            break;
                        }
                }
            }
        }

        private void StartDateCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            // An unchecked bound greys out its picker, but the picker keeps its value and
            // RetrieveFormOptions still returns it.
            RangeStartDatePicker.Enabled = ((CheckBox)sender).Checked;
        }

        private void EndDateCheckbox_CheckedChanged(object sender, EventArgs e)
        {
            RangeEndDatePicker.Enabled = ((CheckBox)sender).Checked;
        }

        private void NumberOfDaysChanged(object s, EventArgs e)
        {
            var daysPriorControl = (NumericUpDown)s;
            // The start is today minus the chosen count at midnight, so 7 shows the date one week
            // before today. These labels use a fixed d-MMM-yyyy format rather than the settings
            // format.
            CalculatedStartDateLabel.Text = DateTime.Now.Date.AddDays((double)-daysPriorControl.Value).ToString("d-MMM-yyyy");
            CalculatedEndDateLabel.Text = DateTime.Now.Date.ToString("d-MMM-yyyy");
        }

        /// <summary>
        /// Builds a new Selections from the current control state; fields not used by the chosen
        /// mode keep their defaults, e.g. AllResults leaves both dates at DateTime's default.
        /// </summary>
        public Selections RetrieveFormOptions()
        {
            var selections = new Selections();

            if (AllResultsRadioButton.Checked)
            {
                selections.SelectedOption = Selections.FilterOption.AllResults;
            }
            else if (DateRangeRadioButton.Checked)
            {
                selections.SelectedOption = Selections.FilterOption.DateRange;
                selections.UseStartDate = StartDateCheckbox.Checked;
                // Both dates are stored even when their Use flag is false, so consumers must check
                // UseStartDate and UseEndDate.
                selections.StartDate = RangeStartDatePicker.Value.Date;
                selections.UseEndDate = EndDateCheckbox.Checked;
                selections.EndDate = RangeEndDatePicker.Value.Date;
            }
            else if (RecentDatesRadioButton.Checked)
            {
                selections.SelectedOption = Selections.FilterOption.RecentDates;
                // The up-down control allows no decimal places, so the conversion to int does not
                // round anything away.
                selections.NumberOfPriorDays = Convert.ToInt32(DaysPriorUpDown.Value);
                // Start and end are worked out here so consumers can treat recent dates like a
                // closed range ending today at midnight.
                selections.StartDate = DateTime.Now.Date.AddDays(-selections.NumberOfPriorDays);
                selections.EndDate = DateTime.Now.Date;
            }

            // The date field is recorded in every mode, including AllResults where it is disabled
            // on screen.
            if (SpecimenDateRadioButton.Checked)
            {
                selections.SelectedDateField = Selections.DateFieldOption.SpecimenDate;
            }
            else if (DateOfDataEntryRadioButton.Checked)
            {
                selections.SelectedDateField = Selections.DateFieldOption.DateOfDataEntry;
            }

            return selections;
        }

        /// <summary>
        /// Carries choices into the constructor and out of RetrieveFormOptions; which fields matter
        /// depends on SelectedOption.
        /// </summary>
        public class Selections
        {
            public enum FilterOption
            {
                AllResults,
                DateRange,
                RecentDates
            }

            public enum DateFieldOption
            {
                SpecimenDate,
                DateOfDataEntry
            }

            public FilterOption SelectedOption { get; set; }

            public DateFieldOption SelectedDateField { get; set; }

            public bool UseStartDate { get; set; }

            public DateTime StartDate { get; set; }

            public bool UseEndDate { get; set; }

            public DateTime EndDate { get; set; }

            /// <summary>
            /// Used only for RecentDates, where the dialog keeps it between 1 and 10000.
            /// </summary>
            public int NumberOfPriorDays { get; set; }
        }
    }
}
