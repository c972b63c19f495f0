using TorroTec;
using System;

namespace CALNEVIO
{
	partial class DataEntryForm
	{
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
            this.AntibioticPanelsComboBox = new System.Windows.Forms.ComboBox();
            this.DataEntryCommandsPanel_0 = new System.Windows.Forms.Panel();
            this.ExitButton = new System.Windows.Forms.Button();
            this.ViewDatabaseButton = new System.Windows.Forms.Button();
            this.SaveIsolateButton = new System.Windows.Forms.Button();
            this.FormViewPrintButton = new System.Windows.Forms.Button();
            this.CaliperConfigurationButton = new System.Windows.Forms.Button();
            this.ClearFormInputsButton = new System.Windows.Forms.Button();
            this.BacTrackSummaryButton = new System.Windows.Forms.Button();
            this.DataEntryCommandsPanel_1 = new System.Windows.Forms.Panel();
            this.NumberOfRecordsLabel = new System.Windows.Forms.Label();
            this.ContinueButton = new System.Windows.Forms.Button();
            this.DeleteIsolateButton = new System.Windows.Forms.Button();
            this.EditIsolateButton = new System.Windows.Forms.Button();
            this.DataGridPrintButton = new System.Windows.Forms.Button();
            this.EditTableButton = new System.Windows.Forms.Button();
            this.ReplaceButton = new System.Windows.Forms.Button();
            this.FindButton = new System.Windows.Forms.Button();
            this.ValidEntriesGroupBox = new System.Windows.Forms.GroupBox();
            this.CodeDataGridView = new TorroTec.DoubleBufferedDataGridView();
            this.SearchPanel = new System.Windows.Forms.Panel();
            this.ListLengthBox = new System.Windows.Forms.ComboBox();
            this.SearchValueTextBox = new System.Windows.Forms.TextBox();
            this.SearchLabel = new System.Windows.Forms.Label();
            this.AlertsListBox = new System.Windows.Forms.ListBox();
            this.CodeValueListBox = new System.Windows.Forms.ListBox();
            this.AlertsLabel = new System.Windows.Forms.Label();
            this.DataEntryPanel = new System.Windows.Forms.Panel();
            this.OriginPanel = new System.Windows.Forms.Panel();
            this.OriginLabel = new System.Windows.Forms.Label();
            this.OriginTypeComboBox = new System.Windows.Forms.ComboBox();
            this.SelectiveAntibioticReportingGroupBox = new System.Windows.Forms.GroupBox();
            this.IncludeAllTestedAntibioticsLabel = new System.Windows.Forms.Label();
            this.IncludeOrExcludeAntibioticsLabel = new System.Windows.Forms.Label();
            this.DataEntryGroupBox_0 = new System.Windows.Forms.GroupBox();
            this.AntibioticResultsPanel_2 = new System.Windows.Forms.Panel();
            this.AntibioticResultsPanel_1 = new System.Windows.Forms.Panel();
            this.EtestRadioButton = new System.Windows.Forms.RadioButton();
            this.MicRadioButton = new System.Windows.Forms.RadioButton();
            this.DiskRadioButton = new System.Windows.Forms.RadioButton();
            this.AntibioticResultsPanel_0 = new System.Windows.Forms.Panel();
            this.AntibioticInterpretationLabel_0 = new System.Windows.Forms.Label();
            this.AntibioticsTextBox_0 = new System.Windows.Forms.TextBox();
            this.AntibioticsLabel_0 = new System.Windows.Forms.Label();
            this.DataEntryTextBox_0 = new System.Windows.Forms.TextBox();
            this.AntibioticPanelsLabel = new System.Windows.Forms.Label();
            this.DataEntryDescriptionLabel_0 = new System.Windows.Forms.Label();
            this.DataEntryLabel_0 = new System.Windows.Forms.Label();
            this.IsolateDisplayGrid = new TorroTec.DoubleBufferedDataGridView();
            this.DataEntryCommandsPanel_0.SuspendLayout();
            this.DataEntryCommandsPanel_1.SuspendLayout();
            this.ValidEntriesGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CodeDataGridView)).BeginInit();
            this.SearchPanel.SuspendLayout();
            this.DataEntryPanel.SuspendLayout();
            this.OriginPanel.SuspendLayout();
            this.SelectiveAntibioticReportingGroupBox.SuspendLayout();
            this.DataEntryGroupBox_0.SuspendLayout();
            this.AntibioticResultsPanel_0.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.IsolateDisplayGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // cmbAntibioticPanels
            // 
            this.AntibioticPanelsComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.AntibioticPanelsComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.AntibioticPanelsComboBox.BackColor = System.Drawing.SystemColors.Window;
            this.AntibioticPanelsComboBox.Cursor = System.Windows.Forms.Cursors.Default;
            this.AntibioticPanelsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.AntibioticPanelsComboBox.Font = this.Font;
            this.AntibioticPanelsComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.AntibioticPanelsComboBox.Location = new System.Drawing.Point(190, 89);
            this.AntibioticPanelsComboBox.Name = "cmbAntibioticPanels";
            this.AntibioticPanelsComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AntibioticPanelsComboBox.Size = new System.Drawing.Size(217, 21);
            this.AntibioticPanelsComboBox.TabIndex = 20;
            this.AntibioticPanelsComboBox.SelectedIndexChanged += new System.EventHandler(this.AntibioticPanelsComboBox_SelectedIndexChanged);
            // 
            // _picDataEntryCommands_0
            // 
            this.DataEntryCommandsPanel_0.BackColor = System.Drawing.SystemColors.Control;
            this.DataEntryCommandsPanel_0.Controls.Add(this.ExitButton);
            this.DataEntryCommandsPanel_0.Controls.Add(this.ViewDatabaseButton);
            this.DataEntryCommandsPanel_0.Controls.Add(this.SaveIsolateButton);
            this.DataEntryCommandsPanel_0.Controls.Add(this.FormViewPrintButton);
            this.DataEntryCommandsPanel_0.Controls.Add(this.CaliperConfigurationButton);
            this.DataEntryCommandsPanel_0.Controls.Add(this.ClearFormInputsButton);
            this.DataEntryCommandsPanel_0.Controls.Add(this.BacTrackSummaryButton);
            this.DataEntryCommandsPanel_0.Cursor = System.Windows.Forms.Cursors.Default;
            this.DataEntryCommandsPanel_0.Font = this.Font;
            this.DataEntryCommandsPanel_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataEntryCommandsPanel_0.Location = new System.Drawing.Point(726, 6);
            this.DataEntryCommandsPanel_0.Name = "_picDataEntryCommands_0";
            this.DataEntryCommandsPanel_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataEntryCommandsPanel_0.Size = new System.Drawing.Size(239, 206);
            this.DataEntryCommandsPanel_0.TabIndex = 2;
            // 
            // cmdExit
            // 
            this.ExitButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ExitButton.BackColor = System.Drawing.SystemColors.Control;
            this.ExitButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.ExitButton.Font = this.Font;
            this.ExitButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ExitButton.Location = new System.Drawing.Point(1, 123);
            this.ExitButton.Name = "cmdExit";
            this.ExitButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ExitButton.Size = new System.Drawing.Size(235, 23);
            this.ExitButton.TabIndex = 63;
            this.ExitButton.Text = "E&xit";
            this.ExitButton.UseVisualStyleBackColor = true;
            this.ExitButton.Click += new System.EventHandler(this.ExitButton_Click);
            // 
            // cmdView
            // 
            this.ViewDatabaseButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ViewDatabaseButton.BackColor = System.Drawing.SystemColors.Control;
            this.ViewDatabaseButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.ViewDatabaseButton.Font = this.Font;
            this.ViewDatabaseButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ViewDatabaseButton.Location = new System.Drawing.Point(1, 35);
            this.ViewDatabaseButton.Name = "cmdView";
            this.ViewDatabaseButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ViewDatabaseButton.Size = new System.Drawing.Size(235, 23);
            this.ViewDatabaseButton.TabIndex = 60;
            this.ViewDatabaseButton.Text = "&View database";
            this.ViewDatabaseButton.UseVisualStyleBackColor = true;
            this.ViewDatabaseButton.Click += new System.EventHandler(this.ViewDatabaseButton_Click);
            // 
            // cmdSaveIsolate
            // 
            this.SaveIsolateButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.SaveIsolateButton.BackColor = System.Drawing.SystemColors.Control;
            this.SaveIsolateButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.SaveIsolateButton.Font = this.Font;
            this.SaveIsolateButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.SaveIsolateButton.Location = new System.Drawing.Point(1, 6);
            this.SaveIsolateButton.Name = "cmdSaveIsolate";
            this.SaveIsolateButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.SaveIsolateButton.Size = new System.Drawing.Size(235, 23);
            this.SaveIsolateButton.TabIndex = 59;
            this.SaveIsolateButton.Text = "&Save isolate";
            this.SaveIsolateButton.UseVisualStyleBackColor = true;
            this.SaveIsolateButton.Click += new System.EventHandler(this.SaveIsolateButton_Click);
            // 
            // FormViewPrintButton
            // 
            this.FormViewPrintButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FormViewPrintButton.BackColor = System.Drawing.SystemColors.Control;
            this.FormViewPrintButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormViewPrintButton.Font = this.Font;
            this.FormViewPrintButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.FormViewPrintButton.Location = new System.Drawing.Point(1, 94);
            this.FormViewPrintButton.Name = "FormViewPrintButton";
            this.FormViewPrintButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.FormViewPrintButton.Size = new System.Drawing.Size(235, 23);
            this.FormViewPrintButton.TabIndex = 62;
            this.FormViewPrintButton.Text = "&Print";
            this.FormViewPrintButton.UseVisualStyleBackColor = true;
            this.FormViewPrintButton.Click += new System.EventHandler(this.FormViewPrintButton_Click);
            // 
            // CaliperConfigurationButton
            // 
            this.CaliperConfigurationButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.CaliperConfigurationButton.BackColor = System.Drawing.SystemColors.Control;
            this.CaliperConfigurationButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.CaliperConfigurationButton.Font = this.Font;
            this.CaliperConfigurationButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.CaliperConfigurationButton.Location = new System.Drawing.Point(1, 152);
            this.CaliperConfigurationButton.Name = "CaliperConfigurationButton";
            this.CaliperConfigurationButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.CaliperConfigurationButton.Size = new System.Drawing.Size(235, 23);
            this.CaliperConfigurationButton.TabIndex = 64;
            this.CaliperConfigurationButton.Text = "Ca&liper";
            this.CaliperConfigurationButton.UseVisualStyleBackColor = true;
            this.CaliperConfigurationButton.Click += new System.EventHandler(this.CaliperConfigurationButton_Click);
            // 
            // cmdClear
            // 
            this.ClearFormInputsButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ClearFormInputsButton.BackColor = System.Drawing.SystemColors.Control;
            this.ClearFormInputsButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.ClearFormInputsButton.Font = this.Font;
            this.ClearFormInputsButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ClearFormInputsButton.Location = new System.Drawing.Point(1, 180);
            this.ClearFormInputsButton.Name = "cmdClear";
            this.ClearFormInputsButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ClearFormInputsButton.Size = new System.Drawing.Size(235, 23);
            this.ClearFormInputsButton.TabIndex = 65;
            this.ClearFormInputsButton.Text = "&Clear";
            this.ClearFormInputsButton.UseVisualStyleBackColor = true;
            this.ClearFormInputsButton.Click += new System.EventHandler(this.ClearButton_Click);
            // 
            // cmdBacTrackSummary
            // 
            this.BacTrackSummaryButton.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.BacTrackSummaryButton.BackColor = System.Drawing.SystemColors.Control;
            this.BacTrackSummaryButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.BacTrackSummaryButton.Font = this.Font;
            this.BacTrackSummaryButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.BacTrackSummaryButton.Location = new System.Drawing.Point(1, 65);
            this.BacTrackSummaryButton.Name = "cmdBacTrackSummary";
            this.BacTrackSummaryButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.BacTrackSummaryButton.Size = new System.Drawing.Size(235, 23);
            this.BacTrackSummaryButton.TabIndex = 61;
            this.BacTrackSummaryButton.Text = "&BacTrack summary";
            this.BacTrackSummaryButton.UseVisualStyleBackColor = true;
            this.BacTrackSummaryButton.Click += new System.EventHandler(this.BacTrackSummaryButton_Click);
            // 
            // _picDataEntryCommands_1
            // 
            this.DataEntryCommandsPanel_1.BackColor = System.Drawing.SystemColors.Control;
            this.DataEntryCommandsPanel_1.Controls.Add(this.NumberOfRecordsLabel);
            this.DataEntryCommandsPanel_1.Controls.Add(this.ContinueButton);
            this.DataEntryCommandsPanel_1.Controls.Add(this.DeleteIsolateButton);
            this.DataEntryCommandsPanel_1.Controls.Add(this.EditIsolateButton);
            this.DataEntryCommandsPanel_1.Controls.Add(this.DataGridPrintButton);
            this.DataEntryCommandsPanel_1.Controls.Add(this.EditTableButton);
            this.DataEntryCommandsPanel_1.Controls.Add(this.ReplaceButton);
            this.DataEntryCommandsPanel_1.Controls.Add(this.FindButton);
            this.DataEntryCommandsPanel_1.Cursor = System.Windows.Forms.Cursors.Default;
            this.DataEntryCommandsPanel_1.Font = this.Font;
            this.DataEntryCommandsPanel_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataEntryCommandsPanel_1.Location = new System.Drawing.Point(8, 532);
            this.DataEntryCommandsPanel_1.Name = "_picDataEntryCommands_1";
            this.DataEntryCommandsPanel_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataEntryCommandsPanel_1.Size = new System.Drawing.Size(884, 27);
            this.DataEntryCommandsPanel_1.TabIndex = 5;
            this.DataEntryCommandsPanel_1.TabStop = true;
            this.DataEntryCommandsPanel_1.Visible = false;
            // 
            // lblNumberOfRecords
            // 
            this.NumberOfRecordsLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.NumberOfRecordsLabel.Font = this.Font;
            this.NumberOfRecordsLabel.Location = new System.Drawing.Point(706, 6);
            this.NumberOfRecordsLabel.Name = "NumberOfRecordsLabel";
            this.NumberOfRecordsLabel.Size = new System.Drawing.Size(175, 17);
            this.NumberOfRecordsLabel.TabIndex = 28;
            this.NumberOfRecordsLabel.Text = "Number of records = 0";
            this.NumberOfRecordsLabel.TextAlign = System.Drawing.ContentAlignment.TopRight;
            this.NumberOfRecordsLabel.Visible = false;
            // 
            // cmdContinue
            // 
            this.ContinueButton.BackColor = System.Drawing.SystemColors.Control;
            this.ContinueButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.ContinueButton.Font = this.Font;
            this.ContinueButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ContinueButton.Location = new System.Drawing.Point(598, 0);
            this.ContinueButton.Name = "cmdContinue";
            this.ContinueButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ContinueButton.Size = new System.Drawing.Size(100, 23);
            this.ContinueButton.TabIndex = 47;
            this.ContinueButton.Text = "&Continue";
            this.ContinueButton.UseVisualStyleBackColor = true;
            this.ContinueButton.Click += new System.EventHandler(this.ContinueButton_Click);
            // 
            // cmdDeleteIsolate
            // 
            this.DeleteIsolateButton.BackColor = System.Drawing.SystemColors.Control;
            this.DeleteIsolateButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.DeleteIsolateButton.Font = this.Font;
            this.DeleteIsolateButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DeleteIsolateButton.Location = new System.Drawing.Point(199, 0);
            this.DeleteIsolateButton.Name = "cmdDeleteIsolate";
            this.DeleteIsolateButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DeleteIsolateButton.Size = new System.Drawing.Size(100, 23);
            this.DeleteIsolateButton.TabIndex = 43;
            this.DeleteIsolateButton.Text = "&Delete";
            this.DeleteIsolateButton.UseVisualStyleBackColor = true;
            this.DeleteIsolateButton.Click += new System.EventHandler(this.DeleteIsolateButton_Click);
            // 
            // cmdEditIsolate
            // 
            this.EditIsolateButton.BackColor = System.Drawing.SystemColors.Control;
            this.EditIsolateButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.EditIsolateButton.Font = this.Font;
            this.EditIsolateButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.EditIsolateButton.Location = new System.Drawing.Point(0, 0);
            this.EditIsolateButton.Name = "EditIsolateButton";
            this.EditIsolateButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.EditIsolateButton.Size = new System.Drawing.Size(100, 23);
            this.EditIsolateButton.TabIndex = 41;
            this.EditIsolateButton.Text = "&Edit isolate";
            this.EditIsolateButton.UseVisualStyleBackColor = true;
            this.EditIsolateButton.Click += new System.EventHandler(this.EditIsolateButton_Click);
            // 
            // DataGridPrintButton
            // 
            this.DataGridPrintButton.BackColor = System.Drawing.SystemColors.Control;
            this.DataGridPrintButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.DataGridPrintButton.Font = this.Font;
            this.DataGridPrintButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataGridPrintButton.Location = new System.Drawing.Point(499, 0);
            this.DataGridPrintButton.Name = "DataGridPrintButton";
            this.DataGridPrintButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataGridPrintButton.Size = new System.Drawing.Size(100, 23);
            this.DataGridPrintButton.TabIndex = 46;
            this.DataGridPrintButton.Text = "Print";
            this.DataGridPrintButton.UseVisualStyleBackColor = true;
            this.DataGridPrintButton.Click += new System.EventHandler(this.DataGridPrintButton_Click);
            // 
            // cmdEditTable
            // 
            this.EditTableButton.BackColor = System.Drawing.SystemColors.Control;
            this.EditTableButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.EditTableButton.Font = this.Font;
            this.EditTableButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.EditTableButton.Location = new System.Drawing.Point(99, 0);
            this.EditTableButton.Name = "EditTableButton";
            this.EditTableButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.EditTableButton.Size = new System.Drawing.Size(100, 23);
            this.EditTableButton.TabIndex = 42;
            this.EditTableButton.Text = "Edit table";
            this.EditTableButton.UseVisualStyleBackColor = true;
            this.EditTableButton.Click += new System.EventHandler(this.EditTableButton_Click);
            // 
            // cmdReplace
            // 
            this.ReplaceButton.BackColor = System.Drawing.SystemColors.Control;
            this.ReplaceButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.ReplaceButton.Font = this.Font;
            this.ReplaceButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ReplaceButton.Location = new System.Drawing.Point(399, 0);
            this.ReplaceButton.Name = "ReplaceButton";
            this.ReplaceButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ReplaceButton.Size = new System.Drawing.Size(100, 23);
            this.ReplaceButton.TabIndex = 45;
            this.ReplaceButton.Text = "&Replace";
            this.ReplaceButton.UseVisualStyleBackColor = true;
            this.ReplaceButton.Click += new System.EventHandler(this.FindOrReplace);
            // 
            // cmdFind
            // 
            this.FindButton.BackColor = System.Drawing.SystemColors.Control;
            this.FindButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.FindButton.Font = this.Font;
            this.FindButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.FindButton.Location = new System.Drawing.Point(299, 0);
            this.FindButton.Name = "FindButton";
            this.FindButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.FindButton.Size = new System.Drawing.Size(100, 23);
            this.FindButton.TabIndex = 44;
            this.FindButton.Text = "&Find";
            this.FindButton.UseVisualStyleBackColor = true;
            this.FindButton.Click += new System.EventHandler(this.FindOrReplace);
            // 
            // fraValidEntries
            // 
            this.ValidEntriesGroupBox.BackColor = System.Drawing.SystemColors.Control;
            this.ValidEntriesGroupBox.Controls.Add(this.CodeDataGridView);
            this.ValidEntriesGroupBox.Controls.Add(this.SearchPanel);
            this.ValidEntriesGroupBox.Controls.Add(this.AlertsListBox);
            this.ValidEntriesGroupBox.Controls.Add(this.CodeValueListBox);
            this.ValidEntriesGroupBox.Controls.Add(this.AlertsLabel);
            this.ValidEntriesGroupBox.Font = this.Font;
            this.ValidEntriesGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ValidEntriesGroupBox.Location = new System.Drawing.Point(726, 218);
            this.ValidEntriesGroupBox.Name = "fraValidEntries";
            this.ValidEntriesGroupBox.Padding = new System.Windows.Forms.Padding(0);
            this.ValidEntriesGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ValidEntriesGroupBox.Size = new System.Drawing.Size(252, 335);
            this.ValidEntriesGroupBox.TabIndex = 3;
            this.ValidEntriesGroupBox.TabStop = false;
            // 
            // CodeDataGridView
            // 
            this.CodeDataGridView.AllowUserToAddRows = false;
            this.CodeDataGridView.AllowUserToDeleteRows = false;
            this.CodeDataGridView.AllowUserToResizeRows = false;
            this.CodeDataGridView.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.CodeDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.CodeDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.CodeDataGridView.Location = new System.Drawing.Point(7, 276);
            this.CodeDataGridView.MultiSelect = false;
            this.CodeDataGridView.Name = "CodeDataGridView";
            this.CodeDataGridView.ReadOnly = true;
            this.CodeDataGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
            this.CodeDataGridView.RowHeadersVisible = false;
            this.CodeDataGridView.RowTemplate.Height = 18;
            this.CodeDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.CodeDataGridView.Size = new System.Drawing.Size(94, 45);
            this.CodeDataGridView.TabIndex = 29;
            this.CodeDataGridView.Visible = false;
            this.CodeDataGridView.ColumnHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.SortDataGrid);
            this.CodeDataGridView.SelectionChanged += new System.EventHandler(this.CodeDataGrid_NewRowSelected);
            // 
            // SearchPanel
            // 
            this.SearchPanel.Controls.Add(this.ListLengthBox);
            this.SearchPanel.Controls.Add(this.SearchValueTextBox);
            this.SearchPanel.Controls.Add(this.SearchLabel);
            this.SearchPanel.Location = new System.Drawing.Point(4, 9);
            this.SearchPanel.Name = "SearchPanel";
            this.SearchPanel.Size = new System.Drawing.Size(245, 69);
            this.SearchPanel.TabIndex = 29;
            // 
            // ListLengthBox
            // 
            this.ListLengthBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ListLengthBox.FormattingEnabled = true;
            this.ListLengthBox.Location = new System.Drawing.Point(2, 45);
            this.ListLengthBox.Name = "ListLengthBox";
            this.ListLengthBox.Size = new System.Drawing.Size(160, 21);
            this.ListLengthBox.TabIndex = 32;
            this.ListLengthBox.SelectedIndexChanged += new System.EventHandler(this.ListLengthChanged);
            // 
            // txtSearchValue
            // 
            this.SearchValueTextBox.AcceptsReturn = true;
            this.SearchValueTextBox.BackColor = System.Drawing.SystemColors.Window;
            this.SearchValueTextBox.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.SearchValueTextBox.Font = this.Font;
            this.SearchValueTextBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.SearchValueTextBox.Location = new System.Drawing.Point(3, 20);
            this.SearchValueTextBox.MaxLength = 0;
            this.SearchValueTextBox.Name = "txtSearchValue";
            this.SearchValueTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.SearchValueTextBox.Size = new System.Drawing.Size(239, 20);
            this.SearchValueTextBox.TabIndex = 30;
            this.SearchValueTextBox.Text = "txtSearchValue";
            this.SearchValueTextBox.TextChanged += new System.EventHandler(this.SearchValueTextBox_TextChanged);
            // 
            // lblSearch
            // 
            this.SearchLabel.BackColor = System.Drawing.SystemColors.Control;
            this.SearchLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.SearchLabel.Font = this.Font;
            this.SearchLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.SearchLabel.Location = new System.Drawing.Point(3, 4);
            this.SearchLabel.Name = "SearchLabel";
            this.SearchLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.SearchLabel.Size = new System.Drawing.Size(66, 14);
            this.SearchLabel.TabIndex = 31;
            this.SearchLabel.Text = "Search";
            // 
            // lstAlerts
            // 
            this.AlertsListBox.BackColor = System.Drawing.SystemColors.Window;
            this.AlertsListBox.Cursor = System.Windows.Forms.Cursors.Default;
            this.AlertsListBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.AlertsListBox.Location = new System.Drawing.Point(52, 129);
            this.AlertsListBox.Name = "lstAlerts";
            this.AlertsListBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AlertsListBox.Size = new System.Drawing.Size(187, 134);
            this.AlertsListBox.TabIndex = 39;
            this.AlertsListBox.Visible = false;
            // 
            // lstValueList
            // 
            this.CodeValueListBox.BackColor = System.Drawing.SystemColors.Window;
            this.CodeValueListBox.Cursor = System.Windows.Forms.Cursors.Default;
            this.CodeValueListBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.CodeValueListBox.Location = new System.Drawing.Point(7, 84);
            this.CodeValueListBox.Name = "lstValueList";
            this.CodeValueListBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.CodeValueListBox.Size = new System.Drawing.Size(187, 186);
            this.CodeValueListBox.TabIndex = 4;
            this.CodeValueListBox.MouseClick += new System.Windows.Forms.MouseEventHandler(this.CodeValueListBox_SelectedIndexChanged);
            // 
            // lblAlerts
            // 
            this.AlertsLabel.BackColor = System.Drawing.SystemColors.Control;
            this.AlertsLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.AlertsLabel.Font = this.Font;
            this.AlertsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AlertsLabel.Location = new System.Drawing.Point(196, 99);
            this.AlertsLabel.Name = "lblAlerts";
            this.AlertsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AlertsLabel.Size = new System.Drawing.Size(53, 14);
            this.AlertsLabel.TabIndex = 40;
            this.AlertsLabel.Text = "Alerts";
            // 
            // _picDataEntry
            // 
            this.DataEntryPanel.AutoScroll = true;
            this.DataEntryPanel.BackColor = System.Drawing.SystemColors.Control;
            this.DataEntryPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.DataEntryPanel.Controls.Add(this.OriginPanel);
            this.DataEntryPanel.Controls.Add(this.SelectiveAntibioticReportingGroupBox);
            this.DataEntryPanel.Controls.Add(this.DataEntryGroupBox_0);
            this.DataEntryPanel.Cursor = System.Windows.Forms.Cursors.Default;
            this.DataEntryPanel.Font = this.Font;
            this.DataEntryPanel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataEntryPanel.Location = new System.Drawing.Point(2, 1);
            this.DataEntryPanel.Name = DataEntryContainerLabel;
            this.DataEntryPanel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataEntryPanel.Size = new System.Drawing.Size(718, 526);
            this.DataEntryPanel.TabIndex = 0;
            // 
            // OriginPanel
            // 
            this.OriginPanel.Controls.Add(this.OriginLabel);
            this.OriginPanel.Controls.Add(this.OriginTypeComboBox);
            this.OriginPanel.Location = new System.Drawing.Point(8, 8);
            this.OriginPanel.Name = "OriginPanel";
            this.OriginPanel.Size = new System.Drawing.Size(703, 36);
            this.OriginPanel.TabIndex = 25;
            // 
            // lblOrigin
            // 
            this.OriginLabel.BackColor = System.Drawing.SystemColors.Control;
            this.OriginLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.OriginLabel.Font = this.Font;
            this.OriginLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OriginLabel.Location = new System.Drawing.Point(6, 7);
            this.OriginLabel.Name = "OriginLabel";
            this.OriginLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OriginLabel.Size = new System.Drawing.Size(113, 16);
            this.OriginLabel.TabIndex = 19;
            this.OriginLabel.Text = "Origin";
            // 
            // cmdOriginType
            // 
            this.OriginTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.OriginTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.OriginTypeComboBox.BackColor = System.Drawing.SystemColors.Window;
            this.OriginTypeComboBox.Cursor = System.Windows.Forms.Cursors.Default;
            this.OriginTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.OriginTypeComboBox.Font = this.Font;
            this.OriginTypeComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.OriginTypeComboBox.Location = new System.Drawing.Point(119, 5);
            this.OriginTypeComboBox.Name = "cmdOriginType";
            this.OriginTypeComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OriginTypeComboBox.Size = new System.Drawing.Size(114, 21);
            this.OriginTypeComboBox.TabIndex = 0;
            this.OriginTypeComboBox.SelectedIndexChanged += new System.EventHandler(this.OriginTypeComboBox_SelectedIndexChanged);
            // 
            // fraSelectiveAntibioticReporting
            // 
            this.SelectiveAntibioticReportingGroupBox.BackColor = System.Drawing.SystemColors.Control;
            this.SelectiveAntibioticReportingGroupBox.Controls.Add(this.IncludeAllTestedAntibioticsLabel);
            this.SelectiveAntibioticReportingGroupBox.Controls.Add(this.IncludeOrExcludeAntibioticsLabel);
            this.SelectiveAntibioticReportingGroupBox.Font = this.Font;
            this.SelectiveAntibioticReportingGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            this.SelectiveAntibioticReportingGroupBox.Location = new System.Drawing.Point(8, 461);
            this.SelectiveAntibioticReportingGroupBox.Name = "fraSelectiveAntibioticReporting";
            this.SelectiveAntibioticReportingGroupBox.Padding = new System.Windows.Forms.Padding(0);
            this.SelectiveAntibioticReportingGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.SelectiveAntibioticReportingGroupBox.Size = new System.Drawing.Size(273, 51);
            this.SelectiveAntibioticReportingGroupBox.TabIndex = 24;
            this.SelectiveAntibioticReportingGroupBox.TabStop = false;
            this.SelectiveAntibioticReportingGroupBox.Text = "Clinical reports";
            // 
            // lblIncludeAllAntibiotics
            // 
            this.IncludeAllTestedAntibioticsLabel.BackColor = System.Drawing.SystemColors.Control;
            this.IncludeAllTestedAntibioticsLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.IncludeAllTestedAntibioticsLabel.Font = this.Font;
            this.IncludeAllTestedAntibioticsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.IncludeAllTestedAntibioticsLabel.Location = new System.Drawing.Point(3, 30);
            this.IncludeAllTestedAntibioticsLabel.Name = "IncludeAllTestedAntibioticsLabel";
            this.IncludeAllTestedAntibioticsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.IncludeAllTestedAntibioticsLabel.Size = new System.Drawing.Size(267, 17);
            this.IncludeAllTestedAntibioticsLabel.TabIndex = 26;
            this.IncludeAllTestedAntibioticsLabel.Text = "<F9>  Include all tested antibiotics";
            // 
            // lblIncludeOrExcludeAntibiotics
            // 
            this.IncludeOrExcludeAntibioticsLabel.BackColor = System.Drawing.SystemColors.Control;
            this.IncludeOrExcludeAntibioticsLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.IncludeOrExcludeAntibioticsLabel.Font = this.Font;
            this.IncludeOrExcludeAntibioticsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.IncludeOrExcludeAntibioticsLabel.Location = new System.Drawing.Point(3, 13);
            this.IncludeOrExcludeAntibioticsLabel.Name = "IncludeOrExcludeAntibioticsLabel";
            this.IncludeOrExcludeAntibioticsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.IncludeOrExcludeAntibioticsLabel.Size = new System.Drawing.Size(267, 17);
            this.IncludeOrExcludeAntibioticsLabel.TabIndex = 25;
            this.IncludeOrExcludeAntibioticsLabel.Text = "<F8>  Include or exclude an antibiotic";
            // 
            // fraDataEntry
            // 
            this.DataEntryGroupBox_0.BackColor = System.Drawing.SystemColors.Control;
            this.DataEntryGroupBox_0.Controls.Add(this.AntibioticResultsPanel_2);
            this.DataEntryGroupBox_0.Controls.Add(this.AntibioticResultsPanel_1);
            this.DataEntryGroupBox_0.Controls.Add(this.EtestRadioButton);
            this.DataEntryGroupBox_0.Controls.Add(this.MicRadioButton);
            this.DataEntryGroupBox_0.Controls.Add(this.DiskRadioButton);
            this.DataEntryGroupBox_0.Controls.Add(this.AntibioticResultsPanel_0);
            this.DataEntryGroupBox_0.Controls.Add(this.DataEntryTextBox_0);
            this.DataEntryGroupBox_0.Controls.Add(this.AntibioticPanelsLabel);
            this.DataEntryGroupBox_0.Controls.Add(this.DataEntryDescriptionLabel_0);
            this.DataEntryGroupBox_0.Controls.Add(this.DataEntryLabel_0);
            this.DataEntryGroupBox_0.Font = this.Font;
            this.DataEntryGroupBox_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataEntryGroupBox_0.Location = new System.Drawing.Point(8, 50);
            this.DataEntryGroupBox_0.Name = "_fraDataEntry_0";
            this.DataEntryGroupBox_0.Padding = new System.Windows.Forms.Padding(0);
            this.DataEntryGroupBox_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataEntryGroupBox_0.Size = new System.Drawing.Size(703, 405);
            this.DataEntryGroupBox_0.TabIndex = 6;
            this.DataEntryGroupBox_0.TabStop = false;
            this.DataEntryGroupBox_0.Text = "fraDataEntry";
            // 
            // _picAntibioticResults_2
            // 
            this.AntibioticResultsPanel_2.BackColor = System.Drawing.SystemColors.Control;
            this.AntibioticResultsPanel_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.AntibioticResultsPanel_2.Cursor = System.Windows.Forms.Cursors.Default;
            this.AntibioticResultsPanel_2.Font = this.Font;
            this.AntibioticResultsPanel_2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AntibioticResultsPanel_2.Location = new System.Drawing.Point(201, 161);
            this.AntibioticResultsPanel_2.Name = "_picAntibioticResults_2";
            this.AntibioticResultsPanel_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AntibioticResultsPanel_2.Size = new System.Drawing.Size(152, 31);
            this.AntibioticResultsPanel_2.TabIndex = 9;
            // 
            // _picAntibioticResults_1
            // 
            this.AntibioticResultsPanel_1.BackColor = System.Drawing.SystemColors.Control;
            this.AntibioticResultsPanel_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.AntibioticResultsPanel_1.Cursor = System.Windows.Forms.Cursors.Default;
            this.AntibioticResultsPanel_1.Font = this.Font;
            this.AntibioticResultsPanel_1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AntibioticResultsPanel_1.Location = new System.Drawing.Point(41, 161);
            this.AntibioticResultsPanel_1.Name = "_picAntibioticResults_1";
            this.AntibioticResultsPanel_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AntibioticResultsPanel_1.Size = new System.Drawing.Size(154, 31);
            this.AntibioticResultsPanel_1.TabIndex = 10;
            // 
            // EtestRadioButton
            // 
            this.EtestRadioButton.AutoSize = true;
            this.EtestRadioButton.BackColor = System.Drawing.SystemColors.Control;
            this.EtestRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.EtestRadioButton.Font = this.Font;
            this.EtestRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.EtestRadioButton.Location = new System.Drawing.Point(323, 74);
            this.EtestRadioButton.Name = "EtestRadioButton";
            this.EtestRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.EtestRadioButton.Size = new System.Drawing.Size(49, 17);
            this.EtestRadioButton.TabIndex = 17;
            this.EtestRadioButton.TabStop = true;
            this.EtestRadioButton.Text = "&Etest";
            this.EtestRadioButton.UseVisualStyleBackColor = true;
            // 
            // MicRadioButton
            // 
            this.MicRadioButton.AutoSize = true;
            this.MicRadioButton.BackColor = System.Drawing.SystemColors.Control;
            this.MicRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.MicRadioButton.Font = this.Font;
            this.MicRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.MicRadioButton.Location = new System.Drawing.Point(171, 73);
            this.MicRadioButton.Name = "MicRadioButton";
            this.MicRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.MicRadioButton.Size = new System.Drawing.Size(44, 17);
            this.MicRadioButton.TabIndex = 16;
            this.MicRadioButton.TabStop = true;
            this.MicRadioButton.Text = "&MIC";
            this.MicRadioButton.UseVisualStyleBackColor = true;
            // 
            // DiskRadioButton
            // 
            this.DiskRadioButton.AutoSize = true;
            this.DiskRadioButton.BackColor = System.Drawing.SystemColors.Control;
            this.DiskRadioButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.DiskRadioButton.Font = this.Font;
            this.DiskRadioButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DiskRadioButton.Location = new System.Drawing.Point(14, 71);
            this.DiskRadioButton.Name = "DiskRadioButton";
            this.DiskRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DiskRadioButton.Size = new System.Drawing.Size(46, 17);
            this.DiskRadioButton.TabIndex = 15;
            this.DiskRadioButton.TabStop = true;
            this.DiskRadioButton.Text = "&Disk";
            this.DiskRadioButton.UseVisualStyleBackColor = true;
            // 
            // _picAntibioticResults_0
            // 
            this.AntibioticResultsPanel_0.BackColor = System.Drawing.SystemColors.Control;
            this.AntibioticResultsPanel_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.AntibioticResultsPanel_0.Controls.Add(this.AntibioticInterpretationLabel_0);
            this.AntibioticResultsPanel_0.Controls.Add(this.AntibioticsTextBox_0);
            this.AntibioticResultsPanel_0.Controls.Add(this.AntibioticsLabel_0);
            this.AntibioticResultsPanel_0.Cursor = System.Windows.Forms.Cursors.Default;
            this.AntibioticResultsPanel_0.Font = this.Font;
            this.AntibioticResultsPanel_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AntibioticResultsPanel_0.Location = new System.Drawing.Point(4, 96);
            this.AntibioticResultsPanel_0.Name = "_picAntibioticResults_0";
            this.AntibioticResultsPanel_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AntibioticResultsPanel_0.Size = new System.Drawing.Size(696, 32);
            this.AntibioticResultsPanel_0.TabIndex = 11;
            // 
            // _txtAntibioticInterpretation_0
            // 
            this.AntibioticInterpretationLabel_0.Location = new System.Drawing.Point(74, 7);
            this.AntibioticInterpretationLabel_0.Name = "_txtAntibioticInterpretation_0";
            this.AntibioticInterpretationLabel_0.Size = new System.Drawing.Size(62, 17);
            this.AntibioticInterpretationLabel_0.TabIndex = 15;
            this.AntibioticInterpretationLabel_0.Text = "WTNWT";
            // 
            // _txtAntibiotics_0
            // 
            this.AntibioticsTextBox_0.AcceptsReturn = true;
            this.AntibioticsTextBox_0.BackColor = System.Drawing.SystemColors.Window;
            this.AntibioticsTextBox_0.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.AntibioticsTextBox_0.Font = this.Font;
            this.AntibioticsTextBox_0.ForeColor = System.Drawing.SystemColors.WindowText;
            this.AntibioticsTextBox_0.Location = new System.Drawing.Point(32, 5);
            this.AntibioticsTextBox_0.MaxLength = 0;
            this.AntibioticsTextBox_0.Name = "_txtAntibiotics_0";
            this.AntibioticsTextBox_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AntibioticsTextBox_0.Size = new System.Drawing.Size(36, 20);
            this.AntibioticsTextBox_0.TabIndex = 12;
            this.AntibioticsTextBox_0.Visible = false;
            // 
            // _lblAntibiotics_0
            // 
            this.AntibioticsLabel_0.BackColor = System.Drawing.SystemColors.Control;
            this.AntibioticsLabel_0.Cursor = System.Windows.Forms.Cursors.Default;
            this.AntibioticsLabel_0.Font = this.Font;
            this.AntibioticsLabel_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AntibioticsLabel_0.Location = new System.Drawing.Point(0, 7);
            this.AntibioticsLabel_0.Name = "_lblAntibiotics_0";
            this.AntibioticsLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AntibioticsLabel_0.Size = new System.Drawing.Size(31, 16);
            this.AntibioticsLabel_0.TabIndex = 14;
            this.AntibioticsLabel_0.Text = "Abx";
            this.AntibioticsLabel_0.Visible = false;
            // 
            // _txtDataEntry_0
            // 
            this.DataEntryTextBox_0.AcceptsReturn = true;
            this.DataEntryTextBox_0.BackColor = System.Drawing.SystemColors.Window;
            this.DataEntryTextBox_0.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.DataEntryTextBox_0.Font = this.Font;
            this.DataEntryTextBox_0.ForeColor = System.Drawing.SystemColors.WindowText;
            this.DataEntryTextBox_0.Location = new System.Drawing.Point(178, 16);
            this.DataEntryTextBox_0.MaxLength = 0;
            this.DataEntryTextBox_0.Name = "_txtDataEntry_0";
            this.DataEntryTextBox_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataEntryTextBox_0.Size = new System.Drawing.Size(89, 20);
            this.DataEntryTextBox_0.TabIndex = 1;
            this.DataEntryTextBox_0.Text = "txtDataEntry";
            // 
            // lblAntibioticPanels
            // 
            this.AntibioticPanelsLabel.BackColor = System.Drawing.SystemColors.Control;
            this.AntibioticPanelsLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.AntibioticPanelsLabel.Font = this.Font;
            this.AntibioticPanelsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AntibioticPanelsLabel.Location = new System.Drawing.Point(8, 52);
            this.AntibioticPanelsLabel.Name = "lblAntibioticPanels";
            this.AntibioticPanelsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.AntibioticPanelsLabel.Size = new System.Drawing.Size(110, 16);
            this.AntibioticPanelsLabel.TabIndex = 22;
            this.AntibioticPanelsLabel.Text = "Antibiotic panel";
            // 
            // _lblDataEntryDescription_0
            // 
            this.DataEntryDescriptionLabel_0.BackColor = System.Drawing.SystemColors.Control;
            this.DataEntryDescriptionLabel_0.Cursor = System.Windows.Forms.Cursors.Default;
            this.DataEntryDescriptionLabel_0.Font = this.Font;
            this.DataEntryDescriptionLabel_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataEntryDescriptionLabel_0.Location = new System.Drawing.Point(283, 16);
            this.DataEntryDescriptionLabel_0.Name = "_lblDataEntryDescription_0";
            this.DataEntryDescriptionLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataEntryDescriptionLabel_0.Size = new System.Drawing.Size(214, 16);
            this.DataEntryDescriptionLabel_0.TabIndex = 20;
            this.DataEntryDescriptionLabel_0.Text = "lblDataEntryDescription";
            // 
            // _lblDataEntry_0
            // 
            this.DataEntryLabel_0.BackColor = System.Drawing.SystemColors.Control;
            this.DataEntryLabel_0.Cursor = System.Windows.Forms.Cursors.Default;
            this.DataEntryLabel_0.Font = this.Font;
            this.DataEntryLabel_0.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataEntryLabel_0.Location = new System.Drawing.Point(7, 17);
            this.DataEntryLabel_0.Name = "_lblDataEntry_0";
            this.DataEntryLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataEntryLabel_0.Size = new System.Drawing.Size(135, 15);
            this.DataEntryLabel_0.TabIndex = 8;
            this.DataEntryLabel_0.Text = "lblDataEntry";
            // 
            // IsolateDisplayGrid
            // 
            this.IsolateDisplayGrid.AllowUserToAddRows = false;
            this.IsolateDisplayGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.IsolateDisplayGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.IsolateDisplayGrid.Location = new System.Drawing.Point(971, 66);
            this.IsolateDisplayGrid.Name = "IsolateDisplayGrid";
            this.IsolateDisplayGrid.RowTemplate.Height = 24;
            this.IsolateDisplayGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.IsolateDisplayGrid.Size = new System.Drawing.Size(101, 108);
            this.IsolateDisplayGrid.TabIndex = 27;
            this.IsolateDisplayGrid.Visible = false;
            this.IsolateDisplayGrid.CellEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.IsolateDisplayGrid_CellEnter);
            this.IsolateDisplayGrid.CellLeave += new System.Windows.Forms.DataGridViewCellEventHandler(this.IsolateDisplayGrid_CellLeave);
            this.IsolateDisplayGrid.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.IsolateDisplayGrid_CellValueChanged);
            this.IsolateDisplayGrid.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.IsolateDisplayGrid_DataErrorHandler);
            // 
            // DataEntryForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(1084, 566);
            this.Controls.Add(this.IsolateDisplayGrid);
            this.Controls.Add(this.AntibioticPanelsComboBox);
            this.Controls.Add(this.DataEntryCommandsPanel_0);
            this.Controls.Add(this.DataEntryCommandsPanel_1);
            this.Controls.Add(this.DataEntryPanel);
            this.Controls.Add(this.ValidEntriesGroupBox);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.DoubleBuffered = true;
            this.Font = this.Font;
            this.KeyPreview = true;
            this.Location = new System.Drawing.Point(45, 39);
            this.MinimumSize = new System.Drawing.Size(1100, 513);
            this.Name = ModuleName;
            this.ShowIcon = false;
            this.Text = "Data entry";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.FrmDataEntry_FormClosed);
            this.Load += new System.EventHandler(this.LoadHandler);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.DataEntryTextBox_KeyDown);
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.DataEntryTextBoxes_KeyPress);
            this.Resize += new System.EventHandler(this.DataEntryForm_Resize);
            this.DataEntryCommandsPanel_0.ResumeLayout(false);
            this.DataEntryCommandsPanel_1.ResumeLayout(false);
            this.ValidEntriesGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.CodeDataGridView)).EndInit();
            this.SearchPanel.ResumeLayout(false);
            this.SearchPanel.PerformLayout();
            this.DataEntryPanel.ResumeLayout(false);
            this.OriginPanel.ResumeLayout(false);
            this.SelectiveAntibioticReportingGroupBox.ResumeLayout(false);
            this.DataEntryGroupBox_0.ResumeLayout(false);
            this.DataEntryGroupBox_0.PerformLayout();
            this.AntibioticResultsPanel_0.ResumeLayout(false);
            this.AntibioticResultsPanel_0.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.IsolateDisplayGrid)).EndInit();
            this.ResumeLayout(false);

		}
	}
}
