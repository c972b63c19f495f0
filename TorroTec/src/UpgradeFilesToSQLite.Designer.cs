using System;
using System.Windows.Forms;
using TorroTec.Properties.Resources;

namespace TorroTec
{
	partial class UpgradeFilesToSQLite
	{
		#region Control Names

		internal Button DataFilesButton;
		internal DoubleBufferedDataGridView SelectedFilesDataGrid;
		internal Button BeginConversionButton;
		internal Button Cancel_Button;
		internal RadioButton DoNotMoveTheOriginalFilesRadioButton;
		internal RadioButton MoveTheOriginalFilesToBackupFoldersRadioButton;
		internal ProgressBar FileConversionProgressBar;
		internal Label ConversionProgressMessageLabel;
		internal Label SQLiteTopInfoLabel;
		internal LinkLabel SQLitePageLinkLabel;
		internal FlowLayoutPanel InformationFlowPanel;
		internal Label YouCanUseTheOptionsBelowLabel;
		internal Label YouCanChooseDataFromMultipleFoldersLabel;

		#endregion

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UpgradeFilesToSQLite));
			this.DataFilesButton = new System.Windows.Forms.Button();
			this.DataFilesButton.Click += new System.EventHandler(this.DataFilesButton_Click);
			this.SelectedFilesDataGrid = new TorroTec.DoubleBufferedDataGridView();
			this.SelectedFilesDataGrid.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.OutputFileNameChanged);
			this.SelectedFilesDataGrid.Resize += new System.EventHandler(this.GridResize);
			this.BeginConversionButton = new System.Windows.Forms.Button();
			this.BeginConversionButton.Click += new System.EventHandler(this.BeginConversionButton_Click);
			this.Cancel_Button = new System.Windows.Forms.Button();
			this.DoNotMoveTheOriginalFilesRadioButton = new System.Windows.Forms.RadioButton();
			this.MoveTheOriginalFilesToBackupFoldersRadioButton = new System.Windows.Forms.RadioButton();
			this.FileConversionProgressBar = new System.Windows.Forms.ProgressBar();
			this.ConversionProgressMessageLabel = new System.Windows.Forms.Label();
			this.SQLiteTopInfoLabel = new System.Windows.Forms.Label();
			this.SQLitePageLinkLabel = new System.Windows.Forms.LinkLabel();
			this.SQLitePageLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.SQLitePageLinkLabel_LinkClicked);
			this.InformationFlowPanel = new System.Windows.Forms.FlowLayoutPanel();
			this.YouCanUseTheOptionsBelowLabel = new System.Windows.Forms.Label();
			this.YouCanChooseDataFromMultipleFoldersLabel = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.SelectedFilesDataGrid)).BeginInit();
			this.InformationFlowPanel.SuspendLayout();
			this.SuspendLayout();
			// 
			// DataFilesButton
			// 
			this.DataFilesButton.Location = new System.Drawing.Point(12, 203);
			this.DataFilesButton.Name = "DataFilesButton";
			this.DataFilesButton.Size = new System.Drawing.Size(186, 23);
			this.DataFilesButton.TabIndex = 2;
			this.DataFilesButton.Text = "Data files";
			this.DataFilesButton.UseVisualStyleBackColor = true;
			// 
			// SelectedFilesDataGrid
			// 
			this.SelectedFilesDataGrid.AllowUserToAddRows = false;
			this.SelectedFilesDataGrid.AllowUserToDeleteRows = false;
			this.SelectedFilesDataGrid.AllowUserToResizeRows = false;
			this.SelectedFilesDataGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
						| System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.SelectedFilesDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.SelectedFilesDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
			this.SelectedFilesDataGrid.Location = new System.Drawing.Point(12, 232);
			this.SelectedFilesDataGrid.Name = "SelectedFilesDataGrid";
			this.SelectedFilesDataGrid.RowHeadersVisible = false;
			this.SelectedFilesDataGrid.Size = new System.Drawing.Size(670, 185);
			this.SelectedFilesDataGrid.TabIndex = 3;
			// 
			// BeginConversionButton
			// 
			this.BeginConversionButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.BeginConversionButton.Location = new System.Drawing.Point(359, 423);
			this.BeginConversionButton.Name = "BeginConversionButton";
			this.BeginConversionButton.Size = new System.Drawing.Size(172, 23);
			this.BeginConversionButton.TabIndex = 4;
			this.BeginConversionButton.Text = "Begin conversion";
			this.BeginConversionButton.UseVisualStyleBackColor = true;
			// 
			// Cancel_Button
			// 
			this.Cancel_Button.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.Cancel_Button.Location = new System.Drawing.Point(537, 423);
			this.Cancel_Button.Name = "Cancel_Button";
			this.Cancel_Button.Size = new System.Drawing.Size(145, 23);
			this.Cancel_Button.TabIndex = 5;
			this.Cancel_Button.Text = "Cancel";
			this.Cancel_Button.UseVisualStyleBackColor = true;
			// 
			// DoNotMoveTheOriginalFilesRadioButton
			// 
			this.DoNotMoveTheOriginalFilesRadioButton.AutoSize = true;
			this.DoNotMoveTheOriginalFilesRadioButton.Location = new System.Drawing.Point(12, 180);
			this.DoNotMoveTheOriginalFilesRadioButton.Name = "DoNotMoveTheOriginalFilesRadioButton";
			this.DoNotMoveTheOriginalFilesRadioButton.Size = new System.Drawing.Size(164, 17);
			this.DoNotMoveTheOriginalFilesRadioButton.TabIndex = 1;
			this.DoNotMoveTheOriginalFilesRadioButton.Text = "Do not move the original files.";
			this.DoNotMoveTheOriginalFilesRadioButton.UseVisualStyleBackColor = true;
			// 
			// MoveTheOriginalFilesToBackupFoldersRadioButton
			// 
			this.MoveTheOriginalFilesToBackupFoldersRadioButton.AutoSize = true;
			this.MoveTheOriginalFilesToBackupFoldersRadioButton.Checked = true;
			this.MoveTheOriginalFilesToBackupFoldersRadioButton.Location = new System.Drawing.Point(12, 157);
			this.MoveTheOriginalFilesToBackupFoldersRadioButton.Name = "MoveTheOriginalFilesToBackupFoldersRadioButton";
			this.MoveTheOriginalFilesToBackupFoldersRadioButton.Size = new System.Drawing.Size(215, 17);
			this.MoveTheOriginalFilesToBackupFoldersRadioButton.TabIndex = 0;
			this.MoveTheOriginalFilesToBackupFoldersRadioButton.TabStop = true;
			this.MoveTheOriginalFilesToBackupFoldersRadioButton.Text = "Move the original files to backup folders.";
			this.MoveTheOriginalFilesToBackupFoldersRadioButton.UseVisualStyleBackColor = true;
			// 
			// FileConversionProgressBar
			// 
			this.FileConversionProgressBar.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.FileConversionProgressBar.Location = new System.Drawing.Point(12, 423);
			this.FileConversionProgressBar.Name = "FileConversionProgressBar";
			this.FileConversionProgressBar.Size = new System.Drawing.Size(82, 23);
			this.FileConversionProgressBar.TabIndex = 6;
			this.FileConversionProgressBar.Visible = false;
			// 
			// ConversionProgressMessageLabel
			// 
			this.ConversionProgressMessageLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.ConversionProgressMessageLabel.AutoSize = true;
			this.ConversionProgressMessageLabel.Location = new System.Drawing.Point(100, 428);
			this.ConversionProgressMessageLabel.Name = "ConversionProgressMessageLabel";
			this.ConversionProgressMessageLabel.Size = new System.Drawing.Size(21, 13);
			this.ConversionProgressMessageLabel.TabIndex = 7;
			this.ConversionProgressMessageLabel.Text = "0%";
			this.ConversionProgressMessageLabel.Visible = false;
			// 
			// SQLiteTopInfoLabel
			// 
			this.SQLiteTopInfoLabel.AutoSize = true;
			this.SQLiteTopInfoLabel.Location = new System.Drawing.Point(3, 3);
			this.SQLiteTopInfoLabel.Margin = new System.Windows.Forms.Padding(3, 3, 3, 6);
			this.SQLiteTopInfoLabel.Name = "SQLiteTopInfoLabel";
			this.SQLiteTopInfoLabel.Size = new System.Drawing.Size(645, 39);
			this.SQLiteTopInfoLabel.TabIndex = 8;
			this.SQLiteTopInfoLabel.Text = "For many years, CALNEVIO has...";
			// 
			// SQLitePageLinkLabel
			// 
			this.SQLitePageLinkLabel.AutoSize = true;
			this.SQLitePageLinkLabel.Location = new System.Drawing.Point(3, 48);
			this.SQLitePageLinkLabel.Margin = new System.Windows.Forms.Padding(3, 0, 3, 10);
			this.SQLitePageLinkLabel.Name = "SQLitePageLinkLabel";
			this.SQLitePageLinkLabel.Size = new System.Drawing.Size(169, 13);
			this.SQLitePageLinkLabel.TabIndex = 10;
			this.SQLitePageLinkLabel.TabStop = true;
			this.SQLitePageLinkLabel.Text = "https://datafiles.example/SQLite.html";
			// 
			// InformationFlowPanel
			// 
			this.InformationFlowPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
						| System.Windows.Forms.AnchorStyles.Right)));
			this.InformationFlowPanel.Controls.Add(this.SQLiteTopInfoLabel);
			this.InformationFlowPanel.Controls.Add(this.SQLitePageLinkLabel);
			this.InformationFlowPanel.Controls.Add(this.YouCanUseTheOptionsBelowLabel);
			this.InformationFlowPanel.Controls.Add(this.YouCanChooseDataFromMultipleFoldersLabel);
			this.InformationFlowPanel.FlowDirection = System.Windows.Forms.FlowDirection.TopDown;
			this.InformationFlowPanel.Location = new System.Drawing.Point(12, 12);
			this.InformationFlowPanel.Name = "InformationFlowPanel";
			this.InformationFlowPanel.Size = new System.Drawing.Size(670, 139);
			this.InformationFlowPanel.TabIndex = 12;
			// 
			// YouCanUseTheOptionsBelowLabel
			// 
			this.YouCanUseTheOptionsBelowLabel.AutoSize = true;
			this.YouCanUseTheOptionsBelowLabel.Location = new System.Drawing.Point(3, 71);
			this.YouCanUseTheOptionsBelowLabel.Margin = new System.Windows.Forms.Padding(3, 0, 3, 3);
			this.YouCanUseTheOptionsBelowLabel.Name = "YouCanUseTheOptionsBelowLabel";
			this.YouCanUseTheOptionsBelowLabel.Size = new System.Drawing.Size(510, 13);
			this.YouCanUseTheOptionsBelowLabel.TabIndex = 11;
			this.YouCanUseTheOptionsBelowLabel.Text = "You can use the below options to convert your existing CALNEVIO dBASE files to the n" +
    "ew SQLite structure.";
			// 
			// YouCanChooseDataFromMultipleFoldersLabel
			// 
			this.YouCanChooseDataFromMultipleFoldersLabel.AutoSize = true;
			this.YouCanChooseDataFromMultipleFoldersLabel.Location = new System.Drawing.Point(3, 87);
			this.YouCanChooseDataFromMultipleFoldersLabel.Name = "YouCanChooseDataFromMultipleFoldersLabel";
			this.YouCanChooseDataFromMultipleFoldersLabel.Size = new System.Drawing.Size(303, 13);
			this.YouCanChooseDataFromMultipleFoldersLabel.TabIndex = 12;
			this.YouCanChooseDataFromMultipleFoldersLabel.Text = "You can choose data files from one folder or from many folders.";
			// 
			// UpgradeFilesToSQLite
			// 
			this.CancelButton = this.Cancel_Button;
			this.ClientSize = new System.Drawing.Size(694, 458);
			this.Controls.Add(this.InformationFlowPanel);
			this.Controls.Add(this.ConversionProgressMessageLabel);
			this.Controls.Add(this.FileConversionProgressBar);
			this.Controls.Add(this.MoveTheOriginalFilesToBackupFoldersRadioButton);
			this.Controls.Add(this.DoNotMoveTheOriginalFilesRadioButton);
			this.Controls.Add(this.Cancel_Button);
			this.Controls.Add(this.BeginConversionButton);
			this.Controls.Add(this.SelectedFilesDataGrid);
			this.Controls.Add(this.DataFilesButton);
			this.MinimumSize = new System.Drawing.Size(563, 390);
			this.Name = "UpgradeFilesToSQLite";
			this.Text = "Update data files to SQLite";
			((System.ComponentModel.ISupportInitialize)(this.SelectedFilesDataGrid)).EndInit();
			this.InformationFlowPanel.ResumeLayout(false);
			this.InformationFlowPanel.PerformLayout();
			this.Load += new System.EventHandler(this.LoadForm);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormClosingHandler);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		protected override void ApplyTranslations()
		{
			Text = TorroTec_Resources.Resources.UpdateDataFilesToSQLite;

			MoveTheOriginalFilesToBackupFoldersRadioButton.Text = TorroTec_Resources.Resources.MoveTheOriginalFilesToBackupFolders;
			DoNotMoveTheOriginalFilesRadioButton.Text = TorroTec_Resources.Resources.DoNotMoveTheOriginalFiles;
			DataFilesButton.Text = TorroTec_Resources.Resources.DataFiles1;
			BeginConversionButton.Text = TorroTec_Resources.Resources.BeginConversion1;
			Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
			SQLitePageLinkLabel.Text = NonTranslatedResources.WHONETSQLitePageLink;
			var link = new LinkLabel.Link(0, NonTranslatedResources.WHONETSQLitePageLink.Length, NonTranslatedResources.WHONETSQLitePageLink);
			SQLitePageLinkLabel.Links.Add(link);
			SQLiteTopInfoLabel.Text = TorroTec_Resources.Resources.ForManyYearsCalnevioHasUsedASimpleFileStructure;
			YouCanChooseDataFromMultipleFoldersLabel.Text = TorroTec_Resources.Resources.YouCanChooseDataFilesFromOneFolderOrFromManyFolders;
			YouCanUseTheOptionsBelowLabel.Text = TorroTec_Resources.Resources.YouCanUseTheBelowOptionsToConvertYourExisting;
		}
	}
}
