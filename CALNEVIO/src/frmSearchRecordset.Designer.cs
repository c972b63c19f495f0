using System;
using System.Drawing;
using System.Windows.Forms;

namespace CALNEVIO
{
    internal partial class frmSearchRecordset
    {
        private System.ComponentModel.IContainer components;
        public ToolTip ToolTip1;
        public Button ReplaceAllButton;
        public Button ReplaceOneButton;
        public TextBox _txtSearchText_2;
        public ComboBox _cmbMatchCriteria_3;
        public ComboBox _cmbMatchCriteria_2;
        public Button Cancel_Button_1;
        public Button FindNextButton_2;
        public Button FindFirstButton_2;
        public TextBox txtSearchText2;
        public Label SearchLabel_2;
        public Label SearchLabel_3;
        public GroupBox Frame1;
        public TextBox SearchTextBox;
        public Button FindFirstButton;
        public Button FindNextButton;
        public Button Cancel_Button_2;
        public ComboBox cmbMatchCriteria1;
        public ComboBox cmbMatchCriteria2;
        public Label SearchLabel;
        public GroupBox fraSearch;
        internal CheckBox ExactMatchCheckbox;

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
            this.components = new System.ComponentModel.Container();
            this.ToolTip1 = new ToolTip(this.components);
            this.Frame1 = new GroupBox();
            this.ReplaceAllButton = new Button();
            this.ReplaceOneButton = new Button();
            this._txtSearchText_2 = new TextBox();
            this._cmbMatchCriteria_3 = new ComboBox();
            this._cmbMatchCriteria_2 = new ComboBox();
            this.Cancel_Button_1 = new Button();
            this.Cancel_Button_1.Click += new EventHandler(this.cmdCancel_Click);
            this.FindNextButton_2 = new Button();
            this.FindFirstButton_2 = new Button();
            this.txtSearchText2 = new TextBox();
            this.txtSearchText2.KeyDown += new KeyEventHandler(this.InvokeSearchFromKeyboard);
            this.SearchLabel_2 = new Label();
            this.SearchLabel_3 = new Label();
            this.fraSearch = new GroupBox();
            this.ExactMatchCheckbox = new CheckBox();
            this.SearchTextBox = new TextBox();
            this.SearchTextBox.KeyDown += new KeyEventHandler(this.InvokeSearchFromKeyboard);
            this.FindFirstButton = new Button();
            this.FindFirstButton.Click += new EventHandler(this.cmdFind_Click);
            this.FindNextButton = new Button();
            this.FindNextButton.Click += new EventHandler(this.cmdFind_Click);
            this.Cancel_Button_2 = new Button();
            this.Cancel_Button_2.Click += new EventHandler(this.cmdCancel_Click);
            this.cmbMatchCriteria1 = new ComboBox();
            this.cmbMatchCriteria2 = new ComboBox();
            this.SearchLabel = new Label();
            this.Frame1.SuspendLayout();
            this.fraSearch.SuspendLayout();
            this.SuspendLayout();
            // 
            // Frame1
            // 
            this.Frame1.BackColor = SystemColors.Control;
            this.Frame1.Controls.Add(this.ReplaceAllButton);
            this.Frame1.Controls.Add(this.ReplaceOneButton);
            this.Frame1.Controls.Add(this._txtSearchText_2);
            this.Frame1.Controls.Add(this._cmbMatchCriteria_3);
            this.Frame1.Controls.Add(this._cmbMatchCriteria_2);
            this.Frame1.Controls.Add(this.Cancel_Button_1);
            this.Frame1.Controls.Add(this.FindNextButton_2);
            this.Frame1.Controls.Add(this.FindFirstButton_2);
            this.Frame1.Controls.Add(this.txtSearchText2);
            this.Frame1.Controls.Add(this.SearchLabel_2);
            this.Frame1.Controls.Add(this.SearchLabel_3);
            this.Frame1.Font = this.Font;
            this.Frame1.ForeColor = SystemColors.ControlText;
            this.Frame1.Location = new Point(119, 71);
            this.Frame1.Name = "Frame1";
            this.Frame1.Padding = new Padding(0);
            this.Frame1.RightToLeft = RightToLeft.No;
            this.Frame1.Size = new Size(406, 157);
            this.Frame1.TabIndex = 8;
            this.Frame1.TabStop = false;
            this.Frame1.Visible = false;
            // 
            // ReplaceAllButton
            // 
            this.ReplaceAllButton.BackColor = SystemColors.Control;
            this.ReplaceAllButton.Cursor = Cursors.Default;
            this.ReplaceAllButton.Font = this.Font;
            this.ReplaceAllButton.ForeColor = SystemColors.ControlText;
            this.ReplaceAllButton.Location = new Point(270, 100);
            this.ReplaceAllButton.Name = "_cmdFindIsolate_5";
            this.ReplaceAllButton.RightToLeft = RightToLeft.No;
            this.ReplaceAllButton.Size = new Size(129, 23);
            this.ReplaceAllButton.TabIndex = 19;
            this.ReplaceAllButton.Text = "Replace &all";
            this.ReplaceAllButton.UseVisualStyleBackColor = true;
            // 
            // ReplaceOneButton
            // 
            this.ReplaceOneButton.BackColor = SystemColors.Control;
            this.ReplaceOneButton.Cursor = Cursors.Default;
            this.ReplaceOneButton.Font = this.Font;
            this.ReplaceOneButton.ForeColor = SystemColors.ControlText;
            this.ReplaceOneButton.Location = new Point(270, 71);
            this.ReplaceOneButton.Name = "_cmdFindIsolate_4";
            this.ReplaceOneButton.RightToLeft = RightToLeft.No;
            this.ReplaceOneButton.Size = new Size(129, 23);
            this.ReplaceOneButton.TabIndex = 18;
            this.ReplaceOneButton.Text = "&Replace";
            this.ReplaceOneButton.UseVisualStyleBackColor = true;
            // 
            // _txtSearchText_2
            // 
            this._txtSearchText_2.AcceptsReturn = true;
            this._txtSearchText_2.BackColor = SystemColors.Window;
            this._txtSearchText_2.Cursor = Cursors.IBeam;
            this._txtSearchText_2.Font = this.Font;
            this._txtSearchText_2.ForeColor = SystemColors.WindowText;
            this._txtSearchText_2.Location = new Point(69, 45);
            this._txtSearchText_2.MaxLength = 0;
            this._txtSearchText_2.Name = "_txtSearchText_2";
            this._txtSearchText_2.RightToLeft = RightToLeft.No;
            this._txtSearchText_2.Size = new Size(161, 20);
            this._txtSearchText_2.TabIndex = 16;
            this._txtSearchText_2.Text = "txtSearchText";
            // 
            // _cmbMatchCriteria_3
            // 
            this._cmbMatchCriteria_3.AutoCompleteMode = AutoCompleteMode.Suggest;
            this._cmbMatchCriteria_3.AutoCompleteSource = AutoCompleteSource.ListItems;
            this._cmbMatchCriteria_3.BackColor = SystemColors.Window;
            this._cmbMatchCriteria_3.Cursor = Cursors.Default;
            this._cmbMatchCriteria_3.DropDownStyle = ComboBoxStyle.DropDownList;
            this._cmbMatchCriteria_3.Font = this.Font;
            this._cmbMatchCriteria_3.ForeColor = SystemColors.WindowText;
            this._cmbMatchCriteria_3.Location = new Point(6, 104);
            this._cmbMatchCriteria_3.Name = "_cmbMatchCriteria_3";
            this._cmbMatchCriteria_3.RightToLeft = RightToLeft.No;
            this._cmbMatchCriteria_3.Size = new Size(249, 21);
            this._cmbMatchCriteria_3.TabIndex = 14;
            // 
            // _cmbMatchCriteria_2
            // 
            this._cmbMatchCriteria_2.AutoCompleteMode = AutoCompleteMode.Suggest;
            this._cmbMatchCriteria_2.AutoCompleteSource = AutoCompleteSource.ListItems;
            this._cmbMatchCriteria_2.BackColor = SystemColors.Window;
            this._cmbMatchCriteria_2.Cursor = Cursors.Default;
            this._cmbMatchCriteria_2.DropDownStyle = ComboBoxStyle.DropDownList;
            this._cmbMatchCriteria_2.Font = this.Font;
            this._cmbMatchCriteria_2.ForeColor = SystemColors.WindowText;
            this._cmbMatchCriteria_2.Location = new Point(6, 82);
            this._cmbMatchCriteria_2.Name = "_cmbMatchCriteria_2";
            this._cmbMatchCriteria_2.RightToLeft = RightToLeft.No;
            this._cmbMatchCriteria_2.Size = new Size(249, 21);
            this._cmbMatchCriteria_2.TabIndex = 13;
            // 
            // Cancel_Button_1
            // 
            this.Cancel_Button_1.BackColor = SystemColors.Control;
            this.Cancel_Button_1.Cursor = Cursors.Default;
            this.Cancel_Button_1.Font = this.Font;
            this.Cancel_Button_1.ForeColor = SystemColors.ControlText;
            this.Cancel_Button_1.Location = new Point(270, 128);
            this.Cancel_Button_1.Name = "cmdCancel1";
            this.Cancel_Button_1.RightToLeft = RightToLeft.No;
            this.Cancel_Button_1.Size = new Size(129, 23);
            this.Cancel_Button_1.TabIndex = 12;
            this.Cancel_Button_1.Text = "&Cancel";
            this.Cancel_Button_1.UseVisualStyleBackColor = true;
            // 
            // FindNextButton_2
            // 
            this.FindNextButton_2.BackColor = SystemColors.Control;
            this.FindNextButton_2.Cursor = Cursors.Default;
            this.FindNextButton_2.Font = this.Font;
            this.FindNextButton_2.ForeColor = SystemColors.ControlText;
            this.FindNextButton_2.Location = new Point(270, 43);
            this.FindNextButton_2.Name = "_cmdFindIsolate_3";
            this.FindNextButton_2.RightToLeft = RightToLeft.No;
            this.FindNextButton_2.Size = new Size(129, 23);
            this.FindNextButton_2.TabIndex = 11;
            this.FindNextButton_2.Text = "Find &next";
            this.FindNextButton_2.UseVisualStyleBackColor = true;
            // 
            // FindFirstButton_2
            // 
            this.FindFirstButton_2.BackColor = SystemColors.Control;
            this.FindFirstButton_2.Cursor = Cursors.Default;
            this.FindFirstButton_2.Font = this.Font;
            this.FindFirstButton_2.ForeColor = SystemColors.ControlText;
            this.FindFirstButton_2.Location = new Point(270, 14);
            this.FindFirstButton_2.Name = "_cmdFindIsolate_2";
            this.FindFirstButton_2.RightToLeft = RightToLeft.No;
            this.FindFirstButton_2.Size = new Size(129, 23);
            this.FindFirstButton_2.TabIndex = 10;
            this.FindFirstButton_2.Text = "Find &first";
            this.FindFirstButton_2.UseVisualStyleBackColor = true;
            // 
            // txtSearchText2
            // 
            this.txtSearchText2.AcceptsReturn = true;
            this.txtSearchText2.BackColor = SystemColors.Window;
            this.txtSearchText2.Cursor = Cursors.IBeam;
            this.txtSearchText2.Font = this.Font;
            this.txtSearchText2.ForeColor = SystemColors.WindowText;
            this.txtSearchText2.Location = new Point(70, 21);
            this.txtSearchText2.MaxLength = 0;
            this.txtSearchText2.Name = "txtSearchText2";
            this.txtSearchText2.RightToLeft = RightToLeft.No;
            this.txtSearchText2.Size = new Size(161, 20);
            this.txtSearchText2.TabIndex = 9;
            this.txtSearchText2.Text = "txtSearchText";
            // 
            // SearchLabel_2
            // 
            this.SearchLabel_2.BackColor = SystemColors.Control;
            this.SearchLabel_2.Cursor = Cursors.Default;
            this.SearchLabel_2.Font = this.Font;
            this.SearchLabel_2.ForeColor = SystemColors.ControlText;
            this.SearchLabel_2.Location = new Point(5, 45);
            this.SearchLabel_2.Name = "_Label1_2";
            this.SearchLabel_2.RightToLeft = RightToLeft.No;
            this.SearchLabel_2.Size = new Size(57, 16);
            this.SearchLabel_2.TabIndex = 17;
            this.SearchLabel_2.Text = "&Search";
            // 
            // SearchLabel_3
            // 
            this.SearchLabel_3.BackColor = SystemColors.Control;
            this.SearchLabel_3.Cursor = Cursors.Default;
            this.SearchLabel_3.Font = this.Font;
            this.SearchLabel_3.ForeColor = SystemColors.ControlText;
            this.SearchLabel_3.Location = new Point(6, 20);
            this.SearchLabel_3.Name = "lblSearch2";
            this.SearchLabel_3.RightToLeft = RightToLeft.No;
            this.SearchLabel_3.Size = new Size(57, 16);
            this.SearchLabel_3.TabIndex = 15;
            this.SearchLabel_3.Text = "&Search";
            // 
            // fraSearch
            // 
            this.fraSearch.BackColor = SystemColors.Control;
            this.fraSearch.Controls.Add(this.ExactMatchCheckbox);
            this.fraSearch.Controls.Add(this.SearchTextBox);
            this.fraSearch.Controls.Add(this.FindFirstButton);
            this.fraSearch.Controls.Add(this.FindNextButton);
            this.fraSearch.Controls.Add(this.Cancel_Button_2);
            this.fraSearch.Controls.Add(this.cmbMatchCriteria1);
            this.fraSearch.Controls.Add(this.cmbMatchCriteria2);
            this.fraSearch.Controls.Add(this.SearchLabel);
            this.fraSearch.Font = this.Font;
            this.fraSearch.ForeColor = SystemColors.ControlText;
            this.fraSearch.Location = new Point(10, 2);
            this.fraSearch.Name = "fraSearch";
            this.fraSearch.Padding = new Padding(0);
            this.fraSearch.RightToLeft = RightToLeft.No;
            this.fraSearch.Size = new Size(406, 108);
            this.fraSearch.TabIndex = 0;
            this.fraSearch.TabStop = false;
            // 
            // ExactMatchCheckbox
            // 
            this.ExactMatchCheckbox.AutoSize = true;
            this.ExactMatchCheckbox.CheckAlign = ContentAlignment.MiddleRight;
            this.ExactMatchCheckbox.Checked = true;
            this.ExactMatchCheckbox.CheckState = CheckState.Checked;
            this.ExactMatchCheckbox.Location = new Point(238, 26);
            this.ExactMatchCheckbox.Name = "cxSrch";
            this.ExactMatchCheckbox.Size = new Size(15, 14);
            this.ExactMatchCheckbox.TabIndex = 8;
            this.ExactMatchCheckbox.UseVisualStyleBackColor = true;
            // 
            // SearchTextBox
            // 
            this.SearchTextBox.BackColor = SystemColors.Window;
            this.SearchTextBox.Cursor = Cursors.IBeam;
            this.SearchTextBox.Font = this.Font;
            this.SearchTextBox.ForeColor = SystemColors.WindowText;
            this.SearchTextBox.Location = new Point(70, 21);
            this.SearchTextBox.MaxLength = 0;
            this.SearchTextBox.Name = "txtSearchText1";
            this.SearchTextBox.RightToLeft = RightToLeft.No;
            this.SearchTextBox.Size = new Size(161, 20);
            this.SearchTextBox.TabIndex = 6;
            this.SearchTextBox.Text = "txtSearchText";
            // 
            // FindFirstButton
            // 
            this.FindFirstButton.BackColor = SystemColors.Control;
            this.FindFirstButton.Cursor = Cursors.Default;
            this.FindFirstButton.Font = this.Font;
            this.FindFirstButton.ForeColor = SystemColors.ControlText;
            this.FindFirstButton.Location = new Point(270, 14);
            this.FindFirstButton.Name = "cmdFindFirst";
            this.FindFirstButton.RightToLeft = RightToLeft.No;
            this.FindFirstButton.Size = new Size(129, 23);
            this.FindFirstButton.TabIndex = 5;
            this.FindFirstButton.Text = "Find &first";
            this.FindFirstButton.UseVisualStyleBackColor = true;
            // 
            // FindNextButton
            // 
            this.FindNextButton.BackColor = SystemColors.Control;
            this.FindNextButton.Cursor = Cursors.Default;
            this.FindNextButton.Font = this.Font;
            this.FindNextButton.ForeColor = SystemColors.ControlText;
            this.FindNextButton.Location = new Point(270, 44);
            this.FindNextButton.Name = "cmdFindNext";
            this.FindNextButton.RightToLeft = RightToLeft.No;
            this.FindNextButton.Size = new Size(129, 23);
            this.FindNextButton.TabIndex = 4;
            this.FindNextButton.Text = "Find &next";
            this.FindNextButton.UseVisualStyleBackColor = true;
            // 
            // Cancel_Button_2
            // 
            this.Cancel_Button_2.BackColor = SystemColors.Control;
            this.Cancel_Button_2.Cursor = Cursors.Default;
            this.Cancel_Button_2.Font = this.Font;
            this.Cancel_Button_2.ForeColor = SystemColors.ControlText;
            this.Cancel_Button_2.Location = new Point(270, 73);
            this.Cancel_Button_2.Name = "cmdCancel2";
            this.Cancel_Button_2.RightToLeft = RightToLeft.No;
            this.Cancel_Button_2.Size = new Size(129, 23);
            this.Cancel_Button_2.TabIndex = 3;
            this.Cancel_Button_2.Text = "&Cancel";
            this.Cancel_Button_2.UseVisualStyleBackColor = true;
            // 
            // cmbMatchCriteria1
            // 
            this.cmbMatchCriteria1.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.cmbMatchCriteria1.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.cmbMatchCriteria1.BackColor = SystemColors.Window;
            this.cmbMatchCriteria1.Cursor = Cursors.Default;
            this.cmbMatchCriteria1.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbMatchCriteria1.Font = this.Font;
            this.cmbMatchCriteria1.ForeColor = SystemColors.WindowText;
            this.cmbMatchCriteria1.Location = new Point(6, 51);
            this.cmbMatchCriteria1.Name = "cmbMatchCriteria1";
            this.cmbMatchCriteria1.RightToLeft = RightToLeft.No;
            this.cmbMatchCriteria1.Size = new Size(249, 21);
            this.cmbMatchCriteria1.TabIndex = 2;
            // 
            // cmbMatchCriteria2
            // 
            this.cmbMatchCriteria2.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.cmbMatchCriteria2.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.cmbMatchCriteria2.BackColor = SystemColors.Window;
            this.cmbMatchCriteria2.Cursor = Cursors.Default;
            this.cmbMatchCriteria2.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbMatchCriteria2.Font = this.Font;
            this.cmbMatchCriteria2.ForeColor = SystemColors.WindowText;
            this.cmbMatchCriteria2.Location = new Point(6, 73);
            this.cmbMatchCriteria2.Name = "cmbMatchCriteria2";
            this.cmbMatchCriteria2.RightToLeft = RightToLeft.No;
            this.cmbMatchCriteria2.Size = new Size(249, 21);
            this.cmbMatchCriteria2.TabIndex = 1;
            // 
            // SearchLabel
            // 
            this.SearchLabel.BackColor = SystemColors.Control;
            this.SearchLabel.Cursor = Cursors.Default;
            this.SearchLabel.Font = this.Font;
            this.SearchLabel.ForeColor = SystemColors.ControlText;
            this.SearchLabel.Location = new Point(6, 21);
            this.SearchLabel.Name = "lblSearch1";
            this.SearchLabel.RightToLeft = RightToLeft.No;
            this.SearchLabel.Size = new Size(57, 16);
            this.SearchLabel.TabIndex = 7;
            this.SearchLabel.Text = "&Search";
            // 
            // frmSearchRecordset
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.Control;
            this.ClientSize = new Size(422, 111);
            this.Controls.Add(this.Frame1);
            this.Controls.Add(this.fraSearch);
            this.Cursor = Cursors.Default;
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.Location = new Point(186, 224);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmSearchRecordset";
            this.SizeGripStyle = SizeGripStyle.Hide;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Search";
            this.Frame1.ResumeLayout(false);
            this.Frame1.PerformLayout();
            this.fraSearch.ResumeLayout(false);
            this.fraSearch.PerformLayout();
            this.KeyUp += new KeyEventHandler(this.EscapePressedAnywhereOnForm);
            this.FormClosed += new FormClosedEventHandler(this.frmSearchRecordset_FormClosed);
            this.Load += new EventHandler(this.frmSearchRecordset_Load);
            this.ResumeLayout(false);
        }
    }
}
