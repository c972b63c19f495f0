namespace CALNEVIO
{
    partial class DateRangeSelection
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            AllResultsRadioButton = new System.Windows.Forms.RadioButton();
            AllResultsRadioButton.CheckedChanged += new System.EventHandler(ModeCheckboxes_CheckedChanged);
            DateRangeRadioButton = new System.Windows.Forms.RadioButton();
            DateRangeRadioButton.CheckedChanged += new System.EventHandler(ModeCheckboxes_CheckedChanged);
            RangeStartDatePicker = new System.Windows.Forms.DateTimePicker();
            RangeEndDatePicker = new System.Windows.Forms.DateTimePicker();
            StartDateCheckbox = new System.Windows.Forms.CheckBox();
            StartDateCheckbox.CheckedChanged += new System.EventHandler(StartDateCheckbox_CheckedChanged);
            DateRangePanel = new System.Windows.Forms.Panel();
            EndDateCheckbox = new System.Windows.Forms.CheckBox();
            EndDateCheckbox.CheckedChanged += new System.EventHandler(EndDateCheckbox_CheckedChanged);
            RecentDatesRadioButton = new System.Windows.Forms.RadioButton();
            RecentDatesRadioButton.CheckedChanged += new System.EventHandler(ModeCheckboxes_CheckedChanged);
            RecentDatesPanel = new System.Windows.Forms.Panel();
            CalculatedEndDateLabel = new System.Windows.Forms.Label();
            EndDateLabel = new System.Windows.Forms.Label();
            CalculatedStartDateLabel = new System.Windows.Forms.Label();
            StartDateLabel = new System.Windows.Forms.Label();
            NumberOfDaysBeforeTodayLabel = new System.Windows.Forms.Label();
            DaysPriorUpDown = new System.Windows.Forms.NumericUpDown();
            DaysPriorUpDown.ValueChanged += new System.EventHandler(NumberOfDaysChanged);
            SelectDateFieldPanel = new System.Windows.Forms.Panel();
            ApplyTheDateFilterTo = new System.Windows.Forms.Label();
            DateOfDataEntryRadioButton = new System.Windows.Forms.RadioButton();
            SpecimenDateRadioButton = new System.Windows.Forms.RadioButton();
            OK_Button = new System.Windows.Forms.Button();
            OK_Button.Click += new System.EventHandler(OK_Button_Click);
            Cancel_Button = new System.Windows.Forms.Button();
            DateRangePanel.SuspendLayout();
            RecentDatesPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)DaysPriorUpDown).BeginInit();
            SelectDateFieldPanel.SuspendLayout();
            SuspendLayout();
            // 
            // AllResultsRadioButton
            // 
            AllResultsRadioButton.AutoSize = true;
            AllResultsRadioButton.Checked = true;
            AllResultsRadioButton.Location = new System.Drawing.Point(12, 12);
            AllResultsRadioButton.Name = "AllResultsRadioButton";
            AllResultsRadioButton.Size = new System.Drawing.Size(69, 17);
            AllResultsRadioButton.TabIndex = 0;
            AllResultsRadioButton.TabStop = true;
            AllResultsRadioButton.Text = "All results";
            AllResultsRadioButton.UseVisualStyleBackColor = true;
            // 
            // DateRangeRadioButton
            // 
            DateRangeRadioButton.AutoSize = true;
            DateRangeRadioButton.Location = new System.Drawing.Point(12, 35);
            DateRangeRadioButton.Name = "DateRangeRadioButton";
            DateRangeRadioButton.Size = new System.Drawing.Size(78, 17);
            DateRangeRadioButton.TabIndex = 1;
            DateRangeRadioButton.Text = "Date range";
            DateRangeRadioButton.UseVisualStyleBackColor = true;
            // 
            // RangeStartDatePicker
            // 
            RangeStartDatePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            RangeStartDatePicker.Location = new System.Drawing.Point(3, 26);
            RangeStartDatePicker.Name = "RangeStartDatePicker";
            RangeStartDatePicker.Size = new System.Drawing.Size(100, 20);
            RangeStartDatePicker.TabIndex = 1;
            // 
            // RangeEndDatePicker
            // 
            RangeEndDatePicker.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            RangeEndDatePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            RangeEndDatePicker.Location = new System.Drawing.Point(274, 26);
            RangeEndDatePicker.Name = "RangeEndDatePicker";
            RangeEndDatePicker.Size = new System.Drawing.Size(100, 20);
            RangeEndDatePicker.TabIndex = 3;
            // 
            // StartDateCheckbox
            // 
            StartDateCheckbox.AutoSize = true;
            StartDateCheckbox.Checked = true;
            StartDateCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            StartDateCheckbox.Location = new System.Drawing.Point(3, 3);
            StartDateCheckbox.Name = "StartDateCheckbox";
            StartDateCheckbox.Size = new System.Drawing.Size(72, 17);
            StartDateCheckbox.TabIndex = 0;
            StartDateCheckbox.Text = "Start date";
            StartDateCheckbox.UseVisualStyleBackColor = true;
            // 
            // DateRangePanel
            // 
            DateRangePanel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            DateRangePanel.Controls.Add(EndDateCheckbox);
            DateRangePanel.Controls.Add(StartDateCheckbox);
            DateRangePanel.Controls.Add(RangeEndDatePicker);
            DateRangePanel.Controls.Add(RangeStartDatePicker);
            DateRangePanel.Enabled = false;
            DateRangePanel.Location = new System.Drawing.Point(31, 58);
            DateRangePanel.Name = "DateRangePanel";
            DateRangePanel.Size = new System.Drawing.Size(377, 51);
            DateRangePanel.TabIndex = 2;
            // 
            // EndDateCheckbox
            // 
            EndDateCheckbox.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            EndDateCheckbox.AutoSize = true;
            EndDateCheckbox.Checked = true;
            EndDateCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            EndDateCheckbox.Location = new System.Drawing.Point(277, 3);
            EndDateCheckbox.Name = "EndDateCheckbox";
            EndDateCheckbox.Size = new System.Drawing.Size(69, 17);
            EndDateCheckbox.TabIndex = 2;
            EndDateCheckbox.Text = "End date";
            EndDateCheckbox.UseVisualStyleBackColor = true;
            // 
            // RecentDatesRadioButton
            // 
            RecentDatesRadioButton.AutoSize = true;
            RecentDatesRadioButton.Location = new System.Drawing.Point(12, 129);
            RecentDatesRadioButton.Name = "RecentDatesRadioButton";
            RecentDatesRadioButton.Size = new System.Drawing.Size(89, 17);
            RecentDatesRadioButton.TabIndex = 3;
            RecentDatesRadioButton.Text = "Recent dates";
            RecentDatesRadioButton.UseVisualStyleBackColor = true;
            // 
            // RecentDatesPanel
            // 
            RecentDatesPanel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            RecentDatesPanel.Controls.Add(CalculatedEndDateLabel);
            RecentDatesPanel.Controls.Add(EndDateLabel);
            RecentDatesPanel.Controls.Add(CalculatedStartDateLabel);
            RecentDatesPanel.Controls.Add(StartDateLabel);
            RecentDatesPanel.Controls.Add(NumberOfDaysBeforeTodayLabel);
            RecentDatesPanel.Controls.Add(DaysPriorUpDown);
            RecentDatesPanel.Enabled = false;
            RecentDatesPanel.Location = new System.Drawing.Point(31, 152);
            RecentDatesPanel.Name = "RecentDatesPanel";
            RecentDatesPanel.Size = new System.Drawing.Size(377, 69);
            RecentDatesPanel.TabIndex = 4;
            // 
            // CalculatedEndDateLabel
            // 
            CalculatedEndDateLabel.AutoSize = true;
            CalculatedEndDateLabel.Location = new System.Drawing.Point(65, 48);
            CalculatedEndDateLabel.Name = "CalculatedEndDateLabel";
            CalculatedEndDateLabel.Size = new System.Drawing.Size(53, 13);
            CalculatedEndDateLabel.TabIndex = 5;
            CalculatedEndDateLabel.Text = "2000/1/1";
            // 
            // EndDateLabel
            // 
            EndDateLabel.AutoSize = true;
            EndDateLabel.Location = new System.Drawing.Point(6, 48);
            EndDateLabel.Name = "EndDateLabel";
            EndDateLabel.Size = new System.Drawing.Size(50, 13);
            EndDateLabel.TabIndex = 4;
            EndDateLabel.Text = "End date";
            EndDateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // CalculatedStartDateLabel
            // 
            CalculatedStartDateLabel.AutoSize = true;
            CalculatedStartDateLabel.Location = new System.Drawing.Point(65, 28);
            CalculatedStartDateLabel.Name = "CalculatedStartDateLabel";
            CalculatedStartDateLabel.Size = new System.Drawing.Size(53, 13);
            CalculatedStartDateLabel.TabIndex = 3;
            CalculatedStartDateLabel.Text = "2000/1/1";
            // 
            // StartDateLabel
            // 
            StartDateLabel.AutoSize = true;
            StartDateLabel.Location = new System.Drawing.Point(6, 28);
            StartDateLabel.Name = "StartDateLabel";
            StartDateLabel.Size = new System.Drawing.Size(53, 13);
            StartDateLabel.TabIndex = 2;
            StartDateLabel.Text = "Start date";
            StartDateLabel.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // NumberOfDaysBeforeTodayLabel
            // 
            NumberOfDaysBeforeTodayLabel.AutoSize = true;
            NumberOfDaysBeforeTodayLabel.Location = new System.Drawing.Point(3, 5);
            NumberOfDaysBeforeTodayLabel.Name = "NumberOfDaysBeforeTodayLabel";
            NumberOfDaysBeforeTodayLabel.Size = new System.Drawing.Size(143, 13);
            NumberOfDaysBeforeTodayLabel.TabIndex = 1;
            NumberOfDaysBeforeTodayLabel.Text = "Number of days before today";
            // 
            // DaysPriorUpDown
            // 
            DaysPriorUpDown.Location = new System.Drawing.Point(274, 3);
            DaysPriorUpDown.Maximum = new decimal(new int[] { 10000, 0, 0, 0 });
            DaysPriorUpDown.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            DaysPriorUpDown.Name = "DaysPriorUpDown";
            DaysPriorUpDown.Size = new System.Drawing.Size(55, 20);
            DaysPriorUpDown.TabIndex = 0;
            DaysPriorUpDown.Value = new decimal(new int[] { 7, 0, 0, 0 });
            // 
            // SelectDateFieldPanel
            // 
            SelectDateFieldPanel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            SelectDateFieldPanel.Controls.Add(ApplyTheDateFilterTo);
            SelectDateFieldPanel.Controls.Add(DateOfDataEntryRadioButton);
            SelectDateFieldPanel.Controls.Add(SpecimenDateRadioButton);
            SelectDateFieldPanel.Enabled = false;
            SelectDateFieldPanel.Location = new System.Drawing.Point(12, 239);
            SelectDateFieldPanel.Name = "SelectDateFieldPanel";
            SelectDateFieldPanel.Size = new System.Drawing.Size(396, 44);
            SelectDateFieldPanel.TabIndex = 5;
            // 
            // ApplyTheDateFilterTo
            // 
            ApplyTheDateFilterTo.AutoSize = true;
            ApplyTheDateFilterTo.Location = new System.Drawing.Point(3, 6);
            ApplyTheDateFilterTo.Name = "ApplyTheDateFilterTo";
            ApplyTheDateFilterTo.Size = new System.Drawing.Size(112, 13);
            ApplyTheDateFilterTo.TabIndex = 2;
            ApplyTheDateFilterTo.Text = "Apply the date filter to:";
            // 
            // DateOfDataEntryRadioButton
            // 
            DateOfDataEntryRadioButton.AutoSize = true;
            DateOfDataEntryRadioButton.Location = new System.Drawing.Point(229, 22);
            DateOfDataEntryRadioButton.Name = "DateOfDataEntryRadioButton";
            DateOfDataEntryRadioButton.Size = new System.Drawing.Size(110, 17);
            DateOfDataEntryRadioButton.TabIndex = 1;
            DateOfDataEntryRadioButton.Text = "Date of data entry";
            DateOfDataEntryRadioButton.UseVisualStyleBackColor = true;
            // 
            // SpecimenDateRadioButton
            // 
            SpecimenDateRadioButton.AutoSize = true;
            SpecimenDateRadioButton.Checked = true;
            SpecimenDateRadioButton.Location = new System.Drawing.Point(28, 22);
            SpecimenDateRadioButton.Name = "SpecimenDateRadioButton";
            SpecimenDateRadioButton.Size = new System.Drawing.Size(96, 17);
            SpecimenDateRadioButton.TabIndex = 0;
            SpecimenDateRadioButton.TabStop = true;
            SpecimenDateRadioButton.Text = "Specimen date";
            SpecimenDateRadioButton.UseVisualStyleBackColor = true;
            // 
            // OK_Button
            // 
            OK_Button.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            OK_Button.Location = new System.Drawing.Point(202, 290);
            OK_Button.Name = "OK_Button";
            OK_Button.Size = new System.Drawing.Size(100, 23);
            OK_Button.TabIndex = 6;
            OK_Button.Text = "&OK";
            OK_Button.UseVisualStyleBackColor = true;
            // 
            // Cancel_Button
            // 
            Cancel_Button.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            Cancel_Button.Location = new System.Drawing.Point(308, 290);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.Size = new System.Drawing.Size(100, 23);
            Cancel_Button.TabIndex = 7;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            // 
            // DateRangeSelection
            // 
            CancelButton = Cancel_Button;
            ClientSize = new System.Drawing.Size(420, 325);
            Controls.Add(Cancel_Button);
            Controls.Add(OK_Button);
            Controls.Add(SelectDateFieldPanel);
            Controls.Add(RecentDatesPanel);
            Controls.Add(RecentDatesRadioButton);
            Controls.Add(DateRangePanel);
            Controls.Add(DateRangeRadioButton);
            Controls.Add(AllResultsRadioButton);
            Name = "DateRangeSelection";
            Text = "Dates";
            DateRangePanel.ResumeLayout(false);
            DateRangePanel.PerformLayout();
            RecentDatesPanel.ResumeLayout(false);
            RecentDatesPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)DaysPriorUpDown).EndInit();
            SelectDateFieldPanel.ResumeLayout(false);
            SelectDateFieldPanel.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion

        internal System.Windows.Forms.RadioButton AllResultsRadioButton;
        internal System.Windows.Forms.RadioButton DateRangeRadioButton;
        internal System.Windows.Forms.DateTimePicker RangeStartDatePicker;
        internal System.Windows.Forms.DateTimePicker RangeEndDatePicker;
        internal System.Windows.Forms.CheckBox StartDateCheckbox;
        internal System.Windows.Forms.Panel DateRangePanel;
        internal System.Windows.Forms.CheckBox EndDateCheckbox;
        internal System.Windows.Forms.RadioButton RecentDatesRadioButton;
        internal System.Windows.Forms.Panel RecentDatesPanel;
        internal System.Windows.Forms.NumericUpDown DaysPriorUpDown;
        internal System.Windows.Forms.Label NumberOfDaysBeforeTodayLabel;
        internal System.Windows.Forms.Label CalculatedStartDateLabel;
        internal System.Windows.Forms.Label StartDateLabel;
        internal System.Windows.Forms.Label CalculatedEndDateLabel;
        internal System.Windows.Forms.Label EndDateLabel;
        internal System.Windows.Forms.Panel SelectDateFieldPanel;
        internal System.Windows.Forms.RadioButton DateOfDataEntryRadioButton;
        internal System.Windows.Forms.RadioButton SpecimenDateRadioButton;
        internal System.Windows.Forms.Label ApplyTheDateFilterTo;
        internal System.Windows.Forms.Button OK_Button;
        internal System.Windows.Forms.Button Cancel_Button;
    }
}
