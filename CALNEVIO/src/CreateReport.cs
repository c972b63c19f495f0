/*
 * Lets the user build a report file as an ordered list of components: macro files, other report
 * files and a built-in CDC NHSN entry. LoadForm sets the mode and, when editing, reads the
 * existing components; it must run before the form is shown, because the Load handler then fills
 * both lists from that state. The left list is rebuilt from the category combo and the current
 * folder and mirrors _reportComponent, while the right list mirrors _reportComponentsSelected.
 * Both arrays keep an unused slot at index 0, so list position i is array index i + 1. Every edit
 * sets _reportFileChanges, saving clears it, and Exit checks it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;
using static CALNEVIO.modAnalysisRoutines;
using static CALNEVIO.modMiscellaneous;
using static CALNEVIO.modConfigurationRoutines;
namespace CALNEVIO
{
	/// <summary>
	/// Any code that adds, removes or reorders items in either ListBox must make the same change to
	/// its array at index + 1, or later lookups will pick the wrong component.
	/// </summary>
	internal class CreateReport : FormTemplate
	{
		public TextBox ReportNameTextBox;
		public Label ReportFileNameLabel;
		public Label ReportNameLabel;
		public GroupBox fraComponents;

		public ComboBox cmbReportComponents;
		public ListBox lstReportComponents;

		public Label SelectLabel;

		public Button MoveRightArrowButton;
		public Button MoveLeftArrowButton;
		public GroupBox fraReport;
		public Button MoveUpButton;
		public Button MoveDownButton;
		public ListBox lstReportComponentsSelected;
		public Label lblReportComponentSelectedFilename;
		public Button ExitButton;
		private string _reportFunction;
		
		public Button DeleteButton;
		public Button EditButton;
		public Button BrowseButton;
		public Button CopyButton;
		public Button SaveButton;
		public Button SaveAsButton;
		internal Label ReportPathLabel;
		
		/// <summary>
		/// The report being edited. Its FilePath keeps a trailing separator, so FilePath + FileName
		/// gives the full path used when writing.
		/// </summary>
		private FileNameInfo _quickAnalysisReportFile;
		/// <summary>
		/// Set by every list or name edit and cleared only after a successful write; Exit uses it
		/// to ask about saving and to tell whether a save went through.
		/// </summary>
		private bool _reportFileChanges;
		private string _reportName;
		/// <summary>
		/// The folder shown on the left. It also sets the Save dialog's starting folder and changes
		/// when Browse picks a new folder.
		/// </summary>
		private string _currentReportComponentPath;
		/// <summary>
		/// Parallel to lstReportComponents; slot 0 is a placeholder and is recreated on every
		/// refresh.
		/// </summary>
		private ReportComponent[] _reportComponent;
		/// <summary>
		/// Parallel to lstReportComponentsSelected; slot 0 is a placeholder. This array's order is
		/// the order written to the report file.
		/// </summary>
		private ReportComponent[] _reportComponentsSelected;
		/// <summary>
		/// Passed by reference to ReadRunReport together with the selected components when an
		/// existing report is opened.
		/// </summary>
		private bool[] _reportComponentsSelectedFound;

		/// <summary>
		/// Designer layout. Move up and Move down share one Click handler, MoveButtonClicked, which
		/// tells them apart by sender.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.ReportNameTextBox = new TextBox();
			this.ReportFileNameLabel = new Label();
			this.ReportNameLabel = new Label();
			this.fraComponents = new GroupBox();
			this.CopyButton = new Button();
			this.DeleteButton = new Button();
			this.EditButton = new Button();
			this.cmbReportComponents = new ComboBox();
			this.lstReportComponents = new ListBox();
			this.SelectLabel = new Label();
			this.BrowseButton = new Button();
			this.MoveRightArrowButton = new Button();
			this.MoveLeftArrowButton = new Button();
			this.fraReport = new GroupBox();
			this.MoveUpButton = new Button();
			this.MoveDownButton = new Button();
			this.lstReportComponentsSelected = new ListBox();
			this.lblReportComponentSelectedFilename = new Label();
			this.ExitButton = new Button();
			this.SaveButton = new Button();
			this.SaveAsButton = new Button();
			this.ReportPathLabel = new Label();
			this.fraComponents.SuspendLayout();
			this.fraReport.SuspendLayout();
			this.SuspendLayout();
			// 
			// ReportNameTextBox
			// 
			this.ReportNameTextBox.AcceptsReturn = true;
			this.ReportNameTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.ReportNameTextBox.BackColor = SystemColors.Window;
			this.ReportNameTextBox.Cursor = Cursors.IBeam;
			this.ReportNameTextBox.Font = this.Font;
			this.ReportNameTextBox.ForeColor = SystemColors.WindowText;
			this.ReportNameTextBox.Location = new Point(100, 4);
			this.ReportNameTextBox.Margin = new Padding(2);
			this.ReportNameTextBox.MaxLength = 0;
			this.ReportNameTextBox.Name = "ReportNameTextBox";
			this.ReportNameTextBox.RightToLeft = RightToLeft.No;
			this.ReportNameTextBox.Size = new Size(597, 20);
			this.ReportNameTextBox.TabIndex = 0;
			this.ReportNameTextBox.TextChanged += new EventHandler(this.txtReportName_TextChanged);
			// 
			// ReportFileNameLabel
			// 
			this.ReportFileNameLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.ReportFileNameLabel.BackColor = SystemColors.Control;
			this.ReportFileNameLabel.Cursor = Cursors.Default;
			this.ReportFileNameLabel.Font = this.Font;
			this.ReportFileNameLabel.ForeColor = SystemColors.ControlText;
			this.ReportFileNameLabel.Location = new Point(12, 24);
			this.ReportFileNameLabel.Margin = new Padding(2, 0, 2, 0);
			this.ReportFileNameLabel.Name = "ReportFileNameLabel";
			this.ReportFileNameLabel.RightToLeft = RightToLeft.No;
			this.ReportFileNameLabel.Size = new Size(685, 20);
			this.ReportFileNameLabel.TabIndex = 5;
			this.ReportFileNameLabel.Text = "Report file name";
			// 
			// ReportNameLabel
			// 
			this.ReportNameLabel.BackColor = SystemColors.Control;
			this.ReportNameLabel.Cursor = Cursors.Default;
			this.ReportNameLabel.Font = this.Font;
			this.ReportNameLabel.ForeColor = SystemColors.ControlText;
			this.ReportNameLabel.Location = new Point(12, 6);
			this.ReportNameLabel.Margin = new Padding(2, 0, 2, 0);
			this.ReportNameLabel.Name = "ReportNameLabel";
			this.ReportNameLabel.RightToLeft = RightToLeft.No;
			this.ReportNameLabel.Size = new Size(89, 19);
			this.ReportNameLabel.TabIndex = 3;
			this.ReportNameLabel.Text = "Report name";
			// 
			// fraComponents
			// 
			this.fraComponents.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
			this.fraComponents.BackColor = SystemColors.Control;
			this.fraComponents.Controls.Add(this.CopyButton);
			this.fraComponents.Controls.Add(this.DeleteButton);
			this.fraComponents.Controls.Add(this.EditButton);
			this.fraComponents.Controls.Add(this.cmbReportComponents);
			this.fraComponents.Controls.Add(this.lstReportComponents);
			this.fraComponents.Controls.Add(this.SelectLabel);
			this.fraComponents.Font = this.Font;
			this.fraComponents.ForeColor = SystemColors.ControlText;
			this.fraComponents.Location = new Point(11, 46);
			this.fraComponents.Margin = new Padding(2);
			this.fraComponents.Name = "fraComponents";
			this.fraComponents.Padding = new Padding(0);
			this.fraComponents.RightToLeft = RightToLeft.No;
			this.fraComponents.Size = new Size(291, 385);
			this.fraComponents.TabIndex = 1;
			this.fraComponents.TabStop = false;
			this.fraComponents.Text = "fraComponents";
			// 
			// CopyButton
			// 
			this.CopyButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.CopyButton.BackColor = SystemColors.Control;
			this.CopyButton.Cursor = Cursors.Default;
			this.CopyButton.Font = this.Font;
			this.CopyButton.ForeColor = SystemColors.ControlText;
			this.CopyButton.Location = new Point(195, 15);
			this.CopyButton.Margin = new Padding(2);
			this.CopyButton.Name = "CopyButton";
			this.CopyButton.RightToLeft = RightToLeft.No;
			this.CopyButton.Size = new Size(94, 25);
			this.CopyButton.TabIndex = 2;
			this.CopyButton.Text = "&Copy";
			this.CopyButton.UseVisualStyleBackColor = true;
			this.CopyButton.Click += new EventHandler(this.cmdCopy_Click);
			// 
			// DeleteButton
			// 
			this.DeleteButton.Anchor = AnchorStyles.Top | AnchorStyles.Left;
			this.DeleteButton.BackColor = SystemColors.Control;
			this.DeleteButton.Cursor = Cursors.Default;
			this.DeleteButton.Font = this.Font;
			this.DeleteButton.ForeColor = SystemColors.ControlText;
			this.DeleteButton.Location = new Point(101, 15);
			this.DeleteButton.Margin = new Padding(2);
			this.DeleteButton.Name = "DeleteButton";
			this.DeleteButton.RightToLeft = RightToLeft.No;
			this.DeleteButton.Size = new Size(90, 25);
			this.DeleteButton.TabIndex = 1;
			this.DeleteButton.Text = "&Delete";
			this.DeleteButton.UseVisualStyleBackColor = true;
			this.DeleteButton.Click += new EventHandler(this.cmdDelete_Click);
			// 
			// EditButton
			// 
			this.EditButton.BackColor = SystemColors.Control;
			this.EditButton.Cursor = Cursors.Default;
			this.EditButton.Font = this.Font;
			this.EditButton.ForeColor = SystemColors.ControlText;
			this.EditButton.Location = new Point(2, 15);
			this.EditButton.Margin = new Padding(2);
			this.EditButton.Name = "EditButton";
			this.EditButton.RightToLeft = RightToLeft.No;
			this.EditButton.Size = new Size(95, 25);
			this.EditButton.TabIndex = 0;
			this.EditButton.Text = "&Edit";
			this.EditButton.UseVisualStyleBackColor = true;
			this.EditButton.Click += new EventHandler(this.cmdEdit_Click);
			// 
			// cmbReportComponents
			// 
			this.cmbReportComponents.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.cmbReportComponents.AutoCompleteMode = AutoCompleteMode.Suggest;
			this.cmbReportComponents.AutoCompleteSource = AutoCompleteSource.ListItems;
			this.cmbReportComponents.BackColor = SystemColors.Window;
			this.cmbReportComponents.Cursor = Cursors.Default;
			this.cmbReportComponents.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cmbReportComponents.Font = this.Font;
			this.cmbReportComponents.ForeColor = SystemColors.WindowText;
			this.cmbReportComponents.Location = new Point(101, 43);
			this.cmbReportComponents.Margin = new Padding(2);
			this.cmbReportComponents.Name = "cmbReportComponents";
			this.cmbReportComponents.RightToLeft = RightToLeft.No;
			this.cmbReportComponents.Size = new Size(188, 21);
			this.cmbReportComponents.TabIndex = 3;
			this.cmbReportComponents.SelectedIndexChanged += new EventHandler(this.cmbReportComponents_SelectedIndexChanged);
			// 
			// lstReportComponents
			// 
			this.lstReportComponents.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.lstReportComponents.BackColor = SystemColors.Window;
			this.lstReportComponents.Cursor = Cursors.Default;
			this.lstReportComponents.Font = this.Font;
			this.lstReportComponents.ForeColor = SystemColors.WindowText;
			this.lstReportComponents.Location = new Point(2, 73);
			this.lstReportComponents.Margin = new Padding(2);
			this.lstReportComponents.Name = "lstReportComponents";
			this.lstReportComponents.RightToLeft = RightToLeft.No;
			this.lstReportComponents.SelectionMode = SelectionMode.MultiExtended;
			this.lstReportComponents.Size = new Size(287, 303);
			this.lstReportComponents.TabIndex = 4;
			this.lstReportComponents.DoubleClick += new EventHandler(this.lstReportComponents_DoubleClick);
			// 
			// SelectLabel
			// 
			this.SelectLabel.BackColor = SystemColors.Control;
			this.SelectLabel.Cursor = Cursors.Default;
			this.SelectLabel.Font = this.Font;
			this.SelectLabel.ForeColor = SystemColors.ControlText;
			this.SelectLabel.Location = new Point(2, 46);
			this.SelectLabel.Margin = new Padding(2, 0, 2, 0);
			this.SelectLabel.Name = "SelectLabel";
			this.SelectLabel.RightToLeft = RightToLeft.No;
			this.SelectLabel.Size = new Size(95, 17);
			this.SelectLabel.TabIndex = 7;
			this.SelectLabel.Text = "&Select";
			// 
			// BrowseButton
			// 
			this.BrowseButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			this.BrowseButton.BackColor = SystemColors.Control;
			this.BrowseButton.Cursor = Cursors.Default;
			this.BrowseButton.Font = this.Font;
			this.BrowseButton.ForeColor = SystemColors.ControlText;
			this.BrowseButton.Location = new Point(11, 435);
			this.BrowseButton.Margin = new Padding(2);
			this.BrowseButton.Name = "BrowseButton";
			this.BrowseButton.RightToLeft = RightToLeft.No;
			this.BrowseButton.Size = new Size(85, 28);
			this.BrowseButton.TabIndex = 5;
			this.BrowseButton.Text = "&Browse";
			this.BrowseButton.UseVisualStyleBackColor = true;
			this.BrowseButton.Click += new EventHandler(this.cmdBrowse_Click);
			// 
			// MoveRightArrowButton
			// 
			this.MoveRightArrowButton.BackColor = SystemColors.Control;
			this.MoveRightArrowButton.Cursor = Cursors.Default;
			this.MoveRightArrowButton.Font = this.Font;
			this.MoveRightArrowButton.ForeColor = SystemColors.ControlText;
			this.MoveRightArrowButton.Location = new Point(306, 190);
			this.MoveRightArrowButton.Margin = new Padding(2);
			this.MoveRightArrowButton.Name = "MoveRightArrowButton";
			this.MoveRightArrowButton.RightToLeft = RightToLeft.No;
			this.MoveRightArrowButton.Size = new Size(48, 28);
			this.MoveRightArrowButton.TabIndex = 2;
			this.MoveRightArrowButton.Text = "-->";
			this.MoveRightArrowButton.UseVisualStyleBackColor = true;
			this.MoveRightArrowButton.Click += new EventHandler(this.cmdMoveRight_Click);
			// 
			// MoveLeftArrowButton
			// 
			this.MoveLeftArrowButton.BackColor = SystemColors.Control;
			this.MoveLeftArrowButton.Cursor = Cursors.Default;
			this.MoveLeftArrowButton.Font = this.Font;
			this.MoveLeftArrowButton.ForeColor = SystemColors.ControlText;
			this.MoveLeftArrowButton.Location = new Point(306, 222);
			this.MoveLeftArrowButton.Margin = new Padding(2);
			this.MoveLeftArrowButton.Name = "MoveLeftArrowButton";
			this.MoveLeftArrowButton.RightToLeft = RightToLeft.No;
			this.MoveLeftArrowButton.Size = new Size(48, 29);
			this.MoveLeftArrowButton.TabIndex = 3;
			this.MoveLeftArrowButton.Text = "<--";
			this.MoveLeftArrowButton.UseVisualStyleBackColor = true;
			this.MoveLeftArrowButton.Click += new EventHandler(this.cmdMoveLeft_Click);
			// 
			// fraReport
			// 
			this.fraReport.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.fraReport.BackColor = SystemColors.Control;
			this.fraReport.Controls.Add(this.MoveUpButton);
			this.fraReport.Controls.Add(this.MoveDownButton);
			this.fraReport.Controls.Add(this.lstReportComponentsSelected);
			this.fraReport.Controls.Add(this.lblReportComponentSelectedFilename);
			this.fraReport.Font = this.Font;
			this.fraReport.ForeColor = SystemColors.ControlText;
			this.fraReport.Location = new Point(358, 46);
			this.fraReport.Margin = new Padding(2);
			this.fraReport.Name = "fraReport";
			this.fraReport.Padding = new Padding(0);
			this.fraReport.RightToLeft = RightToLeft.No;
			this.fraReport.Size = new Size(339, 385);
			this.fraReport.TabIndex = 4;
			this.fraReport.TabStop = false;
			this.fraReport.Text = "fraReport";
			// 
			// MoveUpButton
			// 
			this.MoveUpButton.BackColor = SystemColors.Control;
			this.MoveUpButton.Cursor = Cursors.Default;
			this.MoveUpButton.Font = this.Font;
			this.MoveUpButton.ForeColor = SystemColors.ControlText;
			this.MoveUpButton.Location = new Point(2, 13);
			this.MoveUpButton.Margin = new Padding(2);
			this.MoveUpButton.Name = "MoveUpButton";
			this.MoveUpButton.RightToLeft = RightToLeft.No;
			this.MoveUpButton.Size = new Size(145, 27);
			this.MoveUpButton.TabIndex = 0;
			this.MoveUpButton.Text = "Move &up";
			this.MoveUpButton.UseVisualStyleBackColor = true;
			this.MoveUpButton.Click += new EventHandler(this.MoveButtonClicked);
			// 
			// MoveDownButton
			// 
			this.MoveDownButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.MoveDownButton.BackColor = SystemColors.Control;
			this.MoveDownButton.Cursor = Cursors.Default;
			this.MoveDownButton.Font = this.Font;
			this.MoveDownButton.ForeColor = SystemColors.ControlText;
			this.MoveDownButton.Location = new Point(192, 13);
			this.MoveDownButton.Margin = new Padding(2);
			this.MoveDownButton.Name = "MoveDownButton";
			this.MoveDownButton.RightToLeft = RightToLeft.No;
			this.MoveDownButton.Size = new Size(145, 27);
			this.MoveDownButton.TabIndex = 1;
			this.MoveDownButton.Text = "Move do&wn";
			this.MoveDownButton.UseVisualStyleBackColor = true;
			this.MoveDownButton.Click += new EventHandler(this.MoveButtonClicked);
			// 
			// lstReportComponentsSelected
			// 
			this.lstReportComponentsSelected.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.lstReportComponentsSelected.BackColor = SystemColors.Window;
			this.lstReportComponentsSelected.Cursor = Cursors.Default;
			this.lstReportComponentsSelected.Font = this.Font;
			this.lstReportComponentsSelected.ForeColor = SystemColors.WindowText;
			this.lstReportComponentsSelected.Location = new Point(2, 73);
			this.lstReportComponentsSelected.Margin = new Padding(2);
			this.lstReportComponentsSelected.Name = "lstReportComponentsSelected";
			this.lstReportComponentsSelected.RightToLeft = RightToLeft.No;
			this.lstReportComponentsSelected.SelectionMode = SelectionMode.MultiExtended;
			this.lstReportComponentsSelected.Size = new Size(335, 303);
			this.lstReportComponentsSelected.TabIndex = 2;
			this.lstReportComponentsSelected.DoubleClick += new EventHandler(this.lstReportComponentsSelected_DoubleClick);
			this.lstReportComponentsSelected.SelectedIndexChanged += new EventHandler(this.lstReportComponentsSelected_SelectedIndexChanged);
			// 
			// lblReportComponentSelectedFilename
			// 
			this.lblReportComponentSelectedFilename.BackColor = SystemColors.Control;
			this.lblReportComponentSelectedFilename.Cursor = Cursors.Default;
			this.lblReportComponentSelectedFilename.Font = this.Font;
			this.lblReportComponentSelectedFilename.ForeColor = SystemColors.ControlText;
			this.lblReportComponentSelectedFilename.Location = new Point(4, 221);
			this.lblReportComponentSelectedFilename.Margin = new Padding(2, 0, 2, 0);
			this.lblReportComponentSelectedFilename.Name = "lblReportComponentSelectedFilename";
			this.lblReportComponentSelectedFilename.RightToLeft = RightToLeft.No;
			this.lblReportComponentSelectedFilename.Size = new Size(204, 18);
			this.lblReportComponentSelectedFilename.TabIndex = 18;
			this.lblReportComponentSelectedFilename.Text = "lblReportComponentSelectFilename";
			// 
			// ExitButton
			// 
			this.ExitButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.ExitButton.BackColor = SystemColors.Control;
			this.ExitButton.Cursor = Cursors.Default;
			this.ExitButton.Font = this.Font;
			this.ExitButton.ForeColor = SystemColors.ControlText;
			this.ExitButton.Location = new Point(612, 435);
			this.ExitButton.Margin = new Padding(2);
			this.ExitButton.Name = "ExitButton";
			this.ExitButton.RightToLeft = RightToLeft.No;
			this.ExitButton.Size = new Size(85, 28);
			this.ExitButton.TabIndex = 8;
			this.ExitButton.Text = "E&xit";
			this.ExitButton.UseVisualStyleBackColor = true;
			this.ExitButton.Click += new EventHandler(this.cmdExit_Click);
			// 
			// SaveButton
			// 
			this.SaveButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.SaveButton.BackColor = SystemColors.Control;
			this.SaveButton.Cursor = Cursors.Default;
			this.SaveButton.Font = this.Font;
			this.SaveButton.ForeColor = SystemColors.ControlText;
			this.SaveButton.Location = new Point(434, 435);
			this.SaveButton.Margin = new Padding(2);
			this.SaveButton.Name = "SaveButton";
			this.SaveButton.RightToLeft = RightToLeft.No;
			this.SaveButton.Size = new Size(85, 28);
			this.SaveButton.TabIndex = 6;
			this.SaveButton.Text = "&Save";
			this.SaveButton.UseVisualStyleBackColor = true;
			this.SaveButton.Click += new EventHandler(this.cmdSave_Click);
			// 
			// SaveAsButton
			// 
			this.SaveAsButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this.SaveAsButton.BackColor = SystemColors.Control;
			this.SaveAsButton.Cursor = Cursors.Default;
			this.SaveAsButton.Font = this.Font;
			this.SaveAsButton.ForeColor = SystemColors.ControlText;
			this.SaveAsButton.Location = new Point(523, 435);
			this.SaveAsButton.Margin = new Padding(2);
			this.SaveAsButton.Name = "SaveAsButton";
			this.SaveAsButton.RightToLeft = RightToLeft.No;
			this.SaveAsButton.Size = new Size(85, 28);
			this.SaveAsButton.TabIndex = 7;
			this.SaveAsButton.Text = "Save &as";
			this.SaveAsButton.UseVisualStyleBackColor = true;
			this.SaveAsButton.Click += new EventHandler(this.cmdSaveAs_Click);
			// 
			// ReportPathLabel
			// 
			this.ReportPathLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.ReportPathLabel.Location = new Point(101, 443);
			this.ReportPathLabel.Name = "ReportPathLabel";
			this.ReportPathLabel.Size = new Size(328, 23);
			this.ReportPathLabel.TabIndex = 27;
			this.ReportPathLabel.Text = "[Report path]";
			// 
			// CreateReport
			// 
			this.AutoScaleDimensions = new SizeF(6f, 13f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new Size(708, 474);
			this.Controls.Add(this.ReportPathLabel);
			this.Controls.Add(this.BrowseButton);
			this.Controls.Add(this.SaveAsButton);
			this.Controls.Add(this.SaveButton);
			this.Controls.Add(this.ExitButton);
			this.Controls.Add(this.fraReport);
			this.Controls.Add(this.MoveRightArrowButton);
			this.Controls.Add(this.MoveLeftArrowButton);
			this.Controls.Add(this.fraComponents);
			this.Controls.Add(this.ReportNameTextBox);
			this.Controls.Add(this.ReportFileNameLabel);
			this.Controls.Add(this.ReportNameLabel);
			this.Margin = new Padding(2);
			this.MinimumSize = new Size(681, 445);
			this.Name = "CreateReport";
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "Quick analysis report";
			this.fraComponents.ResumeLayout(false);
			this.fraReport.ResumeLayout(false);
			this.Load += new EventHandler(this.QUICKRPT2_Load);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		/// <summary>
		/// Builds the controls only; the caller must run LoadForm before showing the form so the
		/// mode and file are set.
		/// </summary>
		public CreateReport()
		{
			// This call is required by the Windows Form Designer.
			
			InitializeComponent();
		}

		/// <summary>
		/// Apply localized strings to all WinForms controls owned by this form.
		/// </summary>
		protected override void ApplyTranslations()
		{
			Text = Resources.QuickAnalysisReport;

			// The file-name label, path label and group captions are given runtime values
			// elsewhere, so they are not translated here.
			ReportNameLabel.Text = Resources.ReportName;

			CopyButton.Text = Resources.Copy1;
			DeleteButton.Text = Resources.Delete1;
			EditButton.Text = Resources.Edit1;
			SelectLabel.Text = Resources.Select1;
			BrowseButton.Text = Resources.Browse1;

			MoveUpButton.Text = Resources.MoveUp1;
			MoveDownButton.Text = Resources.MoveDown1;

			ExitButton.Text = Resources.Exit1;
			SaveButton.Text = Resources.Save1;
			SaveAsButton.Text = Resources.SaveAs1;
		}

		public void LoadForm(string TheReportFunction, string TheReportFilePath, string TheReportFileName)
		{
			try
			{
				// These locals exist only to fill the ref parameters of ReadRunReport; their
				// results are not used afterwards.
				FileNameInfo[] space = [];
				Criteria[] theCriteriaValues = [];
				AnalysisExportFiles skippedFiles = new();

				space = new FileNameInfo[1];

				_reportFunction = TheReportFunction;
				// A length of 1 means no components yet, with only the index-0 placeholder.
				_reportComponentsSelected = new ReportComponent[1];
				_reportComponentsSelectedFound = new bool[1];
				// An empty path falls back to the default macro folder, both for the file location
				// and the folder listed on the left.
				if (string.IsNullOrEmpty(TheReportFilePath))
				{
					TheReportFilePath = Globals.s_applicationMacroPathDefault;
				}

				// The null coalesce lets a null function string match no case instead of throwing.
				switch (TheReportFunction ?? "")
				{
					case "NEW":
						{
							_quickAnalysisReportFile = new FileNameInfo(string.Empty, TheReportFilePath);
							_reportName = string.Empty;
							break;
						}
					case "EDIT":
						{
							_quickAnalysisReportFile = new FileNameInfo(TheReportFileName, TheReportFilePath);
							_reportName = MacroAnalyses.GetTranslatedReportName(_quickAnalysisReportFile.FilePath, _quickAnalysisReportFile.FileName);
							string theTargetMode = "OTHER";
							var theOutputMode = OutputModes.NotSet;
							bool theLabReportingMode = false;
							bool theLabReportingChanged = false;
							int theCriteriaValuesCount = 0;
							// The path goes in by reference, so _currentReportComponentPath below
							// takes whatever value the path holds after this call.
							MacroAnalyses.ReadRunReport(ref theTargetMode, ref TheReportFilePath, TheReportFileName, ref _reportComponentsSelected, ref _reportComponentsSelectedFound, ref space, ref theCriteriaValues, ref theOutputMode, ref skippedFiles, ref theLabReportingMode, ref theLabReportingChanged, ref theCriteriaValuesCount);
							break;
						}
				}

				_currentReportComponentPath = TheReportFilePath;
			}
			catch (Exception ex)
			{
				bool rethrow = false;
				// Errors are passed to the shared handler with rethrow false, so the form can
				// still open with partial state.
				SystemErrorHandler(ex, "LoadForm", "CreateReport", false, ref rethrow);
			}
		}

		private void SaveReportFile(bool ifNewFileName)
		{
			int componentIndex;
			string fileName;
			string ReportFileName = string.Empty;

			// A report that has never been saved has no file name, so Save acts like Save As for
			// it.
			if ((ifNewFileName) 
				|| string.IsNullOrEmpty(_quickAnalysisReportFile.FileName))
			{
				try
				{
					Cursor = Cursors.WaitCursor;

					using (var saveFileDialog = new SaveFileDialog())
					{
						if (string.IsNullOrEmpty(_quickAnalysisReportFile.FileName))
						{
							ReportFileName = ReportNameTextBox.Text + FileExtensions.Report;
						}
						else
						{
							ReportFileName = _quickAnalysisReportFile.FileName;
						}

						fileName = _quickAnalysisReportFile.FilePath;
						Globals.s_commonDialogPath = _quickAnalysisReportFile.FilePath;
						// The dialog opens in the folder currently listed on the left, not
						// necessarily the report's own folder.
						saveFileDialog.InitialDirectory = _currentReportComponentPath;
						saveFileDialog.Filter = "rpt files (*.rpt)|*.rpt|All files (*.*)|*.*";
						saveFileDialog.FilterIndex = 1;
						saveFileDialog.Title = Resources.SaveAs;
						saveFileDialog.FileName = ReportFileName;
						if (saveFileDialog.ShowDialog() == DialogResult.OK)
						{
							string selectedFile = saveFileDialog.FileName;
							// The chosen path is split at the last separator, and the directory
							// keeps its trailing separator. For example, "C:\Reports\Weekly.rpt"
							// becomes "C:\Reports\" plus "Weekly.rpt".
							fileName = selectedFile.Substring(0, selectedFile.LastIndexOf(Path.DirectorySeparatorChar) + 1);
							ReportFileName = selectedFile.Substring(selectedFile.LastIndexOf(Path.DirectorySeparatorChar) + 1, selectedFile.Length - (selectedFile.LastIndexOf(Path.DirectorySeparatorChar) + 1));
							bool fileExistsFlag = true;
							// If the target already exists, ReplaceFile must return true or the
							// save stops with nothing written and the changes flag still set.
							if (modDatabaseTools.FileExists(fileName, ReportFileName, false, ref fileExistsFlag))
							{
								if (!FileHelper.ReplaceFile(fileName, ReportFileName, true))
								{
									return;
								}
							}
							_quickAnalysisReportFile = new FileNameInfo(ReportFileName, fileName);
						}
						else
						{
							// A cancelled dialog returns before anything is written, so
							// _reportFileChanges stays true, and Exit relies on that.
							return;
						}
					}
				}
				finally
				{
					Cursor = Cursors.Arrow;
				}
			}

			_reportName = ReportNameTextBox.Text;

			if (string.IsNullOrEmpty(_reportName)
				&& (Strings.Len(_quickAnalysisReportFile.FileName) > 4))
			{
				// With no name typed, the file name minus its last four characters is used. For
				// example, "Weekly.rpt" (10 characters) gives "Weekly".
				_reportName = Strings.Left(_quickAnalysisReportFile.FileName, Strings.Len(_quickAnalysisReportFile.FileName) - 4);
			}

			// Without both a report name and a file name, nothing is written and the form stays
			// marked as changed.
			if (!string.IsNullOrEmpty(_reportName)
				&& !string.IsNullOrEmpty(_quickAnalysisReportFile.FileName))
			{
				using (var file = new StreamWriter(_quickAnalysisReportFile.FilePath + _quickAnalysisReportFile.FileName))
				{
					file.WriteLine(string.Format(@"Report name={0}", _reportName));
					// Starts at 1 to skip the placeholder. Lines follow the right-hand list order
					// after the "Report name=" header.
					int loopTo2 = Information.UBound(_reportComponentsSelected, 1);
					for (componentIndex = 1; componentIndex <= loopTo2; componentIndex++)
					{
						switch (_reportComponentsSelected[componentIndex].ComponentType ?? "")
						{
							case "FILE":
								{
									// The comparison ignores case. Components in the current
									// application macro folder are stored by bare file name; all
									// others are stored with their full path.
									if ((_reportComponentsSelected[componentIndex].ComponentFilePath.NullSafeUpperInvariant() ?? "") != (Globals.s_applicationMacroPathCurrent.NullSafeUpperInvariant() ?? ""))
									{
										file.WriteLine(_reportComponentsSelected[componentIndex].ComponentFilePath + _reportComponentsSelected[componentIndex].ComponentFileName);
									}
									else
									{
										file.WriteLine(_reportComponentsSelected[componentIndex].ComponentFileName);
									}

									break;
								}

							case "CALNEVIO":
								{
									// Built-in components are written with a "CALNEVIO:" prefix in
									// place of a file name.
									file.WriteLine("CALNEVIO:" + _reportComponentsSelected[componentIndex].ComponentName);
									break;
								}
						}
					}
				}

				SaveConfigurationFile(false);
				Text = Resources.QuickAnalysisReport + "     " + _quickAnalysisReportFile.FileName;
				fraReport.Text = _quickAnalysisReportFile.FileName;
				// Clearing the flag here is what lets Exit close after a Yes answer.
				_reportFileChanges = false;
			}
		}

		private void UpdateReportComponentsList(ref int theSelectedReportIndex)
		{
			try
			{
				string macroNameDescription = string.Empty;
				string ReportName = string.Empty;
				bool loadListItem = false;
				new PictureBox();
				new Button();
				var space2 = Array.Empty<FileNameInfo>();
				var theCriteriaValues = Array.Empty<Criteria>();
				var skippedFiles = new AnalysisExportFiles();
				string comment = string.Empty;
				// The list is cleared and the array reset together, so both restart at the
				// placeholder-only state.
				ReportPathLabel.Text = _currentReportComponentPath;
				lstReportComponents.Items.Clear();
				_reportComponent = new ReportComponent[1];
				int index;
				switch (cmbReportComponents.SelectedIndex)
				{
					case 0:
					case 1:
						{
							string FileType = string.Empty;
							if (cmbReportComponents.SelectedIndex == 0)
							{
								FileType = "*.mcr";
							}
							else if (cmbReportComponents.SelectedIndex == 1)
							{
								FileType = "*.rpt";
							}

							// GetFiles throws if the folder does not exist; the catch below
							// reports the error and leaves the list empty.
							foreach (var file in new DirectoryInfo(_currentReportComponentPath).GetFiles(FileType))
							{
								switch (cmbReportComponents.SelectedIndex)
								{
									case 0:
										{
											string theMode = "OTHER";
											string pathName = file.Name;
											bool ForReportGeneration = true;
											bool labReportingMode = false;
											bool labReportingChanged = false;
											OutputModes theOutputMode = OutputModes.NotSet;
											// A macro is listed only when ReadRunMacro returns
											// true, and its display text is the comment it
											// returns.
											loadListItem = MacroAnalyses.ReadRunMacro(ref theMode, ref _currentReportComponentPath, ref pathName, ref ForReportGeneration, ref comment, ref labReportingMode, ref labReportingChanged, ref space2, ref theCriteriaValues, ref theOutputMode, ref skippedFiles);
											macroNameDescription = comment;
											break;
										}
									case 1:
										{
											macroNameDescription = MacroAnalyses.GetTranslatedReportName(_currentReportComponentPath, file.Name);
											// A report is listed only if it has a readable name
											// and is not the report being edited (compared
											// ignoring case), so a report cannot include itself.
											loadListItem = (!string.IsNullOrEmpty(macroNameDescription) && ((file.Name.NullSafeUpperInvariant() ?? "") != (_quickAnalysisReportFile.FileName.NullSafeUpperInvariant() ?? "")));
											break;
										}
								}

								if (loadListItem)
								{
									lstReportComponents.Items.Add(macroNameDescription);
									// Grows the array by one. UBound 0 (length 1) becomes length
									// 2, and the new slot at index 1 matches list item 0.
									Array.Resize(ref _reportComponent, Information.UBound(_reportComponent, 1) + 1 + 1);
									_reportComponent[Information.UBound(_reportComponent, 1)].ComponentType = "FILE";
									_reportComponent[Information.UBound(_reportComponent, 1)].ComponentFilePath = _currentReportComponentPath;
									_reportComponent[Information.UBound(_reportComponent, 1)].ComponentFileName = file.Name;
								}
							}

							// loadListItem is reused here to enable the file buttons only when the
							// folder produced at least one item.
							loadListItem = lstReportComponents.Items.Count > 0;
							EditButton.Enabled = loadListItem;
							DeleteButton.Enabled = loadListItem;
							CopyButton.Enabled = loadListItem;
							break;
						}

					case 2:
						{
							ReportName = "MDRO/CDAD";
							lstReportComponents.Items.Add(ReportName);
							Array.Resize(ref _reportComponent, Information.UBound(_reportComponent, 1) + 1 + 1);
							_reportComponent[Information.UBound(_reportComponent, 1)].ComponentType = "CALNEVIO";
							_reportComponent[Information.UBound(_reportComponent, 1)].ComponentName = ReportName;
							// The built-in entry can be viewed but has no file to delete or copy.
							EditButton.Enabled = true;
							DeleteButton.Enabled = false;
							CopyButton.Enabled = false;
							break;
						}

					// "Other" lists nothing and leaves the file buttons as they were.
					case 3:
						{
							break;
						}
				}

				index = theSelectedReportIndex;
				// The selection is restored only when in range. After deleting the only item, the
				// index is -1 and nothing is selected.
				if (index >= 0 && index <= lstReportComponents.Items.Count - 1)
				{
					lstReportComponents.SelectedIndex = index;
					lstReportComponents.SetSelected(lstReportComponents.SelectedIndex, true);
				}
			}
			catch (Exception ex)
			{
				bool rethrow = false;
				SystemErrorHandler(ex, "UpdateReportComponentsList", "CreateReport", false, ref rethrow);
			}
		}

		private void UpdateReportComponentsSelectedList()
		{
			try
			{
				FileNameInfo[] space = Array.Empty<FileNameInfo>();
				Criteria[] theCriteriaValues = Array.Empty<Criteria>();
				AnalysisExportFiles skippedFiles = new();

				string loadMessage = string.Empty;
				string macroNameDescription = string.Empty;
				string ReportName = string.Empty;
				new PictureBox();
				new Button();
				string comment = string.Empty;

				// A new report shows a generic caption; an existing one shows its file name.
				if (_reportFunction == "NEW")
				{
					fraReport.Text = Resources.NewReport1;
				}
				else
				{
					fraReport.Text = _quickAnalysisReportFile.FileName;
				}

				new PictureBox();
				comment = string.Empty;
				loadMessage = string.Empty;
				var loopTo = Information.UBound(_reportComponentsSelected, 1);
				// Starts at 1 to skip the placeholder, so list item i - 1 corresponds to component
				// i.
				for (int i = 1; i <= loopTo; i++)
				{
					// A ref local, so ReadRunMacro's ref path and name arguments bind directly to
					// this array element's fields.
					ref ReportComponent rc = ref _reportComponentsSelected[i];
					switch (rc.ComponentType ?? "")
					{
						case "FILE":
							{
								// The type is chosen by comparing the last four characters of the
								// file name, upper-cased, with the upper-cased extension constant.
								if ((Strings.Right(rc.ComponentFileName, 4).NullSafeUpperInvariant() ?? "") == (FileExtensions.Macro.ToUpperInvariant() ?? ""))
								{
									loadMessage = string.Empty;
									string theMode = "OTHER";
									bool ForReportGeneration = true;
									bool labReportingMode = false;
									bool labReportingChanged = false;
									OutputModes theOutputMode = OutputModes.NotSet;
									if (MacroAnalyses.ReadRunMacro(ref theMode, ref rc.ComponentFilePath, ref rc.ComponentFileName, ref ForReportGeneration, ref comment, ref labReportingMode, ref labReportingChanged, ref space, ref theCriteriaValues, ref theOutputMode, ref skippedFiles))
									{
										lstReportComponentsSelected.Items.Add(Resources.Macro + @": " + comment);
									}
									else
									{
										// An unreadable file is still listed, with a warning, so
										// it stays visible and the list stays aligned with the
										// array.
										lstReportComponentsSelected.Items.Add(@"(" + rc.ComponentFileName + @")" + TextConstants.HyphenSpacer + Resources.ThisIsNotAValidMacroFile);
									}
								}
								else if ((Strings.Right(rc.ComponentFileName, 4).NullSafeUpperInvariant() ?? "") == (FileExtensions.Report.ToUpperInvariant() ?? ""))
								{
									comment = MacroAnalyses.GetTranslatedReportName(rc.ComponentFilePath, rc.ComponentFileName);
									if (!string.IsNullOrEmpty(comment))
									{
										lstReportComponentsSelected.Items.Add(Resources.Report + @": " + comment);
									}
									else
									{
										lstReportComponentsSelected.Items.Add(@"(" + rc.ComponentFileName + @")" + TextConstants.HyphenSpacer + Resources.ThisIsNotAValidReportFile);
									}
								}

								break;
							}

						case "CALNEVIO":
							{
								// ReportName keeps its value across iterations. For "MDRO/CDAD"
								// the line reads "CDC NHSN: MDRO/CDAD".
								if ((rc.ComponentName ?? "") == "MDRO/CDAD")
								{
									ReportName = "CDC NHSN";
								}

								lstReportComponentsSelected.Items.Add(ReportName + @": " + rc.ComponentName);
								break;
							}
					}
				}
			}
			catch (Exception ex)
			{
				bool rethrow = false;
				SystemErrorHandler(ex, "UpdateReportComponentsSelectedList", "CreateReport", false, ref rethrow);
			}
		}

		private void cmbReportComponents_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			switch (cmbReportComponents.SelectedIndex)
			{
				case 0:
					{
						fraComponents.Text = Resources.Macros;
						break;
					}
				case 1:
					{
						fraComponents.Text = Resources.Reports;
						break;
					}
				case 2:
					{
						fraComponents.Text = "CDC NHSN";
						break;
					}
				case 3:
					{
						fraComponents.Text = Resources.Other;
						break;
					}
			}

			// Any category change reloads the left list and selects its first item.
			int theSelectedReportIndex = 0;
			UpdateReportComponentsList(ref theSelectedReportIndex);
		}

		/// <summary>
		/// The action number comes from the four file buttons: 0 view or edit, 1 delete, 2 create
		/// from the current folder, 3 choose another folder.
		/// </summary>
		private void ModifyFile(int index)
		{
			int theSelectedReportIndex = lstReportComponents.SelectedIndex;

			switch (index)
			{
				case 0:
					{
						using (var frm = new TextFileDisplay())
						{
							// Left-list position maps to _reportComponent at index + 1.
							frm.p_TextFilePath = _reportComponent[theSelectedReportIndex + 1].ComponentFilePath;
							frm.p_TextFileName = _reportComponent[theSelectedReportIndex + 1].ComponentFileName;
							FormHelper.ShowModalChild(this, frm, false);
						}

						break;
					}

				case 1:
					{
						if (theSelectedReportIndex < 0)
						{
							return;
						}

						// DefaultButton2 makes Cancel the default, so pressing Enter does not
						// delete.
						if (Interaction.MsgBox(lstReportComponents.Text + "\r\r" + Resources.DoYouWantToDeleteThisMacro, MsgBoxStyle.OkCancel | MsgBoxStyle.Critical | MsgBoxStyle.Question | MsgBoxStyle.DefaultButton2) != MsgBoxResult.Ok)
						{
							return;
						}

						// The file is removed from disk at once. Only the left list is refreshed;
						// entries already on the right are left as they are.
						FileSystem.Kill(_reportComponent[theSelectedReportIndex + 1].ComponentFilePath + _reportComponent[theSelectedReportIndex + 1].ComponentFileName);
						// When the last item is deleted, the selection moves up one. For example,
						// deleting item 4 of 5 leaves index 3 selected.
						if (theSelectedReportIndex == lstReportComponents.Items.Count - 1)
						{
							theSelectedReportIndex -= 1;
						}

						UpdateReportComponentsList(ref theSelectedReportIndex);
						break;
					}

				case 2:
					{
						using (var frm = new NewMacroCreationForm())
						{
							frm.LoadForm(_currentReportComponentPath);
							FormHelper.ShowModalChild(this, frm, false);
						}

						// The list is refreshed so any file created by the child form appears,
						// with the previous position reselected.
						UpdateReportComponentsList(ref theSelectedReportIndex);
						break;
					}

				case 3:
					{
						try
						{
							Cursor = Cursors.WaitCursor;
							using (var frm = new SelectFolderDialog(_currentReportComponentPath, "", true))
							{
								if (FormHelper.ShowModalChild(this, frm, false) == DialogResult.OK)
								{
									// The chosen folder becomes the folder listed on the left and
									// the Save dialog's starting folder.
									_currentReportComponentPath = modDatabaseTools.FixPathName(frm.SelectedPath);
								}
							}
						}
						finally
						{
							Cursor = Cursors.Arrow;
						}

						theSelectedReportIndex = 0;
						UpdateReportComponentsList(ref theSelectedReportIndex);
						break;
					}
			}
		}

		private void cmdExit_Click(object eventSender, EventArgs eventArgs)
		{
			if (_reportFileChanges)
			{
				// OkCancel (1) combined with AbortRetryIgnore (2) gives 3, the Yes/No/Cancel
				// button set, which is why the cases test Yes and No.
				switch (Interaction.MsgBox(Resources.DoYouWantToSaveTheChanges, MsgBoxStyle.OkCancel | MsgBoxStyle.AbortRetryIgnore | MsgBoxStyle.Question))
				{
					case MsgBoxResult.Cancel:
						{
							return;
						}

					case MsgBoxResult.Yes:
						{
							SaveReportFile(false);
							// Closes only when the save went through; a cancelled save keeps the changes open.
							if (!_reportFileChanges) Close();
							break;
						}

					case MsgBoxResult.No:
						{
							Close();
							break;
						}
				}
			}
			else
			{
				Close();
			}
		}

		private void cmdMoveLeft_Click(object eventSender, EventArgs eventArgs)
		{
			if (lstReportComponentsSelected.SelectedItems.Count > 0)
			{
				// The array is copied to a list so RemoveAt can be used, then turned back into an
				// array, keeping slot 0.
				List<ReportComponent> tmpComponentSelection = _reportComponentsSelected.ToList();
				List<int> selectedIndices = new List<int>();
				foreach (int i in lstReportComponentsSelected.SelectedIndices)
				{
					selectedIndices.Add(i);
				}

				// create reverse index order list 
				selectedIndices.Reverse();

				// remove the last item first to maintain index validity
				foreach (var itemIndex in selectedIndices)
				{
					// For example, with items 0 and 2 selected, the reverse order removes list
					// item 2 with array index 3, then list item 0 with array index 1.
					int compIndex = itemIndex + 1;
					lstReportComponentsSelected.Items.RemoveAt(itemIndex);
					tmpComponentSelection.RemoveAt(compIndex);
				}

				_reportComponentsSelected = tmpComponentSelection.ToArray();
				_reportFileChanges = true;
			}
		}

		/// <summary>
		/// Selected items stay in the left list, and nothing stops the same component from being
		/// added more than once.
		/// </summary>
		private void cmdMoveRight_Click(object eventSender, EventArgs eventArgs)
		{
			// add items to selection (as new copies!)
			var lstReportComponentsLocal = lstReportComponents;
			int loopTo = lstReportComponentsLocal.Items.Count - 1;
			for (int i = 0; i <= loopTo; i++)
			{
				if (lstReportComponentsLocal.GetSelected(i))
				{
					lstReportComponentsSelected.Items.Add(lstReportComponents.Items[i]);
					// Grows the array by one so the new last slot matches the list item just
					// appended.
					Array.Resize(ref _reportComponentsSelected, Information.UBound(_reportComponentsSelected, 1) + 1 + 1);
					_reportComponentsSelected[Information.UBound(_reportComponentsSelected, 1)] = _reportComponent[i + 1];
					// Clearing the selection stops a second click from adding the same items
					// again.
					lstReportComponentsLocal.SetSelected(i, false);
				}
			}

			_reportFileChanges = true;
		}

		private void MoveButtonClicked(object eventSender, EventArgs eventArgs)
		{
			// One flag per array slot, indexed like the array (list index + 1), marking which
			// components are currently selected.
			bool[] selectedReports = new bool[Information.UBound(_reportComponentsSelected, 1) + 1];
			List<int> selections = new List<int>();
			foreach (int i in lstReportComponentsSelected.SelectedIndices)
			{
				selections.Add(i);
				selectedReports[i + 1] = true;
			}

			int moveDirection = 0;
			// The local function captures moveDirection, so ResetList sees the value set below,
			// not the 0 it has now.
			bool localResetList() { var tmpRef = lstReportComponentsSelected; var ret = modDatabaseTools.ResetList(moveDirection, ref tmpRef); lstReportComponentsSelected = tmpRef; return ret; }

			if (ReferenceEquals(eventSender, MoveUpButton))
			{
				moveDirection = -1;
			}
			else if (ReferenceEquals(eventSender, MoveDownButton))
			{
				moveDirection = 1;
				// create reverse index order list
				selections.Reverse();
			}

			// The array is reordered only when ResetList returns true, which keeps it in step with
			// the list it rearranged.
			if (localResetList())
			{
				foreach (var i in selections)
				{
					int j = i + 1;
					int ij = j + moveDirection;
					// A swap needs the target inside 1..Length-1 and not itself selected. Selected
					// items 0 and 1 moving up give j=1, ij=0 (out of range), then j=2, ij=1
					// (selected), so the block stays put.
					if (ij >= 1 && ij < _reportComponentsSelected.Count() && !selectedReports[ij])
					{
						(_reportComponentsSelected[ij], _reportComponentsSelected[j]) = (_reportComponentsSelected[j], _reportComponentsSelected[ij]);
						// The flags move with the swapped item, so a later selection sees the
						// updated positions.
						selectedReports[j] = false;
						selectedReports[ij] = true; // swap as pair
					}
				}

				_reportFileChanges = true;
			}
		}

		private void QUICKRPT2_Load(object sender, EventArgs e)
		{
			// The right list is filled first. Setting the name text raises TextChanged, and
			// setting SelectedIndex raises SelectedIndexChanged, which fills the left list.
			UpdateReportComponentsSelectedList();
			ReportNameTextBox.Text = _reportName;
			lblReportComponentSelectedFilename.Text = string.Empty;
			var cmb = cmbReportComponents;
			cmb.Items.Add(Resources.Macros);
			cmb.Items.Add(Resources.Reports);
			cmb.Items.Add("CDC NHSN");
			cmb.Items.Add(Resources.Other);
			ReportFileNameLabel.Text = string.Empty;
			cmb.SelectedIndex = 0;
			// Both event handlers above mark the form as changed, so the flag is reset once
			// loading ends.
			_reportFileChanges = false;
		}
		/// <summary>
		/// Gives back the file the form last wrote or opened, including any new name chosen through
		/// Save As.
		/// </summary>
		public void RetrieveFormOptions(ref string ReportFilePath, ref string ReportFileName)
		{
			ReportFilePath = _quickAnalysisReportFile.FilePath;
			ReportFileName = _quickAnalysisReportFile.FileName;
		}

		private void lstReportComponents_DoubleClick(object eventSender, EventArgs eventArgs)
		{
			// Double-clicking an item adds it to the report, the same as the right-arrow button.
			cmdMoveRight_Click(MoveRightArrowButton, new EventArgs());
		}
		private void lstReportComponentsSelected_DoubleClick(object sender, EventArgs e)
		{
			// Double-clicking an item removes it from the report, the same as the left-arrow
			// button.
			cmdMoveLeft_Click(MoveLeftArrowButton, new EventArgs());
		}

		private void lstReportComponentsSelected_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
		{
			// Selected-list position maps to _reportComponentsSelected at index + 1.
			lblReportComponentSelectedFilename.Text = Resources.FileName + " = " + _reportComponentsSelected[lstReportComponentsSelected.SelectedIndex+1].ComponentFileName;
		}

		private void txtReportName_TextChanged(object sender, EventArgs e)
		{
			// Both save buttons are enabled only while the name has some non-whitespace text.
			SaveButton.Enabled = !string.IsNullOrWhiteSpace(ReportNameTextBox.Text);
			SaveAsButton.Enabled = !string.IsNullOrWhiteSpace(ReportNameTextBox.Text);
			_reportFileChanges = true;
		}

		/// <summary>
		/// The file buttons pass their action number to ModifyFile: Edit 0, Delete 1, Browse 3,
		/// Copy 2.
		/// </summary>
		private void cmdEdit_Click(object sender, EventArgs e)
		{
			ModifyFile(0);
		}

		private void cmdDelete_Click(object sender, EventArgs e)
		{
			ModifyFile(1);
		}

		private void cmdBrowse_Click(object sender, EventArgs e)
		{
			ModifyFile(3);
		}

		private void cmdCopy_Click(object sender, EventArgs e)
		{
			ModifyFile(2);
		}

		private void cmdSave_Click(object sender, EventArgs e)
		{
			// Save shows the dialog only if the report has no file name yet; Save As always shows
			// it.
			SaveReportFile(false);
		}

		private void cmdSaveAs_Click(object sender, EventArgs e)
		{
			SaveReportFile(true);
		}
	}
}
