/*
 * Dialog that chooses between all results and a start/end date range. The constructor seeds the
 * radio buttons and pickers from the caller's values. After the dialog closes with OK, the caller
 * reads the choice back through RetrieveSettings, which also builds a display string.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec.TorroTec_Resources;

namespace BacLink
{

	public partial class SelectDatesForm : TorroTec.FormTemplate
	{

		public SelectDatesForm(bool useDateCriteria, DateTime startDate, DateTime endDate)
		{

			InitializeComponent();
			if (useDateCriteria)
			{
				this.DateRangeRadioButton.Checked = true;
			}
			else
			{
				this.AllResultsRadioButton.Checked = true;
			}

			// The upper limit is 31 December of next year, so a date in 2024 gives 2025-12-31. A
			// start date outside the range falls back to 1 January of the current year.
			this.StartDatePicker.MaxDate = new DateTime(DateTime.Today.Year + 1, 12, 31);
			if (startDate >= this.StartDatePicker.MinDate & startDate <= this.StartDatePicker.MaxDate)
			{
				this.StartDatePicker.Value = startDate;
			}
			else
			{
				this.StartDatePicker.Value = new DateTime(DateTime.Today.Year, 1, 1);
			}

			this.EndDatePicker.MaxDate = new DateTime(DateTime.Today.Year + 1, 12, 31);
			// An out-of-range end date is ignored, and the picker keeps its current value.
			if (endDate >= this.EndDatePicker.MinDate & endDate <= this.EndDatePicker.MaxDate)
			{
				this.EndDatePicker.Value = endDate;
			}

		}

		protected override void ApplyTranslations()
		{
			this.Text = Resources.SpecimenDate;
			this.DateRangeRadioButton.Text = Resources.DateRange;
			this.AllResultsRadioButton.Text = Resources.AllResults;
			this.EndDateLabel.Text = Resources.EndDate;
			this.StartDateLabel.Text = Resources.StartDate;
			this.Cancel_Button.Text = Resources.Cancel1;
			this.OkButton.Text = Resources.OK1;
		}

		/// <summary>
		/// Start and end dates keep the caller's values when the range option is off.
		/// </summary>
		public void RetrieveSettings(ref bool useDateCriteria, ref DateTime startDate, ref DateTime endDate, ref string dateRangeDisplayString)
		{
			useDateCriteria = this.DateRangeRadioButton.Checked;
			if (useDateCriteria)
			{
				startDate = this.StartDatePicker.Value;
				endDate = this.EndDatePicker.Value;
			}

			if (useDateCriteria)
			{
				dateRangeDisplayString = string.Empty;

				if (this.StartDatePicker.Checked)
				{
					// A start year of 100 or less, or an end year of 9999, is left out. If only
					// the end is kept, the string is " -- " followed by the end date.
					if (this.StartDatePicker.Value.Year > 100)
					{
						dateRangeDisplayString = this.StartDatePicker.Value.ToString(TorroTec.DateFormatStrings.g_DefaultDateFormatText);
					}
				}

				dateRangeDisplayString = dateRangeDisplayString + " -- ";

				if (this.EndDatePicker.Checked)
				{
					if (this.EndDatePicker.Value.Year != 9999)
					{
						dateRangeDisplayString = dateRangeDisplayString + this.EndDatePicker.Value.ToString(TorroTec.DateFormatStrings.g_DefaultDateFormatText);
					}
				}
			}
			else
			{
				dateRangeDisplayString = Resources.AllIsolates;
			}

		}


		private void OkButton_Click(object sender, EventArgs e)
		{

			// The order check runs only when the range option is selected and both pickers are
			// checked.
			if (this.DateRangeRadioButton.Checked & this.StartDatePicker.Checked & this.EndDatePicker.Checked && this.StartDatePicker.Value > this.EndDatePicker.Value)
			{
				_ = MessageBox.Show(Resources.InvalidDate);
				return;
			}

			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		private void DateRangeRadioButton_CheckedChanged(object sender, EventArgs e)
		{
			var SenderRadioButton = (RadioButton)sender;
			this.DateRangePanel.Enabled = SenderRadioButton.Checked;
		}

	}

}
