/*
 * Lets the user choose a macro from a directory of .mcr files, listing each macro by its name
 * while keeping its full path as the list value. A caller sets the starting directory with
 * LoadMacroMain before showing the form. The Load event then fills the list through
 * UpdateMacroList, and the New, Delete and Browse buttons call it again after they change the
 * files or the directory. Load and a double-click store the chosen file name and close with OK.
 * The caller then reads the directory and file name back through RetrieveFormOptions.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
	
	
	internal class MacroSelectionForm : FormTemplate
	{
		#region " Windows Form Designer"

		private System.ComponentModel.IContainer components;
		public ToolTip ToolTip1;
		public Button cmdBrowse;
		public Button cmdExit;
		public Button cmdDelete;
		public Button cmdNew;
		public Button cmdLoad;
		public Button cmdEdit;
		public Label MacroFileNameLabel;
		public Label lblMacroDirectory;
		private ListBox MacroListBox;

		[System.Diagnostics.DebuggerNonUserCode]
		protected override void Dispose(bool Disposing)
		{
			if (Disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(Disposing);
		}

		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			ToolTip1 = new ToolTip(components);
			cmdBrowse = new Button();
			cmdExit = new Button();
			cmdDelete = new Button();
			cmdNew = new Button();
			cmdLoad = new Button();
			cmdEdit = new Button();
			MacroFileNameLabel = new Label();
			lblMacroDirectory = new Label();
			MacroListBox = new ListBox();
			SuspendLayout();
			//
			//cmdBrowse
			//
			cmdBrowse.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			cmdBrowse.BackColor = SystemColors.Control;
			cmdBrowse.Cursor = Cursors.Default;
			cmdBrowse.Font = this.Font;
			cmdBrowse.ForeColor = SystemColors.ControlText;
			cmdBrowse.Location = new Point(195, 244);
			cmdBrowse.Name = "cmdBrowse";
			cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No;
			cmdBrowse.Size = new Size(113, 25);
			cmdBrowse.TabIndex = 6;
			cmdBrowse.Text = "&Browse";
			cmdBrowse.UseVisualStyleBackColor = true;
			cmdBrowse.Click += new EventHandler(cmdBrowse_Click);
			//
			//cmdExit
			//
			cmdExit.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			cmdExit.BackColor = SystemColors.Control;
			cmdExit.Cursor = Cursors.Default;
			cmdExit.Font = this.Font;
			cmdExit.ForeColor = SystemColors.ControlText;
			cmdExit.Location = new Point(314, 244);
			cmdExit.Name = "cmdExit";
			cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No;
			cmdExit.Size = new Size(113, 25);
			cmdExit.TabIndex = 5;
			cmdExit.Text = "E&xit";
			cmdExit.UseVisualStyleBackColor = true;
			cmdExit.Click += new EventHandler(cmdExit_Click);
			//
			//cmdDelete
			//
			cmdDelete.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			cmdDelete.BackColor = SystemColors.Control;
			cmdDelete.Cursor = Cursors.Default;
			cmdDelete.Font = this.Font;
			cmdDelete.ForeColor = SystemColors.ControlText;
			cmdDelete.Location = new Point(314, 155);
			cmdDelete.Name = "cmdDelete";
			cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No;
			cmdDelete.Size = new Size(113, 25);
			cmdDelete.TabIndex = 4;
			cmdDelete.Text = "&Delete";
			cmdDelete.UseVisualStyleBackColor = true;
			cmdDelete.Click += new EventHandler(cmdDelete_Click);
			//
			//cmdNew
			//
			cmdNew.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			cmdNew.BackColor = SystemColors.Control;
			cmdNew.Cursor = Cursors.Default;
			cmdNew.Font = this.Font;
			cmdNew.ForeColor = SystemColors.ControlText;
			cmdNew.Location = new Point(314, 45);
			cmdNew.Name = "cmdNew";
			cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No;
			cmdNew.Size = new Size(113, 25);
			cmdNew.TabIndex = 1;
			cmdNew.Text = "&New";
			cmdNew.UseVisualStyleBackColor = true;
			cmdNew.Click += new EventHandler(cmdNew_Click);
			//
			//cmdLoad
			//
			cmdLoad.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			cmdLoad.BackColor = SystemColors.Control;
			cmdLoad.Cursor = Cursors.Default;
			cmdLoad.Font = this.Font;
			cmdLoad.ForeColor = SystemColors.ControlText;
			cmdLoad.Location = new Point(314, 82);
			cmdLoad.Name = "cmdLoad";
			cmdLoad.RightToLeft = System.Windows.Forms.RightToLeft.No;
			cmdLoad.Size = new Size(113, 25);
			cmdLoad.TabIndex = 2;
			cmdLoad.Text = "&Load";
			cmdLoad.UseVisualStyleBackColor = true;
			cmdLoad.Click += new EventHandler(cmdLoad_Click);
			//
			//cmdEdit
			//
			cmdEdit.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			cmdEdit.BackColor = SystemColors.Control;
			cmdEdit.Cursor = Cursors.Default;
			cmdEdit.Font = this.Font;
			cmdEdit.ForeColor = SystemColors.ControlText;
			cmdEdit.Location = new Point(314, 118);
			cmdEdit.Name = "cmdEdit";
			cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No;
			cmdEdit.Size = new Size(113, 25);
			cmdEdit.TabIndex = 3;
			cmdEdit.Text = "&Edit";
			cmdEdit.UseVisualStyleBackColor = true;
			cmdEdit.Click += new EventHandler(cmdEdit_Click);
			//
			//MacroFileNameLabel
			//
			MacroFileNameLabel.BackColor = SystemColors.Control;
			MacroFileNameLabel.Cursor = Cursors.Default;
			MacroFileNameLabel.Font = this.Font;
			MacroFileNameLabel.ForeColor = SystemColors.ControlText;
			MacroFileNameLabel.Location = new Point(10, 23);
			MacroFileNameLabel.Name = "MacroFileNameLabel";
			MacroFileNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			MacroFileNameLabel.Size = new Size(391, 22);
			MacroFileNameLabel.TabIndex = 9;
			MacroFileNameLabel.Text = "lblMacroFileName";
			//
			//lblMacroDirectory
			//
			lblMacroDirectory.BackColor = SystemColors.Control;
			lblMacroDirectory.Cursor = Cursors.Default;
			lblMacroDirectory.Font = this.Font;
			lblMacroDirectory.ForeColor = SystemColors.ControlText;
			lblMacroDirectory.Location = new Point(10, 4);
			lblMacroDirectory.Name = "lblMacroDirectory";
			lblMacroDirectory.RightToLeft = System.Windows.Forms.RightToLeft.No;
			lblMacroDirectory.Size = new Size(386, 29);
			lblMacroDirectory.TabIndex = 7;
			lblMacroDirectory.Text = "lblMacroDirectory";
			//
			//MacroListBox
			//
			MacroListBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			MacroListBox.FormattingEnabled = true;
			MacroListBox.Location = new Point(8, 47);
			MacroListBox.Margin = new Padding(2);
			MacroListBox.Name = "MacroListBox";
			MacroListBox.Size = new Size(303, 160);
			MacroListBox.TabIndex = 10;
			MacroListBox.SelectedIndexChanged += new EventHandler(MacroListBox_SelectedIndexChanged);
			MacroListBox.DoubleClick += new EventHandler(MacroListBox_DoubleClick);
			//
			//frmMacroMain
			//
			AutoScaleDimensions = new SizeF(6f, 13f);
			AutoScaleMode = AutoScaleMode.Font;
			BackColor = SystemColors.Control;
			ClientSize = new Size(432, 273);
			Controls.Add(MacroListBox);
			Controls.Add(cmdBrowse);
			Controls.Add(cmdExit);
			Controls.Add(cmdDelete);
			Controls.Add(cmdNew);
			Controls.Add(cmdLoad);
			Controls.Add(cmdEdit);
			Controls.Add(MacroFileNameLabel);
			Controls.Add(lblMacroDirectory);
			Cursor = Cursors.Default;
			this.Font = this.Font;
			Location = new Point(4, 23);
			MinimumSize = new Size(448, 255);
			Name = "frmMacroMain";
			StartPosition = FormStartPosition.CenterScreen;
			Text = "Macro definitions";
			Load += new EventHandler(frmMacroMain_Load);
			ResumeLayout(false);
		}

		#endregion

		#region " Class Implementation"

		// === Current directory for macros ===
		private string _currentMacroPath;

		// === The macro file will be stored here ===
		private string _macroFileName;
		// === Constructors ===

		[System.Diagnostics.DebuggerNonUserCode]
		public MacroSelectionForm()
		{
			
			InitializeComponent();
		}

		#endregion

		/// <summary>
		/// Overwrites the designer captions with the localized resource strings, so caption changes
		/// belong here rather than in InitializeComponent.
		/// </summary>
		protected override void ApplyTranslations()
		{
			this.Text = Resources.MacroDefinitions;
			cmdBrowse.Text = Resources.Browse1;
			cmdExit.Text = Resources.Exit1;
			cmdDelete.Text = Resources.Delete1;
			cmdNew.Text = Resources.New1;
			cmdLoad.Text = Resources.Load1;
			cmdEdit.Text = Resources.Edit1;
		}

		public void LoadMacroMain(string TheMacroFilePath)
		{

			// === Check to see if it's null, and just use the application macro path as default if it is ===
			if (string.IsNullOrEmpty(TheMacroFilePath))
			{
				// Without a call to LoadMacroMain, _currentMacroPath stays null, and
				// UpdateMacroList's DirectoryInfo constructor throws into its error handler.
				_currentMacroPath = Globals.s_applicationMacroPathCurrent;
			}
			else
			{
				_currentMacroPath = TheMacroFilePath;
			}

		}

		/// <summary>
		/// Lists only the .mcr files that ReadRunMacro accepts. selectedMacro is compared
		/// case-insensitively against the full path, not the display name.
		/// </summary>
		private void UpdateMacroList(string selectedMacro = "")
		{
			try
			{
	
				lblMacroDirectory.Text = _currentMacroPath;

				// Set only before the first binding. Item1 is the macro name that is shown, and
				// Item2 is the full path returned as SelectedValue.
				if (MacroListBox.DataSource == null)
				{
					// useful if you want 1 thing displayed and a different thing used in the background
					MacroListBox.DisplayMember = "Item1";
					MacroListBox.ValueMember = "Item2";
				}

				// === Create a list of string tuples ===
				List<Tuple<string, string>> macroItems = new List<Tuple<string, string>>();

				//Load macros from Files
				FileInfo[] filelist = new DirectoryInfo(_currentMacroPath).GetFiles("*.mcr");

				// === For each mcr file... ===
				foreach (FileInfo f in filelist)
				{
					// === Initialize macro options variables ===
					string AnalysisMethod = "OTHER";
					// These locals are created fresh for each file, so one macro's options never
					// carry into the next. Here only macName and the return value are used.
					string ThisFileName = f.Name;
					bool IncludeOtherFiles = true;
					bool NullRejectionYesNo = false;
					bool DuplicatesRemoval = false;
					OutputModes OutputMode = OutputModes.NotSet;
					FileNameInfo[] ExportFiles = Array.Empty<FileNameInfo>();
					Criteria[] MacroFilters = Array.Empty<Criteria>();
					AnalysisExportFiles objAnalysisExportFiles = new AnalysisExportFiles();
					string macName = string.Empty;

					// === Read the macro ===
					if (modAnalysisRoutines.MacroAnalyses.ReadRunMacro(
						ref AnalysisMethod, ref _currentMacroPath, ref ThisFileName, ref IncludeOtherFiles, ref macName, 
						ref NullRejectionYesNo, ref DuplicatesRemoval, ref ExportFiles, ref MacroFilters, ref OutputMode, 
						ref objAnalysisExportFiles))
					{
						// === Add the tuple containing description, file path ===
						macroItems.Add(new Tuple<string, string>(macName, f.FullName));
					}

				}

				// === Bind the list to the listbox control ===
				MacroListBox.DataSource = macroItems;

				// Setting SelectedIndex raises SelectedIndexChanged, which refreshes the file name
				// label. If the list is empty, the label is cleared by hand.
				if (MacroListBox.Items.Count > 0)
				{
					// === The list is not empty because we found macros ===

					// === If the option to select a particular macro was requested, look for it ===
					if ((!string.IsNullOrEmpty(selectedMacro)) && macroItems.Exists(t => string.Equals(t.Item2, selectedMacro, StringComparison.OrdinalIgnoreCase)))
					{
						// === Select the macro ===
						MacroListBox.SelectedIndex = macroItems.FindIndex(t => string.Equals(t.Item2, selectedMacro, StringComparison.OrdinalIgnoreCase));

					}
					else
					{

						// === Found no macros to select, just select the first ===
						MacroListBox.SelectedIndex = 0;
					}

				}
				else
				{
					// == No macros found at all ===
					MacroFileNameLabel.Text = string.Empty;

				}


			}
			catch (Exception ex)
			{
				// Errors are reported through the shared handler. If reading the directory fails,
				// the list keeps its earlier contents.
				bool display_message = false;
				modMiscellaneous.SystemErrorHandler(ex, "UpdateMacroList", "MacroSelectionForm", false, ref display_message, false);
			}
		}

		private void frmMacroMain_Load(System.Object eventSender, System.EventArgs eventArgs)
		{
			// === Load and select the first macro available ===
			UpdateMacroList();


		}
		private void MacroListBox_SelectedIndexChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			// SelectedValue is null when nothing is selected, and Path.GetFileName(null) returns
			// null, so the label falls back to an empty name.
			MacroFileNameLabel.Text = Resources.FileName + " = " + (Path.GetFileName((string)MacroListBox.SelectedValue) ?? "");
		}
		private void MacroListBox_DoubleClick(object s, EventArgs e)
		{
			// A double-click behaves exactly like pressing Load.
			cmdLoad.PerformClick();
		}

		private void cmdNew_Click(System.Object sender, System.EventArgs e)
		{
			string newMacroName = string.Empty;
			// === code to open form to create new macro ===
			using (var f = new NewMacroCreationForm())
			{
				f.LoadForm(_currentMacroPath);
				FormHelper.ShowModalChild(this, f);
				// Read after the modal child closes but before it is disposed.
				newMacroName = f.RetrieveMacroName();
			}
			// === Refresh and try to select the new macro ===
			UpdateMacroList(newMacroName);

		}
		private void cmdLoad_Click(System.Object sender, System.EventArgs e)
		{
			// === Saves the current macro name ===
			_macroFileName = Path.GetFileName((string)MacroListBox.SelectedValue) ?? "";
			//Closes the dialog
			DialogResult = DialogResult.OK;
			// Only the bare file name is stored. The caller gets the directory separately from
			// _currentMacroPath.
			Close();

		}
		private void cmdEdit_Click(System.Object sender, System.EventArgs e)
		{
			// === Saves the current macro name ===
			_macroFileName = Path.GetFileName((string)MacroListBox.SelectedValue) ?? "";

			// === Create a new text file display form ===
			using (var frmTextFileDisplay = new TextFileDisplay())
			{

				// === Set the form properties and load current file ===
				frmTextFileDisplay.p_TextFilePath = _currentMacroPath;
				// Edit also stores _macroFileName, so RetrieveFormOptions returns it even if the
				// form is then left with Exit. The list is not re-read after editing.
				frmTextFileDisplay.p_TextFileName = _macroFileName;
				FormHelper.ShowModalChild(this, frmTextFileDisplay);
			}

		}


		private void cmdDelete_Click(System.Object sender, System.EventArgs e)
		{

			// ===== Get confirmation ==========

			// Save previous index
			int PreviousIndex = MacroListBox.SelectedIndex;
			// This is the full path from Item2. An empty list gives null and nothing happens.
			string filenameToDelete = (string)MacroListBox.SelectedValue;
			if (string.IsNullOrEmpty(filenameToDelete))
				return;

			// Prompt for the files to be deleted and ask for a confirmation
			var r = Interaction.MsgBox(MacroListBox.Text + "\r\r" + Resources.DoYouWantToDeleteThisMacro, MsgBoxStyle.OkCancel | MsgBoxStyle.Question);
			// The prompt shows MacroListBox.Text, which is the macro name, not the path.
			if (r != MsgBoxResult.Ok)
				return;

			// Any failure here is not caught in this method.
			File.Delete(filenameToDelete);
			
			// Refresh and leave nothing selected
			UpdateMacroList("");

			//And reload previous index
			if (PreviousIndex <= MacroListBox.Items.Count - 1)
			{
				// Example: with three macros, deleting index 2 leaves Count 2, so 2 > 1 and index
				// 1 is selected. Deleting the only macro gives 0 - 1 = -1, which clears the
				// selection.
				MacroListBox.SelectedIndex = PreviousIndex;
			}
			else
			{
				MacroListBox.SelectedIndex = PreviousIndex - 1;
			}
		}


		private void cmdBrowse_Click(object sender, EventArgs e)
		{
			try
			{
				// === Start wait cursor ===
				Cursor = Cursors.WaitCursor;

				using (var f = new SelectFolderDialog(_currentMacroPath))
				{
					// Only OK changes the directory, but the list is refreshed either way after
					// the cursor is reset.
					if (FormHelper.ShowModalChild(this, f) == DialogResult.OK)
						_currentMacroPath = f.SelectedPath;
				}
			}
			finally
			{
				// === Stop wait cursor ===
				Cursor = Cursors.Arrow;
			}
			UpdateMacroList("");
		}
		/// <summary>
		/// DialogResult is not set to OK here, so the caller can tell that no macro was chosen.
		/// </summary>
		private void cmdExit_Click(System.Object sender, System.EventArgs e)
		{
			// Closes the dialog without doing anything
			Close();

		}
		public void RetrieveFormOptions(ref string macroFilePath, ref string macroFileName)
		{
			// _macroFileName is still null unless Load or Edit was pressed.
			macroFilePath = _currentMacroPath;
			macroFileName = _macroFileName;
		}
	}
}
