namespace CALNEVIO
{
    public partial class AnalysisSelection : TorroTec.FormTemplate
    {

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponentPart2()
        {
            Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Location = new System.Drawing.Point(292, 62);
            Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Minimum = new decimal(new[] { 1, 0, 0, 0 });
            Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Name = "Ris_Min_MinimumPercentageOfIsolatesNumericUpDown";
            Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Size = new System.Drawing.Size(92, 26);
            Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.TabIndex = 2;
            Ris_Min_MinimumPercentageOfIsolatesNumericUpDown.Value = new decimal(new[] { 20, 0, 0, 0 });
            // 
            // Ris_Min_EnableMinimumNumberOfIsolatesCheckbox
            // 
            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.AutoSize = true;
            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.Location = new System.Drawing.Point(9, 29);
            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.Name = "Ris_Min_EnableMinimumNumberOfIsolatesCheckbox";
            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.Size = new System.Drawing.Size(225, 24);
            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.TabIndex = 1;
            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.Text = "Minimum number of isolates";
            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.UseVisualStyleBackColor = true;
            Ris_Min_EnableMinimumNumberOfIsolatesCheckbox.CheckedChanged += new System.EventHandler(Ris_Min_EnableMinimumNumberOfIsolatesCheckbox_CheckedChanged);
            // 
            // Ris_Min_MinimumNumberOfIsolatesNumericUpDown
            // 
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Enabled = false;
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Location = new System.Drawing.Point(292, 28);
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Minimum = new decimal(new[] { 1, 0, 0, 0 });
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Name = "Ris_Min_MinimumNumberOfIsolatesNumericUpDown";
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Size = new System.Drawing.Size(92, 26);
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.TabIndex = 0;
            Ris_Min_MinimumNumberOfIsolatesNumericUpDown.Value = new decimal(new[] { 20, 0, 0, 0 });
            // 
            // Ris_O_HistogramsGroupBox
            // 
            Ris_O_HistogramsGroupBox.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            Ris_O_HistogramsGroupBox.Controls.Add(Ris_O_MIC_PanelsComboBox);
            Ris_O_HistogramsGroupBox.Controls.Add(Ris_O_MIC_PanelsCheckbox);
            Ris_O_HistogramsGroupBox.Controls.Add(Ris_O_DisplayHistogramLegendCheckbox);
            Ris_O_HistogramsGroupBox.Controls.Add(_Ris_O_QualityControlStrainComboBox);
            Ris_O_HistogramsGroupBox.Controls.Add(_Ris_O_BreakpointsRadioButton);
            Ris_O_HistogramsGroupBox.Controls.Add(_Ris_O_QualityControlRadioButton);
            Ris_O_HistogramsGroupBox.Location = new System.Drawing.Point(930, 29);
            Ris_O_HistogramsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_HistogramsGroupBox.Name = "Ris_O_HistogramsGroupBox";
            Ris_O_HistogramsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_HistogramsGroupBox.Size = new System.Drawing.Size(362, 188);
            Ris_O_HistogramsGroupBox.TabIndex = 4;
            Ris_O_HistogramsGroupBox.TabStop = false;
            Ris_O_HistogramsGroupBox.Text = "Histograms";
            // 
            // Ris_O_MIC_PanelsComboBox
            // 
            Ris_O_MIC_PanelsComboBox.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_MIC_PanelsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_O_MIC_PanelsComboBox.Enabled = false;
            Ris_O_MIC_PanelsComboBox.FormattingEnabled = true;
            Ris_O_MIC_PanelsComboBox.Location = new System.Drawing.Point(159, 103);
            Ris_O_MIC_PanelsComboBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_MIC_PanelsComboBox.Name = "Ris_O_MIC_PanelsComboBox";
            Ris_O_MIC_PanelsComboBox.Size = new System.Drawing.Size(188, 28);
            Ris_O_MIC_PanelsComboBox.TabIndex = 9;
            // 
            // Ris_O_MIC_PanelsCheckbox
            // 
            Ris_O_MIC_PanelsCheckbox.AutoSize = true;
            Ris_O_MIC_PanelsCheckbox.Location = new System.Drawing.Point(6, 106);
            Ris_O_MIC_PanelsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_MIC_PanelsCheckbox.Name = "Ris_O_MIC_PanelsCheckbox";
            Ris_O_MIC_PanelsCheckbox.Size = new System.Drawing.Size(108, 24);
            Ris_O_MIC_PanelsCheckbox.TabIndex = 8;
            Ris_O_MIC_PanelsCheckbox.Text = "MIC panels";
            Ris_O_MIC_PanelsCheckbox.UseVisualStyleBackColor = true;
            Ris_O_MIC_PanelsCheckbox.CheckedChanged += new System.EventHandler(Ris_O_MIC_PanelsCheckbox_CheckedChanged);
            // 
            // Ris_O_DisplayHistogramLegendCheckbox
            // 
            Ris_O_DisplayHistogramLegendCheckbox.AutoSize = true;
            Ris_O_DisplayHistogramLegendCheckbox.Location = new System.Drawing.Point(6, 145);
            Ris_O_DisplayHistogramLegendCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_DisplayHistogramLegendCheckbox.Name = "Ris_O_DisplayHistogramLegendCheckbox";
            Ris_O_DisplayHistogramLegendCheckbox.Size = new System.Drawing.Size(247, 24);
            Ris_O_DisplayHistogramLegendCheckbox.TabIndex = 7;
            Ris_O_DisplayHistogramLegendCheckbox.Text = "Display the histogram's legend.";
            Ris_O_DisplayHistogramLegendCheckbox.UseVisualStyleBackColor = true;
            // 
            // _Ris_O_QualityControlStrainComboBox
            // 
            _Ris_O_QualityControlStrainComboBox.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            _Ris_O_QualityControlStrainComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            _Ris_O_QualityControlStrainComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            _Ris_O_QualityControlStrainComboBox.BackColor = System.Drawing.SystemColors.Window;
            _Ris_O_QualityControlStrainComboBox.Cursor = System.Windows.Forms.Cursors.Default;
            _Ris_O_QualityControlStrainComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            _Ris_O_QualityControlStrainComboBox.Enabled = false;
            _Ris_O_QualityControlStrainComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
            _Ris_O_QualityControlStrainComboBox.Location = new System.Drawing.Point(159, 68);
            _Ris_O_QualityControlStrainComboBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            _Ris_O_QualityControlStrainComboBox.Name = "_Ris_O_QualityControlStrainComboBox";
            _Ris_O_QualityControlStrainComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _Ris_O_QualityControlStrainComboBox.Size = new System.Drawing.Size(188, 28);
            _Ris_O_QualityControlStrainComboBox.TabIndex = 6;
            // 
            // _Ris_O_BreakpointsRadioButton
            // 
            _Ris_O_BreakpointsRadioButton.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            _Ris_O_BreakpointsRadioButton.BackColor = System.Drawing.SystemColors.Control;
            _Ris_O_BreakpointsRadioButton.Checked = true;
            _Ris_O_BreakpointsRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
            _Ris_O_BreakpointsRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
            _Ris_O_BreakpointsRadioButton.Location = new System.Drawing.Point(9, 29);
            _Ris_O_BreakpointsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            _Ris_O_BreakpointsRadioButton.Name = "_Ris_O_BreakpointsRadioButton";
            _Ris_O_BreakpointsRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _Ris_O_BreakpointsRadioButton.Size = new System.Drawing.Size(344, 29);
            _Ris_O_BreakpointsRadioButton.TabIndex = 4;
            _Ris_O_BreakpointsRadioButton.TabStop = true;
            _Ris_O_BreakpointsRadioButton.Text = "Breakpoints";
            _Ris_O_BreakpointsRadioButton.UseVisualStyleBackColor = true;
            // 
            // _Ris_O_QualityControlRadioButton
            // 
            _Ris_O_QualityControlRadioButton.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            _Ris_O_QualityControlRadioButton.BackColor = System.Drawing.SystemColors.Control;
            _Ris_O_QualityControlRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
            _Ris_O_QualityControlRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
            _Ris_O_QualityControlRadioButton.Location = new System.Drawing.Point(6, 68);
            _Ris_O_QualityControlRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            _Ris_O_QualityControlRadioButton.Name = "_Ris_O_QualityControlRadioButton";
            _Ris_O_QualityControlRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            _Ris_O_QualityControlRadioButton.Size = new System.Drawing.Size(344, 29);
            _Ris_O_QualityControlRadioButton.TabIndex = 5;
            _Ris_O_QualityControlRadioButton.Text = "Quality control";
            _Ris_O_QualityControlRadioButton.UseVisualStyleBackColor = true;
            _Ris_O_QualityControlRadioButton.CheckedChanged += new System.EventHandler(Ris_O_QualityControlRadioButton_CheckedChanged);
            // 
            // Ris_O_MeasurementRangeGroupBox
            // 
            Ris_O_MeasurementRangeGroupBox.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_ugLabel);
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_MM_Label);
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_DiskDiffusionLabel);
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_MicAndEtestLabel);
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_HighMicValueComboBox);
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_LowDiskValueComboBox);
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_LowMicValueComboBox);
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_UpperHyphen);
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_HighDiskValueComboBox);
            Ris_O_MeasurementRangeGroupBox.Controls.Add(Ris_O_LowerHyphen);
            Ris_O_MeasurementRangeGroupBox.Location = new System.Drawing.Point(411, 29);
            Ris_O_MeasurementRangeGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_MeasurementRangeGroupBox.Name = "Ris_O_MeasurementRangeGroupBox";
            Ris_O_MeasurementRangeGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_MeasurementRangeGroupBox.Size = new System.Drawing.Size(510, 120);
            Ris_O_MeasurementRangeGroupBox.TabIndex = 3;
            Ris_O_MeasurementRangeGroupBox.TabStop = false;
            Ris_O_MeasurementRangeGroupBox.Text = "Measurement ranges";
            // 
            // Ris_O_ugLabel
            // 
            Ris_O_ugLabel.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_ugLabel.BackColor = System.Drawing.SystemColors.Control;
            Ris_O_ugLabel.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_ugLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_ugLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            Ris_O_ugLabel.Location = new System.Drawing.Point(426, 75);
            Ris_O_ugLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_O_ugLabel.Name = "Ris_O_ugLabel";
            Ris_O_ugLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_ugLabel.Size = new System.Drawing.Size(75, 25);
            Ris_O_ugLabel.TabIndex = 26;
            Ris_O_ugLabel.Text = "ug/ml";
            // 
            // Ris_O_MM_Label
            // 
            Ris_O_MM_Label.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_MM_Label.BackColor = System.Drawing.SystemColors.Control;
            Ris_O_MM_Label.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_MM_Label.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_MM_Label.ForeColor = System.Drawing.SystemColors.ControlText;
            Ris_O_MM_Label.Location = new System.Drawing.Point(426, 34);
            Ris_O_MM_Label.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_O_MM_Label.Name = "Ris_O_MM_Label";
            Ris_O_MM_Label.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_MM_Label.Size = new System.Drawing.Size(75, 25);
            Ris_O_MM_Label.TabIndex = 21;
            Ris_O_MM_Label.Text = "mm";
            // 
            // Ris_O_DiskDiffusionLabel
            // 
            Ris_O_DiskDiffusionLabel.BackColor = System.Drawing.SystemColors.Control;
            Ris_O_DiskDiffusionLabel.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_DiskDiffusionLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_DiskDiffusionLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            Ris_O_DiskDiffusionLabel.Location = new System.Drawing.Point(9, 34);
            Ris_O_DiskDiffusionLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_O_DiskDiffusionLabel.Name = "Ris_O_DiskDiffusionLabel";
            Ris_O_DiskDiffusionLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_DiskDiffusionLabel.Size = new System.Drawing.Size(174, 25);
            Ris_O_DiskDiffusionLabel.TabIndex = 17;
            Ris_O_DiskDiffusionLabel.Text = "Disk diffusion";
            // 
            // Ris_O_MicAndEtestLabel
            // 
            Ris_O_MicAndEtestLabel.BackColor = System.Drawing.SystemColors.Control;
            Ris_O_MicAndEtestLabel.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_MicAndEtestLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_MicAndEtestLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            Ris_O_MicAndEtestLabel.Location = new System.Drawing.Point(9, 75);
            Ris_O_MicAndEtestLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_O_MicAndEtestLabel.Name = "Ris_O_MicAndEtestLabel";
            Ris_O_MicAndEtestLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_MicAndEtestLabel.Size = new System.Drawing.Size(174, 25);
            Ris_O_MicAndEtestLabel.TabIndex = 22;
            Ris_O_MicAndEtestLabel.Text = "MIC and Etest";
            // 
            // Ris_O_HighMicValueComboBox
            // 
            Ris_O_HighMicValueComboBox.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_HighMicValueComboBox.BackColor = System.Drawing.SystemColors.Window;
            Ris_O_HighMicValueComboBox.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_HighMicValueComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_O_HighMicValueComboBox.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_HighMicValueComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
            Ris_O_HighMicValueComboBox.Location = new System.Drawing.Point(334, 71);
            Ris_O_HighMicValueComboBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_HighMicValueComboBox.Name = "Ris_O_HighMicValueComboBox";
            Ris_O_HighMicValueComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_HighMicValueComboBox.Size = new System.Drawing.Size(80, 21);
            Ris_O_HighMicValueComboBox.TabIndex = 5;
            // 
            // Ris_O_LowDiskValueComboBox
            // 
            Ris_O_LowDiskValueComboBox.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_LowDiskValueComboBox.BackColor = System.Drawing.SystemColors.Window;
            Ris_O_LowDiskValueComboBox.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_LowDiskValueComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_O_LowDiskValueComboBox.Enabled = false;
            Ris_O_LowDiskValueComboBox.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_LowDiskValueComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
            Ris_O_LowDiskValueComboBox.Location = new System.Drawing.Point(210, 29);
            Ris_O_LowDiskValueComboBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_LowDiskValueComboBox.Name = "Ris_O_LowDiskValueComboBox";
            Ris_O_LowDiskValueComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_LowDiskValueComboBox.Size = new System.Drawing.Size(80, 21);
            Ris_O_LowDiskValueComboBox.TabIndex = 2;
            // 
            // Ris_O_LowMicValueComboBox
            // 
            Ris_O_LowMicValueComboBox.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_LowMicValueComboBox.BackColor = System.Drawing.SystemColors.Window;
            Ris_O_LowMicValueComboBox.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_LowMicValueComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_O_LowMicValueComboBox.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_LowMicValueComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
            Ris_O_LowMicValueComboBox.Location = new System.Drawing.Point(210, 71);
            Ris_O_LowMicValueComboBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_LowMicValueComboBox.Name = "Ris_O_LowMicValueComboBox";
            Ris_O_LowMicValueComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_LowMicValueComboBox.Size = new System.Drawing.Size(80, 21);
            Ris_O_LowMicValueComboBox.TabIndex = 4;
            // 
            // Ris_O_UpperHyphen
            // 
            Ris_O_UpperHyphen.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_UpperHyphen.BackColor = System.Drawing.SystemColors.Control;
            Ris_O_UpperHyphen.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_UpperHyphen.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_UpperHyphen.ForeColor = System.Drawing.SystemColors.ControlText;
            Ris_O_UpperHyphen.Location = new System.Drawing.Point(302, 34);
            Ris_O_UpperHyphen.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_O_UpperHyphen.Name = "Ris_O_UpperHyphen";
            Ris_O_UpperHyphen.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_UpperHyphen.Size = new System.Drawing.Size(24, 25);
            Ris_O_UpperHyphen.TabIndex = 19;
            Ris_O_UpperHyphen.Text = "--";
            // 
            // Ris_O_HighDiskValueComboBox
            // 
            Ris_O_HighDiskValueComboBox.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_HighDiskValueComboBox.BackColor = System.Drawing.SystemColors.Window;
            Ris_O_HighDiskValueComboBox.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_HighDiskValueComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_O_HighDiskValueComboBox.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_HighDiskValueComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
            Ris_O_HighDiskValueComboBox.Location = new System.Drawing.Point(334, 29);
            Ris_O_HighDiskValueComboBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_HighDiskValueComboBox.Name = "Ris_O_HighDiskValueComboBox";
            Ris_O_HighDiskValueComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_HighDiskValueComboBox.Size = new System.Drawing.Size(80, 21);
            Ris_O_HighDiskValueComboBox.TabIndex = 3;
            // 
            // Ris_O_LowerHyphen
            // 
            Ris_O_LowerHyphen.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            Ris_O_LowerHyphen.BackColor = System.Drawing.SystemColors.Control;
            Ris_O_LowerHyphen.Cursor = System.Windows.Forms.Cursors.Default;
            Ris_O_LowerHyphen.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 254);
            Ris_O_LowerHyphen.ForeColor = System.Drawing.SystemColors.ControlText;
            Ris_O_LowerHyphen.Location = new System.Drawing.Point(302, 75);
            Ris_O_LowerHyphen.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_O_LowerHyphen.Name = "Ris_O_LowerHyphen";
            Ris_O_LowerHyphen.RightToLeft = System.Windows.Forms.RightToLeft.No;
            Ris_O_LowerHyphen.Size = new System.Drawing.Size(24, 25);
            Ris_O_LowerHyphen.TabIndex = 24;
            Ris_O_LowerHyphen.Text = "--";
            // 
            // Ris_O_PercentageOrNumberOfIsolatesGroupBox
            // 
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.Controls.Add(Ris_O_NumberOfIsolatesRadioButton);
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.Controls.Add(Ris_O_PercentageOfIsolatesRadioButton);
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.Location = new System.Drawing.Point(9, 29);
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.Name = "Ris_O_PercentageOrNumberOfIsolatesGroupBox";
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.Size = new System.Drawing.Size(393, 103);
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.TabIndex = 2;
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.TabStop = false;
            Ris_O_PercentageOrNumberOfIsolatesGroupBox.Text = "Percentage or number";
            // 
            // Ris_O_NumberOfIsolatesRadioButton
            // 
            Ris_O_NumberOfIsolatesRadioButton.AutoSize = true;
            Ris_O_NumberOfIsolatesRadioButton.Location = new System.Drawing.Point(9, 65);
            Ris_O_NumberOfIsolatesRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_NumberOfIsolatesRadioButton.Name = "Ris_O_NumberOfIsolatesRadioButton";
            Ris_O_NumberOfIsolatesRadioButton.Size = new System.Drawing.Size(159, 24);
            Ris_O_NumberOfIsolatesRadioButton.TabIndex = 1;
            Ris_O_NumberOfIsolatesRadioButton.Text = "Number of isolates";
            Ris_O_NumberOfIsolatesRadioButton.UseVisualStyleBackColor = true;
            // 
            // Ris_O_PercentageOfIsolatesRadioButton
            // 
            Ris_O_PercentageOfIsolatesRadioButton.AutoSize = true;
            Ris_O_PercentageOfIsolatesRadioButton.Checked = true;
            Ris_O_PercentageOfIsolatesRadioButton.Location = new System.Drawing.Point(9, 29);
            Ris_O_PercentageOfIsolatesRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_O_PercentageOfIsolatesRadioButton.Name = "Ris_O_PercentageOfIsolatesRadioButton";
            Ris_O_PercentageOfIsolatesRadioButton.Size = new System.Drawing.Size(185, 24);
            Ris_O_PercentageOfIsolatesRadioButton.TabIndex = 0;
            Ris_O_PercentageOfIsolatesRadioButton.TabStop = true;
            Ris_O_PercentageOfIsolatesRadioButton.Text = "Percentage of isolates";
            Ris_O_PercentageOfIsolatesRadioButton.UseVisualStyleBackColor = true;
            // 
            // Ris_AntibioticsGroupBox
            // 
            Ris_AntibioticsGroupBox.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            Ris_AntibioticsGroupBox.Controls.Add(Ris_Abx_BrowseAbxButton);
            Ris_AntibioticsGroupBox.Controls.Add(Ris_Abx_SelectAntibioticsRadioButton);
            Ris_AntibioticsGroupBox.Controls.Add(Ris_Abx_AllAntibioticsRadioButton);
            Ris_AntibioticsGroupBox.Location = new System.Drawing.Point(9, 326);
            Ris_AntibioticsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_AntibioticsGroupBox.Name = "Ris_AntibioticsGroupBox";
            Ris_AntibioticsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_AntibioticsGroupBox.Size = new System.Drawing.Size(1300, 74);
            Ris_AntibioticsGroupBox.TabIndex = 18;
            Ris_AntibioticsGroupBox.TabStop = false;
            Ris_AntibioticsGroupBox.Text = "Antibiotics";
            // 
            // Ris_Abx_BrowseAbxButton
            // 
            Ris_Abx_BrowseAbxButton.Location = new System.Drawing.Point(552, 25);
            Ris_Abx_BrowseAbxButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_Abx_BrowseAbxButton.Name = "Ris_Abx_BrowseAbxButton";
            Ris_Abx_BrowseAbxButton.Size = new System.Drawing.Size(154, 35);
            Ris_Abx_BrowseAbxButton.TabIndex = 21;
            Ris_Abx_BrowseAbxButton.Text = "Browse";
            Ris_Abx_BrowseAbxButton.UseVisualStyleBackColor = true;
            Ris_Abx_BrowseAbxButton.Click += new System.EventHandler(Ris_Abx_BrowseAbxButton_Click);
            // 
            // Ris_Abx_SelectAntibioticsRadioButton
            // 
            Ris_Abx_SelectAntibioticsRadioButton.AutoSize = true;
            Ris_Abx_SelectAntibioticsRadioButton.Location = new System.Drawing.Point(284, 29);
            Ris_Abx_SelectAntibioticsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_Abx_SelectAntibioticsRadioButton.Name = "Ris_Abx_SelectAntibioticsRadioButton";
            Ris_Abx_SelectAntibioticsRadioButton.Size = new System.Drawing.Size(147, 24);
            Ris_Abx_SelectAntibioticsRadioButton.TabIndex = 20;
            Ris_Abx_SelectAntibioticsRadioButton.TabStop = true;
            Ris_Abx_SelectAntibioticsRadioButton.Text = "Select antibiotics";
            Ris_Abx_SelectAntibioticsRadioButton.UseVisualStyleBackColor = true;
            // 
            // Ris_Abx_AllAntibioticsRadioButton
            // 
            Ris_Abx_AllAntibioticsRadioButton.AutoSize = true;
            Ris_Abx_AllAntibioticsRadioButton.Location = new System.Drawing.Point(9, 29);
            Ris_Abx_AllAntibioticsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_Abx_AllAntibioticsRadioButton.Name = "Ris_Abx_AllAntibioticsRadioButton";
            Ris_Abx_AllAntibioticsRadioButton.Size = new System.Drawing.Size(119, 24);
            Ris_Abx_AllAntibioticsRadioButton.TabIndex = 19;
            Ris_Abx_AllAntibioticsRadioButton.TabStop = true;
            Ris_Abx_AllAntibioticsRadioButton.Text = "All antibiotics";
            Ris_Abx_AllAntibioticsRadioButton.UseVisualStyleBackColor = true;
            Ris_Abx_AllAntibioticsRadioButton.CheckedChanged += new System.EventHandler(Ris_Abx_AllAntibioticsRadioButton_CheckedChanged);
            // 
            // Ris_RF
            // 
            Ris_RF.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            Ris_RF.Controls.Add(Ris_RF_RisAndSummaryFlowPanel);
            Ris_RF.Controls.Add(Ris_RF_SummaryTablesAndGraphsPanel);
            Ris_RF.Controls.Add(Ris_RF_SummaryRadioButton);
            Ris_RF.Controls.Add(Ris_RF_RisTablesAndGraphsPanel);
            Ris_RF.Controls.Add(Ris_RF_RisAndTestMeasurementsRadioButton);
            Ris_RF.Location = new System.Drawing.Point(9, 9);
            Ris_RF.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF.Name = "Ris_RF";
            Ris_RF.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF.Size = new System.Drawing.Size(1300, 308);
            Ris_RF.TabIndex = 0;
            Ris_RF.TabStop = false;
            Ris_RF.Text = "Report format";
            // 
            // Ris_RF_RisAndSummaryFlowPanel
            // 
            Ris_RF_RisAndSummaryFlowPanel.Anchor = (System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            Ris_RF_RisAndSummaryFlowPanel.Controls.Add(Ris_RF_RisAndTestMeasurementsPanel);
            Ris_RF_RisAndSummaryFlowPanel.Controls.Add(Ris_RF_SummaryPanel);
            Ris_RF_RisAndSummaryFlowPanel.Location = new System.Drawing.Point(675, 29);
            Ris_RF_RisAndSummaryFlowPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisAndSummaryFlowPanel.Name = "Ris_RF_RisAndSummaryFlowPanel";
            Ris_RF_RisAndSummaryFlowPanel.Size = new System.Drawing.Size(616, 268);
            Ris_RF_RisAndSummaryFlowPanel.TabIndex = 3;
            // 
            // Ris_RF_RisAndTestMeasurementsPanel
            // 
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_RisRow4TimeInterval);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_Row1DropDown);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_RowsLabel);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_SummaryLabel);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_RisRow3TimeInterval);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_Row3);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_RisRow2TimeInterval);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_Row2Label);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_Row1Label);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_RisRow4);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_RisRow2);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_Row3Label);
            Ris_RF_RisAndTestMeasurementsPanel.Controls.Add(Ris_RF_Row4Label);
            Ris_RF_RisAndTestMeasurementsPanel.Location = new System.Drawing.Point(4, 5);
            Ris_RF_RisAndTestMeasurementsPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisAndTestMeasurementsPanel.Name = "Ris_RF_RisAndTestMeasurementsPanel";
            Ris_RF_RisAndTestMeasurementsPanel.Size = new System.Drawing.Size(604, 205);
            Ris_RF_RisAndTestMeasurementsPanel.TabIndex = 0;
            // 
            // Ris_RF_RisRow4TimeInterval
            // 
            Ris_RF_RisRow4TimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_RisRow4TimeInterval.FormattingEnabled = true;
            Ris_RF_RisRow4TimeInterval.Location = new System.Drawing.Point(447, 160);
            Ris_RF_RisRow4TimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisRow4TimeInterval.Name = "Ris_RF_RisRow4TimeInterval";
            Ris_RF_RisRow4TimeInterval.Size = new System.Drawing.Size(144, 28);
            Ris_RF_RisRow4TimeInterval.TabIndex = 12;
            // 
            // Ris_RF_Row1DropDown
            // 
            Ris_RF_Row1DropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_Row1DropDown.Enabled = false;
            Ris_RF_Row1DropDown.FormattingEnabled = true;
            Ris_RF_Row1DropDown.Location = new System.Drawing.Point(147, 35);
            Ris_RF_Row1DropDown.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_Row1DropDown.Name = "Ris_RF_Row1DropDown";
            Ris_RF_Row1DropDown.Size = new System.Drawing.Size(289, 28);
            Ris_RF_Row1DropDown.TabIndex = 6;
            // 
            // Ris_RF_RowsLabel
            // 
            Ris_RF_RowsLabel.AutoSize = true;
            Ris_RF_RowsLabel.Location = new System.Drawing.Point(16, 40);
            Ris_RF_RowsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_RF_RowsLabel.Name = "Ris_RF_RowsLabel";
            Ris_RF_RowsLabel.Size = new System.Drawing.Size(49, 20);
            Ris_RF_RowsLabel.TabIndex = 7;
            Ris_RF_RowsLabel.Text = "Rows";
            // 
            // Ris_RF_SummaryLabel
            // 
            Ris_RF_SummaryLabel.AutoSize = true;
            Ris_RF_SummaryLabel.Location = new System.Drawing.Point(158, 9);
            Ris_RF_SummaryLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_RF_SummaryLabel.Name = "Ris_RF_SummaryLabel";
            Ris_RF_SummaryLabel.Size = new System.Drawing.Size(76, 20);
            Ris_RF_SummaryLabel.TabIndex = 4;
            Ris_RF_SummaryLabel.Text = "Summary";
            // 
            // Ris_RF_RisRow3TimeInterval
            // 
            Ris_RF_RisRow3TimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_RisRow3TimeInterval.FormattingEnabled = true;
            Ris_RF_RisRow3TimeInterval.Location = new System.Drawing.Point(447, 118);
            Ris_RF_RisRow3TimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisRow3TimeInterval.Name = "Ris_RF_RisRow3TimeInterval";
            Ris_RF_RisRow3TimeInterval.Size = new System.Drawing.Size(144, 28);
            Ris_RF_RisRow3TimeInterval.TabIndex = 10;
            // 
            // Ris_RF_Row3
            // 
            Ris_RF_Row3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_Row3.FormattingEnabled = true;
            Ris_RF_Row3.Location = new System.Drawing.Point(147, 118);
            Ris_RF_Row3.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_Row3.Name = "Ris_RF_Row3";
            Ris_RF_Row3.Size = new System.Drawing.Size(289, 28);
            Ris_RF_Row3.TabIndex = 9;
            Ris_RF_Row3.Tag = "Ris_RF_RisRow3TimeInterval";
            Ris_RF_Row3.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
            // 
            // Ris_RF_RisRow2TimeInterval
            // 
            Ris_RF_RisRow2TimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_RisRow2TimeInterval.FormattingEnabled = true;
            Ris_RF_RisRow2TimeInterval.Location = new System.Drawing.Point(447, 78);
            Ris_RF_RisRow2TimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisRow2TimeInterval.Name = "Ris_RF_RisRow2TimeInterval";
            Ris_RF_RisRow2TimeInterval.Size = new System.Drawing.Size(144, 28);
            Ris_RF_RisRow2TimeInterval.TabIndex = 8;
            // 
            // Ris_RF_Row2Label
            // 
            Ris_RF_Row2Label.AutoSize = true;
            Ris_RF_Row2Label.Location = new System.Drawing.Point(118, 82);
            Ris_RF_Row2Label.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_RF_Row2Label.Name = "Ris_RF_Row2Label";
            Ris_RF_Row2Label.Size = new System.Drawing.Size(18, 20);
            Ris_RF_Row2Label.TabIndex = 9;
            Ris_RF_Row2Label.Text = "2";
            // 
            // Ris_RF_Row1Label
            // 
            Ris_RF_Row1Label.AutoSize = true;
            Ris_RF_Row1Label.Location = new System.Drawing.Point(118, 40);
            Ris_RF_Row1Label.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_RF_Row1Label.Name = "Ris_RF_Row1Label";
            Ris_RF_Row1Label.Size = new System.Drawing.Size(18, 20);
            Ris_RF_Row1Label.TabIndex = 6;
            Ris_RF_Row1Label.Text = "1";
            // 
            // Ris_RF_RisRow4
            // 
            Ris_RF_RisRow4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_RisRow4.FormattingEnabled = true;
            Ris_RF_RisRow4.Location = new System.Drawing.Point(147, 160);
            Ris_RF_RisRow4.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisRow4.Name = "Ris_RF_RisRow4";
            Ris_RF_RisRow4.Size = new System.Drawing.Size(289, 28);
            Ris_RF_RisRow4.TabIndex = 11;
            Ris_RF_RisRow4.Tag = "Ris_RF_RisRow4TimeInterval";
            Ris_RF_RisRow4.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
            // 
            // Ris_RF_RisRow2
            // 
            Ris_RF_RisRow2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_RisRow2.FormattingEnabled = true;
            Ris_RF_RisRow2.Location = new System.Drawing.Point(147, 78);
            Ris_RF_RisRow2.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisRow2.Name = "Ris_RF_RisRow2";
            Ris_RF_RisRow2.Size = new System.Drawing.Size(289, 28);
            Ris_RF_RisRow2.TabIndex = 7;
            Ris_RF_RisRow2.Tag = "Ris_RF_RisRow2TimeInterval";
            Ris_RF_RisRow2.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
            // 
            // Ris_RF_Row3Label
            // 
            Ris_RF_Row3Label.AutoSize = true;
            Ris_RF_Row3Label.Location = new System.Drawing.Point(118, 122);
            Ris_RF_Row3Label.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_RF_Row3Label.Name = "Ris_RF_Row3Label";
            Ris_RF_Row3Label.Size = new System.Drawing.Size(18, 20);
            Ris_RF_Row3Label.TabIndex = 11;
            Ris_RF_Row3Label.Text = "3";
            // 
            // Ris_RF_Row4Label
            // 
            Ris_RF_Row4Label.AutoSize = true;
            Ris_RF_Row4Label.Location = new System.Drawing.Point(118, 165);
            Ris_RF_Row4Label.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_RF_Row4Label.Name = "Ris_RF_Row4Label";
            Ris_RF_Row4Label.Size = new System.Drawing.Size(18, 20);
            Ris_RF_Row4Label.TabIndex = 13;
            Ris_RF_Row4Label.Text = "4";
            // 
            // Ris_RF_SummaryPanel
            // 
            Ris_RF_SummaryPanel.Controls.Add(Ris_RF_SummaryColumnsChecklist);
            Ris_RF_SummaryPanel.Controls.Add(Ris_RF_SummarySummaryLabel);
            Ris_RF_SummaryPanel.Controls.Add(Ris_RF_SummaryVar1DropDown);
            Ris_RF_SummaryPanel.Controls.Add(Ris_RF_SummaryRow2);
            Ris_RF_SummaryPanel.Controls.Add(Ris_RF_SummaryColumnsLabel);
            Ris_RF_SummaryPanel.Controls.Add(Label4);
            Ris_RF_SummaryPanel.Controls.Add(Label2);
            Ris_RF_SummaryPanel.Controls.Add(Ris_RF_SummaryRow2TimeInterval);
            Ris_RF_SummaryPanel.Controls.Add(Label5);
            Ris_RF_SummaryPanel.Controls.Add(Ris_RF_SummaryRow3TimeInterval);
            Ris_RF_SummaryPanel.Controls.Add(Ris_RF_SummaryRowsLabel);
            Ris_RF_SummaryPanel.Controls.Add(Ris_RF_SummaryRow3);
            Ris_RF_SummaryPanel.Location = new System.Drawing.Point(4, 220);
            Ris_RF_SummaryPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryPanel.Name = "Ris_RF_SummaryPanel";
            Ris_RF_SummaryPanel.Size = new System.Drawing.Size(604, 254);
            Ris_RF_SummaryPanel.TabIndex = 1;
            // 
            // Ris_RF_SummaryColumnsChecklist
            // 
            Ris_RF_SummaryColumnsChecklist.CheckOnClick = true;
            Ris_RF_SummaryColumnsChecklist.FormattingEnabled = true;
            Ris_RF_SummaryColumnsChecklist.Location = new System.Drawing.Point(147, 155);
            Ris_RF_SummaryColumnsChecklist.Name = "Ris_RF_SummaryColumnsChecklist";
            Ris_RF_SummaryColumnsChecklist.ScrollAlwaysVisible = true;
            Ris_RF_SummaryColumnsChecklist.Size = new System.Drawing.Size(454, 88);
            Ris_RF_SummaryColumnsChecklist.TabIndex = 18;
            // 
            // Ris_RF_SummarySummaryLabel
            // 
            Ris_RF_SummarySummaryLabel.AutoSize = true;
            Ris_RF_SummarySummaryLabel.Location = new System.Drawing.Point(158, 9);
            Ris_RF_SummarySummaryLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_RF_SummarySummaryLabel.Name = "Ris_RF_SummarySummaryLabel";
            Ris_RF_SummarySummaryLabel.Size = new System.Drawing.Size(76, 20);
            Ris_RF_SummarySummaryLabel.TabIndex = 19;
            Ris_RF_SummarySummaryLabel.Text = "Summary";
            // 
            // Ris_RF_SummaryVar1DropDown
            // 
            Ris_RF_SummaryVar1DropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_SummaryVar1DropDown.Enabled = false;
            Ris_RF_SummaryVar1DropDown.FormattingEnabled = true;
            Ris_RF_SummaryVar1DropDown.Location = new System.Drawing.Point(147, 35);
            Ris_RF_SummaryVar1DropDown.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryVar1DropDown.Name = "Ris_RF_SummaryVar1DropDown";
            Ris_RF_SummaryVar1DropDown.Size = new System.Drawing.Size(289, 28);
            Ris_RF_SummaryVar1DropDown.TabIndex = 13;
            // 
            // Ris_RF_SummaryRow2
            // 
            Ris_RF_SummaryRow2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_SummaryRow2.FormattingEnabled = true;
            Ris_RF_SummaryRow2.Location = new System.Drawing.Point(147, 78);
            Ris_RF_SummaryRow2.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryRow2.Name = "Ris_RF_SummaryRow2";
            Ris_RF_SummaryRow2.Size = new System.Drawing.Size(289, 28);
            Ris_RF_SummaryRow2.TabIndex = 14;
            Ris_RF_SummaryRow2.Tag = "Ris_RF_SummaryRow2TimeInterval";
            Ris_RF_SummaryRow2.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
            // 
            // Ris_RF_SummaryColumnsLabel
            // 
            Ris_RF_SummaryColumnsLabel.AutoSize = true;
            Ris_RF_SummaryColumnsLabel.Location = new System.Drawing.Point(9, 165);
            Ris_RF_SummaryColumnsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_RF_SummaryColumnsLabel.Name = "Ris_RF_SummaryColumnsLabel";
            Ris_RF_SummaryColumnsLabel.Size = new System.Drawing.Size(71, 20);
            Ris_RF_SummaryColumnsLabel.TabIndex = 15;
            Ris_RF_SummaryColumnsLabel.Text = "Columns";
            // 
            // Label4
            // 
            Label4.AutoSize = true;
            Label4.Location = new System.Drawing.Point(118, 122);
            Label4.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Label4.Name = "Label4";
            Label4.Size = new System.Drawing.Size(18, 20);
            Label4.TabIndex = 26;
            Label4.Text = "3";
            // 
            // Label2
            // 
            Label2.AutoSize = true;
            Label2.Location = new System.Drawing.Point(118, 40);
            Label2.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Label2.Name = "Label2";
            Label2.Size = new System.Drawing.Size(18, 20);
            Label2.TabIndex = 21;
            Label2.Text = "1";
            // 
            // Ris_RF_SummaryRow2TimeInterval
            // 
            Ris_RF_SummaryRow2TimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_SummaryRow2TimeInterval.FormattingEnabled = true;
            Ris_RF_SummaryRow2TimeInterval.Location = new System.Drawing.Point(447, 78);
            Ris_RF_SummaryRow2TimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryRow2TimeInterval.Name = "Ris_RF_SummaryRow2TimeInterval";
            Ris_RF_SummaryRow2TimeInterval.Size = new System.Drawing.Size(144, 28);
            Ris_RF_SummaryRow2TimeInterval.TabIndex = 15;
            // 
            // Label5
            // 
            Label5.AutoSize = true;
            Label5.Location = new System.Drawing.Point(118, 82);
            Label5.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Label5.Name = "Label5";
            Label5.Size = new System.Drawing.Size(18, 20);
            Label5.TabIndex = 24;
            Label5.Text = "2";
            // 
            // Ris_RF_SummaryRow3TimeInterval
            // 
            Ris_RF_SummaryRow3TimeInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_SummaryRow3TimeInterval.FormattingEnabled = true;
            Ris_RF_SummaryRow3TimeInterval.Location = new System.Drawing.Point(447, 118);
            Ris_RF_SummaryRow3TimeInterval.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryRow3TimeInterval.Name = "Ris_RF_SummaryRow3TimeInterval";
            Ris_RF_SummaryRow3TimeInterval.Size = new System.Drawing.Size(144, 28);
            Ris_RF_SummaryRow3TimeInterval.TabIndex = 17;
            // 
            // Ris_RF_SummaryRowsLabel
            // 
            Ris_RF_SummaryRowsLabel.AutoSize = true;
            Ris_RF_SummaryRowsLabel.Location = new System.Drawing.Point(16, 40);
            Ris_RF_SummaryRowsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            Ris_RF_SummaryRowsLabel.Name = "Ris_RF_SummaryRowsLabel";
            Ris_RF_SummaryRowsLabel.Size = new System.Drawing.Size(49, 20);
            Ris_RF_SummaryRowsLabel.TabIndex = 22;
            Ris_RF_SummaryRowsLabel.Text = "Rows";
            // 
            // Ris_RF_SummaryRow3
            // 
            Ris_RF_SummaryRow3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            Ris_RF_SummaryRow3.FormattingEnabled = true;
            Ris_RF_SummaryRow3.Location = new System.Drawing.Point(147, 118);
            Ris_RF_SummaryRow3.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryRow3.Name = "Ris_RF_SummaryRow3";
            Ris_RF_SummaryRow3.Size = new System.Drawing.Size(289, 28);
            Ris_RF_SummaryRow3.TabIndex = 16;
            Ris_RF_SummaryRow3.Tag = "Ris_RF_SummaryRow3TimeInterval";
            Ris_RF_SummaryRow3.SelectedIndexChanged += new System.EventHandler(CheckDropDownForDateField);
            // 
            // Ris_RF_SummaryTablesAndGraphsPanel
            // 
            Ris_RF_SummaryTablesAndGraphsPanel.Controls.Add(Ris_RF_SummaryGraphsCheckbox);
            Ris_RF_SummaryTablesAndGraphsPanel.Controls.Add(Ris_RF_SummaryTablesCheckbox);
            Ris_RF_SummaryTablesAndGraphsPanel.Enabled = false;
            Ris_RF_SummaryTablesAndGraphsPanel.Location = new System.Drawing.Point(40, 182);
            Ris_RF_SummaryTablesAndGraphsPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryTablesAndGraphsPanel.Name = "Ris_RF_SummaryTablesAndGraphsPanel";
            Ris_RF_SummaryTablesAndGraphsPanel.Size = new System.Drawing.Size(262, 69);
            Ris_RF_SummaryTablesAndGraphsPanel.TabIndex = 2;
            // 
            // Ris_RF_SummaryGraphsCheckbox
            // 
            Ris_RF_SummaryGraphsCheckbox.AutoSize = true;
            Ris_RF_SummaryGraphsCheckbox.Checked = true;
            Ris_RF_SummaryGraphsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            Ris_RF_SummaryGraphsCheckbox.Location = new System.Drawing.Point(4, 40);
            Ris_RF_SummaryGraphsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryGraphsCheckbox.Name = "Ris_RF_SummaryGraphsCheckbox";
            Ris_RF_SummaryGraphsCheckbox.Size = new System.Drawing.Size(81, 24);
            Ris_RF_SummaryGraphsCheckbox.TabIndex = 6;
            Ris_RF_SummaryGraphsCheckbox.Text = "Graphs";
            Ris_RF_SummaryGraphsCheckbox.UseVisualStyleBackColor = true;
            // 
            // Ris_RF_SummaryTablesCheckbox
            // 
            Ris_RF_SummaryTablesCheckbox.AutoSize = true;
            Ris_RF_SummaryTablesCheckbox.Checked = true;
            Ris_RF_SummaryTablesCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            Ris_RF_SummaryTablesCheckbox.Location = new System.Drawing.Point(4, 5);
            Ris_RF_SummaryTablesCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryTablesCheckbox.Name = "Ris_RF_SummaryTablesCheckbox";
            Ris_RF_SummaryTablesCheckbox.Size = new System.Drawing.Size(75, 24);
            Ris_RF_SummaryTablesCheckbox.TabIndex = 5;
            Ris_RF_SummaryTablesCheckbox.Text = "Tables";
            Ris_RF_SummaryTablesCheckbox.UseVisualStyleBackColor = true;
            // 
            // Ris_RF_SummaryRadioButton
            // 
            Ris_RF_SummaryRadioButton.AutoSize = true;
            Ris_RF_SummaryRadioButton.Location = new System.Drawing.Point(9, 146);
            Ris_RF_SummaryRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_SummaryRadioButton.Name = "Ris_RF_SummaryRadioButton";
            Ris_RF_SummaryRadioButton.Size = new System.Drawing.Size(111, 24);
            Ris_RF_SummaryRadioButton.TabIndex = 4;
            Ris_RF_SummaryRadioButton.Text = "&2. Summary";
            Ris_RF_SummaryRadioButton.UseVisualStyleBackColor = true;
            Ris_RF_SummaryRadioButton.CheckedChanged += new System.EventHandler(Ris_RF_SummaryRadioButton_CheckedChanged);
            // 
            // Ris_RF_RisTablesAndGraphsPanel
            // 
            Ris_RF_RisTablesAndGraphsPanel.Controls.Add(Ris_RF_RisGraphsCheckbox);
            Ris_RF_RisTablesAndGraphsPanel.Controls.Add(Ris_RF_RisTablesCheckbox);
            Ris_RF_RisTablesAndGraphsPanel.Location = new System.Drawing.Point(36, 66);
            Ris_RF_RisTablesAndGraphsPanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisTablesAndGraphsPanel.Name = "Ris_RF_RisTablesAndGraphsPanel";
            Ris_RF_RisTablesAndGraphsPanel.Size = new System.Drawing.Size(267, 71);
            Ris_RF_RisTablesAndGraphsPanel.TabIndex = 1;
            // 
            // Ris_RF_RisGraphsCheckbox
            // 
            Ris_RF_RisGraphsCheckbox.AutoSize = true;
            Ris_RF_RisGraphsCheckbox.Checked = true;
            Ris_RF_RisGraphsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            Ris_RF_RisGraphsCheckbox.Location = new System.Drawing.Point(4, 40);
            Ris_RF_RisGraphsCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisGraphsCheckbox.Name = "Ris_RF_RisGraphsCheckbox";
            Ris_RF_RisGraphsCheckbox.Size = new System.Drawing.Size(81, 24);
            Ris_RF_RisGraphsCheckbox.TabIndex = 3;
            Ris_RF_RisGraphsCheckbox.Text = "Graphs";
            Ris_RF_RisGraphsCheckbox.UseVisualStyleBackColor = true;
            // 
            // Ris_RF_RisTablesCheckbox
            // 
            Ris_RF_RisTablesCheckbox.AutoSize = true;
            Ris_RF_RisTablesCheckbox.Checked = true;
            Ris_RF_RisTablesCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            Ris_RF_RisTablesCheckbox.Location = new System.Drawing.Point(4, 5);
            Ris_RF_RisTablesCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisTablesCheckbox.Name = "Ris_RF_RisTablesCheckbox";
            Ris_RF_RisTablesCheckbox.Size = new System.Drawing.Size(75, 24);
            Ris_RF_RisTablesCheckbox.TabIndex = 2;
            Ris_RF_RisTablesCheckbox.Text = "Tables";
            Ris_RF_RisTablesCheckbox.UseVisualStyleBackColor = true;
            // 
            // Ris_RF_RisAndTestMeasurementsRadioButton
            // 
            Ris_RF_RisAndTestMeasurementsRadioButton.AutoSize = true;
            Ris_RF_RisAndTestMeasurementsRadioButton.Checked = true;
            Ris_RF_RisAndTestMeasurementsRadioButton.Location = new System.Drawing.Point(9, 29);
            Ris_RF_RisAndTestMeasurementsRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Ris_RF_RisAndTestMeasurementsRadioButton.Name = "Ris_RF_RisAndTestMeasurementsRadioButton";
            Ris_RF_RisAndTestMeasurementsRadioButton.Size = new System.Drawing.Size(258, 24);
            Ris_RF_RisAndTestMeasurementsRadioButton.TabIndex = 0;
            Ris_RF_RisAndTestMeasurementsRadioButton.TabStop = true;
            Ris_RF_RisAndTestMeasurementsRadioButton.Text = "&1. %RIS and test measurements";
            Ris_RF_RisAndTestMeasurementsRadioButton.UseVisualStyleBackColor = true;
            Ris_RF_RisAndTestMeasurementsRadioButton.CheckedChanged += new System.EventHandler(Ris_RF_RisAndTestMeasurementsRadioButton_CheckedChanged);
            // 
            // ScatterplotTab
            // 
            ScatterplotTab.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            ScatterplotTab.Controls.Add(Scatterplot_O_GroupBox);
            ScatterplotTab.Controls.Add(Scatterplot_AntibioticsGroupBox);
            ScatterplotTab.Controls.Add(Scatterplot_ReportFormatGroupBox);
            ScatterplotTab.Location = new System.Drawing.Point(4, 32);
            ScatterplotTab.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ScatterplotTab.Name = "ScatterplotTab";
            ScatterplotTab.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            ScatterplotTab.Size = new System.Drawing.Size(1326, 682);
            ScatterplotTab.TabIndex = 3;
            ScatterplotTab.Text = "Scatterplot";
            ScatterplotTab.UseVisualStyleBackColor = true;
            // 
            // Scatterplot_O_GroupBox
            // 
            Scatterplot_O_GroupBox.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            Scatterplot_O_GroupBox.Controls.Add(Scatterplot_O_IncludeRegressionLineCheckbox);
            Scatterplot_O_GroupBox.Controls.Add(Scatterplot_O_NumberOfIsolatesRadioButton);
            Scatterplot_O_GroupBox.Controls.Add(Scatterplot_O_PercentageOfIsolatesRadioButton);
            Scatterplot_O_GroupBox.Location = new System.Drawing.Point(9, 258);
            Scatterplot_O_GroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Scatterplot_O_GroupBox.Name = "Scatterplot_O_GroupBox";
            Scatterplot_O_GroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Scatterplot_O_GroupBox.Size = new System.Drawing.Size(1300, 166);
            Scatterplot_O_GroupBox.TabIndex = 2;
            Scatterplot_O_GroupBox.TabStop = false;
            Scatterplot_O_GroupBox.Text = "Options";
            // 
            // Scatterplot_O_IncludeRegressionLineCheckbox
            // 
            Scatterplot_O_IncludeRegressionLineCheckbox.AutoSize = true;
            Scatterplot_O_IncludeRegressionLineCheckbox.Location = new System.Drawing.Point(9, 129);
            Scatterplot_O_IncludeRegressionLineCheckbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Scatterplot_O_IncludeRegressionLineCheckbox.Name = "Scatterplot_O_IncludeRegressionLineCheckbox";
            Scatterplot_O_IncludeRegressionLineCheckbox.Size = new System.Drawing.Size(137, 24);
            Scatterplot_O_IncludeRegressionLineCheckbox.TabIndex = 2;
            Scatterplot_O_IncludeRegressionLineCheckbox.Text = "Regression line";
            Scatterplot_O_IncludeRegressionLineCheckbox.UseVisualStyleBackColor = true;
            // 
            // Scatterplot_O_NumberOfIsolatesRadioButton
            // 
            Scatterplot_O_NumberOfIsolatesRadioButton.AutoSize = true;
            Scatterplot_O_NumberOfIsolatesRadioButton.Location = new System.Drawing.Point(9, 65);
            Scatterplot_O_NumberOfIsolatesRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Scatterplot_O_NumberOfIsolatesRadioButton.Name = "Scatterplot_O_NumberOfIsolatesRadioButton";
            Scatterplot_O_NumberOfIsolatesRadioButton.Size = new System.Drawing.Size(159, 24);
            Scatterplot_O_NumberOfIsolatesRadioButton.TabIndex = 1;
            Scatterplot_O_NumberOfIsolatesRadioButton.Text = "Number of isolates";
            Scatterplot_O_NumberOfIsolatesRadioButton.UseVisualStyleBackColor = true;
            // 
            // Scatterplot_O_PercentageOfIsolatesRadioButton
            // 
            Scatterplot_O_PercentageOfIsolatesRadioButton.AutoSize = true;
            Scatterplot_O_PercentageOfIsolatesRadioButton.Checked = true;
            Scatterplot_O_PercentageOfIsolatesRadioButton.Location = new System.Drawing.Point(9, 29);
            Scatterplot_O_PercentageOfIsolatesRadioButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Scatterplot_O_PercentageOfIsolatesRadioButton.Name = "Scatterplot_O_PercentageOfIsolatesRadioButton";
            Scatterplot_O_PercentageOfIsolatesRadioButton.Size = new System.Drawing.Size(185, 24);
            Scatterplot_O_PercentageOfIsolatesRadioButton.TabIndex = 0;
            Scatterplot_O_PercentageOfIsolatesRadioButton.TabStop = true;
            Scatterplot_O_PercentageOfIsolatesRadioButton.Text = "Percentage of isolates";
            Scatterplot_O_PercentageOfIsolatesRadioButton.UseVisualStyleBackColor = true;
            // 
            // Scatterplot_AntibioticsGroupBox
            // 
            Scatterplot_AntibioticsGroupBox.Anchor = (System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            Scatterplot_AntibioticsGroupBox.Controls.Add(Scatterplot_Abx_YAxisLabel);
            Scatterplot_AntibioticsGroupBox.Controls.Add(Scatterplot_Abx_XAxisLabel);
            Scatterplot_AntibioticsGroupBox.Controls.Add(Scatterplot_Abx_YAxisDrug);
            Scatterplot_AntibioticsGroupBox.Controls.Add(Scatterplot_Abx_XAxisDrug);
            Scatterplot_AntibioticsGroupBox.Location = new System.Drawing.Point(9, 125);
            Scatterplot_AntibioticsGroupBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
            Scatterplot_AntibioticsGroupBox.Name = "Scatterplot_AntibioticsGroupBox";
            Scatterplot_AntibioticsGroupBox.Padding = new System.Windows.Forms.Padding(4, 5, 4, 5);
        }
    }

}
