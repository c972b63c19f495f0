/*
 * Displays a text file in a read-only, monospaced box and lets the user edit it and save it back
 * over the same file. The caller must set p_TextFilePath and p_TextFileName before the form is
 * shown, because the Load handler reads the file from them. The two are joined by plain
 * concatenation, so the path must carry its own trailing separator. _formLoading keeps the initial
 * fill from counting as an edit. _fileEdited drives the "(Modified)" caption, and while it is set,
 * Exit offers to save.
 */
using Microsoft.VisualBasic;
using System;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.ComponentModel;
using TorroTec;

namespace CALNEVIO
{
    class TextFileDisplay : FormTemplate
    {
        private IContainer? components;
        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.Button EditButton;
        public System.Windows.Forms.Button ExitButton;
        public System.Windows.Forms.Button SaveButton;
        public System.Windows.Forms.Button PrintButton;
        public System.Windows.Forms.TextBox TextFileTextBox;

        public string p_TextFilePath;
        public string p_TextFileName;
        /// <summary>
        /// Set only while FormLoadHandler fills the text box, so TextFileTextBox_TextChanged
        /// ignores that programmatic change.
        /// </summary>
        private bool _formLoading;
        /// <summary>
        /// Becomes true on the first user change after load; FormLoadHandler and SaveTextFile clear
        /// it, and ExitButton_Click checks it.
        /// </summary>
        private bool _fileEdited;

        #region " Windows Form Designer generated code "
        [System.Diagnostics.DebuggerNonUserCode]
        public TextFileDisplay() : base()
        {
            InitializeComponent();
        }

        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components is not null)
            {
                components.Dispose();
            }
            base.Dispose(Disposing);
        }

        //Required by the Windows Form Designer

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(TextFileDisplay));
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.EditButton = new System.Windows.Forms.Button();
            this.EditButton.Click += new System.EventHandler(this.EditButton_Click);
            this.ExitButton = new System.Windows.Forms.Button();
            this.ExitButton.Click += new System.EventHandler(this.ExitButton_Click);
            this.SaveButton = new System.Windows.Forms.Button();
            this.SaveButton.Click += new System.EventHandler(this.SaveButton_Click);
            this.PrintButton = new System.Windows.Forms.Button();
            this.TextFileTextBox = new System.Windows.Forms.TextBox();
            this.TextFileTextBox.TextChanged += new System.EventHandler(this.TextFileTextBox_TextChanged);
            this.SuspendLayout();
            this.EditButton.BackColor = System.Drawing.SystemColors.Control;
            this.EditButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.EditButton.Font = this.Font;
            this.EditButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.EditButton.Location = new System.Drawing.Point(288, 376);
            this.EditButton.Name = "cmdEdit";
            this.EditButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.EditButton.Size = new System.Drawing.Size(105, 25);
            this.EditButton.TabIndex = 4;
            this.EditButton.Text = "&Edit";
            this.EditButton.UseVisualStyleBackColor = true;
            this.ExitButton.BackColor = System.Drawing.SystemColors.Control;
            this.ExitButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.ExitButton.Font = this.Font;
            this.ExitButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ExitButton.Location = new System.Drawing.Point(512, 376);
            this.ExitButton.Name = "cmdExit";
            this.ExitButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ExitButton.Size = new System.Drawing.Size(105, 25);
            this.ExitButton.TabIndex = 3;
            this.ExitButton.Text = "E&xit";
            this.ExitButton.UseVisualStyleBackColor = true;
            this.SaveButton.BackColor = System.Drawing.SystemColors.Control;
            this.SaveButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.SaveButton.Font = this.Font;
            this.SaveButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.SaveButton.Location = new System.Drawing.Point(400, 376);
            this.SaveButton.Name = "cmdSave";
            this.SaveButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.SaveButton.Size = new System.Drawing.Size(105, 25);
            this.SaveButton.TabIndex = 2;
            this.SaveButton.Text = "&Save";
            this.SaveButton.UseVisualStyleBackColor = true;
            this.PrintButton.BackColor = System.Drawing.SystemColors.Control;
            this.PrintButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.PrintButton.Font = this.Font;
            this.PrintButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.PrintButton.Location = new System.Drawing.Point(175, 376);
            this.PrintButton.Name = "cmdPrint";
            this.PrintButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.PrintButton.Size = new System.Drawing.Size(105, 25);
            this.PrintButton.TabIndex = 1;
            this.PrintButton.Text = "&Print";
            this.PrintButton.UseVisualStyleBackColor = true;
            this.TextFileTextBox.AcceptsReturn = true;
            this.TextFileTextBox.BackColor = System.Drawing.SystemColors.Window;
            this.TextFileTextBox.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.TextFileTextBox.Font = new System.Drawing.Font("Courier New", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TextFileTextBox.ForeColor = System.Drawing.SystemColors.WindowText;
            this.TextFileTextBox.Location = new System.Drawing.Point(9, 5);
            this.TextFileTextBox.MaxLength = 0;
            this.TextFileTextBox.Multiline = true;
            this.TextFileTextBox.Name = "txtTextFile";
            this.TextFileTextBox.ReadOnly = true;
            this.TextFileTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.TextFileTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.TextFileTextBox.Size = new System.Drawing.Size(609, 361);
            this.TextFileTextBox.TabIndex = 0;
            this.TextFileTextBox.WordWrap = false;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(627, 406);
            this.Controls.Add(this.EditButton);
            this.Controls.Add(this.ExitButton);
            this.Controls.Add(this.SaveButton);
            this.Controls.Add(this.PrintButton);
            this.Controls.Add(this.TextFileTextBox);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = this.Font;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Location = new System.Drawing.Point(3, 19);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmViewTextFile";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Macros";
            this.Load += new System.EventHandler(this.FormLoadHandler);
            this.ResumeLayout(false);
        }

        #endregion
        protected override void ApplyTranslations()
        {
            this.Text = TorroTec.TorroTec_Resources.Resources.Macros;
            EditButton.Text = TorroTec.TorroTec_Resources.Resources.Edit1;
            ExitButton.Text = TorroTec.TorroTec_Resources.Resources.Exit1;
            SaveButton.Text = TorroTec.TorroTec_Resources.Resources.Save1;
            PrintButton.Text = TorroTec.TorroTec_Resources.Resources.Print1;

        }

        // Saves textfile
        private void SaveTextFile()
        {
            // Overwrites the whole file with the box's text; if the write throws, the flag and
            // caption below are not reset.
            using (var sw = new StreamWriter(p_TextFilePath + p_TextFileName))
                sw.Write(TextFileTextBox.Text);

            _fileEdited = false;
            SetFormCaption();
        }

        // Loads textbox with contents out of file
        private void FormLoadHandler(object eventSender, EventArgs eventArgs)
        {
            _formLoading = true;

            SaveButton.Enabled = false;
            // Shows the plain file path as the title before any text is loaded; Save stays
            // disabled until Edit is pressed.
            SetFormCaption();

            bool fileNameExists = false;
            // If the file is not found, nothing is read and the text box is left as it is.
            if (modDatabaseTools.FileExists(p_TextFilePath, p_TextFileName, false, ref fileNameExists))
            {
                var fi = new FileInfo(p_TextFilePath + p_TextFileName);
                using (var sr = new StreamReader(p_TextFilePath + p_TextFileName))
                {
                    // fi.Length counts bytes while ReadBlock counts characters; for a 50,000-byte
                    // file the box gets the first 32,000 characters followed by the notice lines.
                    if (fi.Length > 32000)
                    {
                        // File is too long -- too long to edit in our file
                        var temp = new char[32001];
                        int charsRead = sr.ReadBlock(temp, 0, 32000);
                        string tempstring = new(temp, 0, charsRead);
                        tempstring += "\r\n   ...";
                        tempstring += "\r\n   ...";
                        tempstring += "\r\n   ...";
                        tempstring += "\r\n  The report file is too large to view in CALNEVIO.";
                        tempstring += "\r\n  You can use Word or Notepad to view the complete file.";
                        tempstring += "\r\n  Or use Print to print out the complete file.";
                        TextFileTextBox.Text = tempstring;
                        // Only part of the file is shown, so it stays read-only.
                        EditButton.Enabled = false;
                    }
                    else
                    {
                        // File is a manageable length -- read it in to our text box
                        TextFileTextBox.Text = sr.ReadToEnd();
                    }
                }
                _fileEdited = false;
            }

            // Cleared only after the text is set, so every later TextChanged marks the file as
            // edited.
            _formLoading = false;
        }

        // Sets form caption
        private void SetFormCaption()
        {
            this.Text = _fileEdited
                ? p_TextFilePath + p_TextFileName + "      (Modified)"
                : p_TextFilePath + p_TextFileName;
        }

        // Handles edit button
        private void EditButton_Click(System.Object sender, EventArgs e)
        {
            var t = TextFileTextBox;
            // Unlocks the box and puts the caret at the start; Edit then turns itself off and Save
            // becomes available.
            t.ReadOnly = false;
            t.SelectionStart = 0;
            t.Focus();

            EditButton.Enabled = false;
            SaveButton.Enabled = true;
        }

        // Handles save button 
        private void SaveButton_Click(System.Object sender, EventArgs e)
        {
            SaveTextFile();
        }

        // Handles exit button
        private void ExitButton_Click(System.Object sender, EventArgs e)
        {
            // Yes saves before closing, No closes without saving, and Cancel keeps the form open;
            // unmodified text closes straight away.
            if (_fileEdited)
            {
                DialogResult response = MessageBox.Show(TorroTec.TorroTec_Resources.Resources.DoYouWantToSaveTheChanges, TorroTec.TorroTec_Resources.Resources.SaveChanges, MessageBoxButtons.YesNoCancel);
                if (response == DialogResult.Cancel)
                    return;
                if (response == DialogResult.Yes)
                    SaveTextFile();
            }

            Close();
        }

        // Tracks changes in edit (multiline) textbox
        private void TextFileTextBox_TextChanged(object eventSender, EventArgs eventArgs)
        {
            if (!_formLoading)
            {
                _fileEdited = true;
                SetFormCaption();
            }
        }
    }
}
