using System;
using System.Drawing;
using System.Windows.Forms;

namespace BacLink
{

	[Microsoft.VisualBasic.CompilerServices.DesignerGenerated]
	public partial class SelectDatesForm
	{

		internal RadioButton AllResultsRadioButton;
		internal RadioButton DateRangeRadioButton;
		internal Panel DateRangePanel;
		internal DateTimePicker EndDatePicker;
		internal DateTimePicker StartDatePicker;
		internal Label EndDateLabel;
		internal Label StartDateLabel;
		internal Button OkButton;
		internal Button Cancel_Button;

		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.AllResultsRadioButton = new RadioButton();
			this.DateRangeRadioButton = new RadioButton();
			this.DateRangeRadioButton.CheckedChanged += new EventHandler(this.DateRangeRadioButton_CheckedChanged);
			this.DateRangePanel = new Panel();
			this.EndDatePicker = new DateTimePicker();
			this.StartDatePicker = new DateTimePicker();
			this.EndDateLabel = new Label();
			this.StartDateLabel = new Label();
			this.OkButton = new Button();
			this.OkButton.Click += new EventHandler(this.OkButton_Click);
			this.Cancel_Button = new Button();
			this.DateRangePanel.SuspendLayout();
			this.SuspendLayout();
			//
			// AllResultsRadioButton
			//
			this.AllResultsRadioButton.AutoSize = true;
			this.AllResultsRadioButton.Checked = true;
			this.AllResultsRadioButton.Location = new Point(12, 12);
			this.AllResultsRadioButton.Name = "AllResultsRadioButton";
			this.AllResultsRadioButton.Size = new Size(69, 17);
			this.AllResultsRadioButton.TabIndex = 0;
			this.AllResultsRadioButton.TabStop = true;
			this.AllResultsRadioButton.Text = "All results";
			this.AllResultsRadioButton.UseVisualStyleBackColor = true;
			//
			// DateRangeRadioButton
			//
			this.DateRangeRadioButton.AutoSize = true;
			this.DateRangeRadioButton.Location = new Point(12, 35);
			this.DateRangeRadioButton.Name = "DateRangeRadioButton";
			this.DateRangeRadioButton.Size = new Size(78, 17);
			this.DateRangeRadioButton.TabIndex = 1;
			this.DateRangeRadioButton.TabStop = true;
			this.DateRangeRadioButton.Text = "Date range";
			this.DateRangeRadioButton.UseVisualStyleBackColor = true;
			//
			// DateRangePanel
			//
			this.DateRangePanel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.DateRangePanel.BorderStyle = BorderStyle.FixedSingle;
			this.DateRangePanel.Controls.Add(this.EndDatePicker);
			this.DateRangePanel.Controls.Add(this.StartDatePicker);
			this.DateRangePanel.Controls.Add(this.EndDateLabel);
			this.DateRangePanel.Controls.Add(this.StartDateLabel);
			this.DateRangePanel.Enabled = false;
			this.DateRangePanel.Location = new Point(12, 58);
			this.DateRangePanel.Name = "DateRangePanel";
			this.DateRangePanel.Size = new Size(267, 58);
			this.DateRangePanel.TabIndex = 2;
			//
			// EndDatePicker
			//
			this.EndDatePicker.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.EndDatePicker.CustomFormat = "dd-MMM-yyyy";
			this.EndDatePicker.Format = DateTimePickerFormat.Custom;
			this.EndDatePicker.Location = new Point(137, 30);
			this.EndDatePicker.Name = "EndDatePicker";
			this.EndDatePicker.Size = new Size(125, 20);
			this.EndDatePicker.TabIndex = 3;
			//
			// StartDatePicker
			//
			this.StartDatePicker.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.StartDatePicker.CustomFormat = "dd-MMM-yyyy";
			this.StartDatePicker.Format = DateTimePickerFormat.Custom;
			this.StartDatePicker.Location = new Point(137, 4);
			this.StartDatePicker.Name = "StartDatePicker";
			this.StartDatePicker.Size = new Size(125, 20);
			this.StartDatePicker.TabIndex = 2;
			this.StartDatePicker.Value = new DateTime(2020, 1, 14, 0, 0, 0, 0);
			//
			// EndDateLabel
			//
			this.EndDateLabel.AutoSize = true;
			this.EndDateLabel.Location = new Point(3, 36);
			this.EndDateLabel.Name = "EndDateLabel";
			this.EndDateLabel.Size = new Size(50, 13);
			this.EndDateLabel.TabIndex = 1;
			this.EndDateLabel.Text = "End date";
			//
			// StartDateLabel
			//
			this.StartDateLabel.AutoSize = true;
			this.StartDateLabel.Location = new Point(3, 10);
			this.StartDateLabel.Name = "StartDateLabel";
			this.StartDateLabel.Size = new Size(53, 13);
			this.StartDateLabel.TabIndex = 0;
			this.StartDateLabel.Text = "Start date";
			//
			// OkButton
			//
			this.OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.OkButton.Location = new Point(39, 127);
			this.OkButton.Name = "OkButton";
			this.OkButton.Size = new Size(117, 23);
			this.OkButton.TabIndex = 3;
			this.OkButton.Text = "&OK";
			this.OkButton.UseVisualStyleBackColor = true;
			//
			// Cancel_Button
			//
			this.Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.Cancel_Button.DialogResult = DialogResult.Cancel;
			this.Cancel_Button.Location = new Point(162, 127);
			this.Cancel_Button.Name = "Cancel_Button";
			this.Cancel_Button.Size = new Size(117, 23);
			this.Cancel_Button.TabIndex = 4;
			this.Cancel_Button.Text = "&Cancel";
			this.Cancel_Button.UseVisualStyleBackColor = true;
			//
			// SelectDatesForm
			//
			this.CancelButton = this.Cancel_Button;
			this.ClientSize = new Size(291, 162);
			this.Controls.Add(this.Cancel_Button);
			this.Controls.Add(this.OkButton);
			this.Controls.Add(this.DateRangePanel);
			this.Controls.Add(this.DateRangeRadioButton);
			this.Controls.Add(this.AllResultsRadioButton);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new Size(307, 201);
			this.Name = "SelectDatesForm";
			this.Text = "Specimen date";
			this.DateRangePanel.ResumeLayout(false);
			this.DateRangePanel.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

	}

}
