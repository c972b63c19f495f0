/*
 * Dialog that lets a user choose a sort order and an optional start and end date for one column,
 * extending the sort-only filter dialog. Each date belongs to a checkbox that enables its picker.
 * DateTime.MinValue means "no date", both in what the constructor receives and in what
 * RetrieveFormOptions hands back. OK is refused while both dates are set and the start is after
 * the end.
 */
using System;
using System.Windows.Forms;

namespace TorroTec
{
	public class DateSearchDialog : FilterFormBase
	{
		internal virtual CheckBox StartDateCheckbox { get; set; }
		internal virtual DateTimePicker StartDatePicker { get; set; }
		internal virtual DateTimePicker EndDatePicker { get; set; }
		internal virtual CheckBox EndDateCheckbox { get; set; }

		public DateSearchDialog(string columnName, string columnSorting, DateTime startDate, DateTime endDate)
			: base(columnName, columnSorting)
		{
			// The base constructor has already built the sort radios and buttons. Setting Checked
			// below fires the CheckedChanged handler wired in InitializeComponent, which enables
			// the picker.
			this.InitializeComponent();
			if (startDate != DateTime.MinValue)
			{
				this.StartDateCheckbox.Checked = true;
				this.StartDatePicker.Value = startDate;
			}

			if (endDate != DateTime.MinValue)
			{
				this.EndDateCheckbox.Checked = true;
				this.EndDatePicker.Value = endDate;
			}
		}

		/// <summary>
		/// Moves the inherited OK and Cancel buttons down to y=185 and enlarges the client area to
		/// fit the two date rows.
		/// </summary>
		private void InitializeComponent()
		{
			this.StartDateCheckbox = new CheckBox();
			this.StartDateCheckbox.CheckedChanged += StartDateCheckbox_CheckedChanged;
			this.StartDatePicker = new DateTimePicker();
			this.EndDatePicker = new DateTimePicker();
			this.EndDateCheckbox = new CheckBox();
			this.EndDateCheckbox.CheckedChanged += EndDateCheckbox_CheckedChanged;
			this.SuspendLayout();
			// 
			// DescendingRadioButton
			// 
			this.DescendingRadioButton.RightToLeft = RightToLeft.No;

			// 
			// AscendingRadioButton
			// 
			this.AscendingRadioButton.RightToLeft = RightToLeft.No;

			// 
			// NotSortedRadioButton
			// 
			this.NotSortedRadioButton.RightToLeft = RightToLeft.No;

			// 
			// Cancel_Button
			// 
			this.Cancel_Button.Location = new System.Drawing.Point(141, 185);
			this.Cancel_Button.RightToLeft = RightToLeft.No;
			// 
			// OkButton
			// 
			this.OkButton.Location = new System.Drawing.Point(9, 185);
			this.OkButton.RightToLeft = RightToLeft.No;

			// 
			// StartDateCheckbox
			// 
			this.StartDateCheckbox.AutoSize = true;
			this.StartDateCheckbox.Location = new System.Drawing.Point(12, 81);
			this.StartDateCheckbox.Name = "StartDateCheckbox";
			this.StartDateCheckbox.Size = new System.Drawing.Size(72, 17);
			this.StartDateCheckbox.TabIndex = 100;
			this.StartDateCheckbox.Text = "Start date";
			this.StartDateCheckbox.UseVisualStyleBackColor = true;
			// 
			// StartDatePicker
			// 
			this.StartDatePicker.Enabled = false;
			this.StartDatePicker.Format = DateTimePickerFormat.Short;
			this.StartDatePicker.Location = new System.Drawing.Point(37, 104);
			this.StartDatePicker.Name = "StartDatePicker";
			this.StartDatePicker.Size = new System.Drawing.Size(98, 20);
			this.StartDatePicker.TabIndex = 101;
			// 
			// EndDatePicker
			// 
			this.EndDatePicker.Enabled = false;
			this.EndDatePicker.Format = DateTimePickerFormat.Short;
			this.EndDatePicker.Location = new System.Drawing.Point(37, 153);
			this.EndDatePicker.Name = "EndDatePicker";
			this.EndDatePicker.Size = new System.Drawing.Size(98, 20);
			this.EndDatePicker.TabIndex = 103;
			// 
			// EndDateCheckbox
			// 
			this.EndDateCheckbox.AutoSize = true;
			this.EndDateCheckbox.Location = new System.Drawing.Point(12, 130);
			this.EndDateCheckbox.Name = "EndDateCheckbox";
			this.EndDateCheckbox.Size = new System.Drawing.Size(69, 17);
			this.EndDateCheckbox.TabIndex = 102;
			this.EndDateCheckbox.Text = "End date";
			this.EndDateCheckbox.UseVisualStyleBackColor = true;

			//
			// DateSearchDialog
			//
			this.ClientSize = new System.Drawing.Size(284, 220);
			this.Controls.Add(this.EndDatePicker);
			this.Controls.Add(this.EndDateCheckbox);
			this.Controls.Add(this.StartDatePicker);
			this.Controls.Add(this.StartDateCheckbox);
			this.Name = "DateSearchDialog";
			this.Controls.SetChildIndex(this.NotSortedRadioButton, 0);
			this.Controls.SetChildIndex(this.AscendingRadioButton, 0);
			this.Controls.SetChildIndex(this.DescendingRadioButton, 0);
			this.Controls.SetChildIndex(this.OkButton, 0);
			this.Controls.SetChildIndex(this.Cancel_Button, 0);
			this.Controls.SetChildIndex(this.StartDateCheckbox, 0);
			this.Controls.SetChildIndex(this.StartDatePicker, 0);
			this.Controls.SetChildIndex(this.EndDateCheckbox, 0);
			this.Controls.SetChildIndex(this.EndDatePicker, 0);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		public void RetrieveFormOptions(ref string sortOption, ref DateTime startDate, ref DateTime endDate)
		{
			sortOption = base.RetrieveFormOptions();
			if (this.StartDateCheckbox.Checked)
			{
				startDate = this.StartDatePicker.Value;
			}
			else
			{
				startDate = DateTime.MinValue;
			}

			if (this.EndDateCheckbox.Checked)
			{
				endDate = this.EndDatePicker.Value;
			}
			else
			{
				endDate = DateTime.MinValue;
			}
		}

		protected override void OkButton_Click(object sender, EventArgs e)
		{
			// The dates are rejected only when both are set and the start is later. Equal dates
			// pass, and with one box unchecked any value passes.
			if (this.StartDateCheckbox.Checked && this.EndDateCheckbox.Checked && this.StartDatePicker.Value > this.EndDatePicker.Value)
			{
				MessageBox.Show(TorroTec_Resources.Resources.InvalidEntry);
				return;
			}

			this.DialogResult = DialogResult.OK;
			this.Close();
		}

		private void StartDateCheckbox_CheckedChanged(object sender, EventArgs e)
		{
			CheckBox checkBox = (CheckBox)sender;
			this.StartDatePicker.Enabled = checkBox.Checked;
		}

		private void EndDateCheckbox_CheckedChanged(object sender, EventArgs e)
		{
			CheckBox checkBox = (CheckBox)sender;
			this.EndDatePicker.Enabled = checkBox.Checked;
		}
	}
}
