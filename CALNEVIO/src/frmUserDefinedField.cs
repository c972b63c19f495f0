/*
 * Collects the definition of one user-defined field: a name, a description, a data type of Text or
 * Date, and a length. OK stores the trimmed inputs into private fields and closes the form, and
 * Cancel clears the stored name and closes it. The caller then reads the results through
 * RetrieveFormOptions, where an empty name stands for a dialog that defined no field. Load fills
 * the controls from those same private fields, but selecting the first type resets the length box,
 * so the form opens showing Text with length 10 whatever _fieldLength holds.
 */
using Microsoft.VisualBasic;
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using TorroTec;

namespace CALNEVIO
{
    class frmUserDefinedField : FormTemplate
    {
        #region " Windows Form Designer generated code "

        [System.Diagnostics.DebuggerNonUserCode]
        public frmUserDefinedField() : base()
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

        private IContainer? components;
        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.TextBox txtFieldName;
        public System.Windows.Forms.TextBox txtFieldDescription;
        public System.Windows.Forms.TextBox txtFieldLength;
        public System.Windows.Forms.ComboBox cmbFieldType;
        public System.Windows.Forms.Label lblFieldName;
        public System.Windows.Forms.Label lblFieldDescription;
        public System.Windows.Forms.Label lblFieldType;
        public System.Windows.Forms.Label Label1;
        public System.Windows.Forms.Label Label2;
        public System.Windows.Forms.GroupBox Frame1;
        public System.Windows.Forms.Button cmdOK;
        public System.Windows.Forms.Button cmdCancel;
        //Required by the Windows Form Designer

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new Container();
            this.ToolTip1 = new ToolTip(components);
            this.Frame1 = new GroupBox();
            this.txtFieldName = new TextBox();
            this.txtFieldName.KeyPress += new KeyPressEventHandler(this.txtFieldName_KeyPress);
            this.txtFieldDescription = new TextBox();
            this.txtFieldLength = new TextBox();
            this.cmbFieldType = new ComboBox();
            this.cmbFieldType.SelectedIndexChanged += new EventHandler(this.cmbFieldType_SelectedIndexChanged);
            this.lblFieldName = new Label();
            this.lblFieldDescription = new Label();
            this.lblFieldType = new Label();
            this.Label1 = new Label();
            this.Label2 = new Label();
            this.cmdOK = new Button();
            this.cmdOK.Click += new EventHandler(this.cmdOK_Click);
            this.cmdCancel = new Button();
            this.cmdCancel.Click += new EventHandler(this.cmdCancel_Click);
            this.Frame1.SuspendLayout();
            this.SuspendLayout();
            this.Frame1.BackColor = SystemColors.Control;
            this.Frame1.Controls.Add(this.txtFieldName);
            this.Frame1.Controls.Add(this.txtFieldDescription);
            this.Frame1.Controls.Add(this.txtFieldLength);
            this.Frame1.Controls.Add(this.cmbFieldType);
            this.Frame1.Controls.Add(this.lblFieldName);
            this.Frame1.Controls.Add(this.lblFieldDescription);
            this.Frame1.Controls.Add(this.lblFieldType);
            this.Frame1.Controls.Add(this.Label1);
            this.Frame1.Controls.Add(this.Label2);
            this.Frame1.Font = this.Font;
            this.Frame1.ForeColor = SystemColors.ControlText;
            this.Frame1.Location = new Point(8, 8);
            this.Frame1.Name = "Frame1";
            this.Frame1.Padding = new Padding(0);
            this.Frame1.RightToLeft = RightToLeft.No;
            this.Frame1.Size = new Size(441, 121);
            this.Frame1.TabIndex = 0;
            this.Frame1.TabStop = false;
            this.txtFieldName.AcceptsReturn = true;
            this.txtFieldName.BackColor = SystemColors.Window;
            this.txtFieldName.Cursor = Cursors.IBeam;
            this.txtFieldName.Font = this.Font;
            this.txtFieldName.ForeColor = SystemColors.WindowText;
            this.txtFieldName.Location = new Point(170, 16);
            this.txtFieldName.MaxLength = 8;
            this.txtFieldName.Name = "txtFieldName";
            this.txtFieldName.RightToLeft = RightToLeft.No;
            this.txtFieldName.Size = new Size(129, 19);
            this.txtFieldName.TabIndex = 3;
            this.txtFieldName.Text = "txtFieldName";
            this.txtFieldDescription.AcceptsReturn = true;
            this.txtFieldDescription.BackColor = SystemColors.Window;
            this.txtFieldDescription.Cursor = Cursors.IBeam;
            this.txtFieldDescription.Font = this.Font;
            this.txtFieldDescription.ForeColor = SystemColors.WindowText;
            this.txtFieldDescription.Location = new Point(152, 40);
            this.txtFieldDescription.MaxLength = 0;
            this.txtFieldDescription.Name = "txtFieldDescription";
            this.txtFieldDescription.RightToLeft = RightToLeft.No;
            this.txtFieldDescription.Size = new Size(281, 19);
            this.txtFieldDescription.TabIndex = 5;
            this.txtFieldDescription.Text = "txtFieldDescription";
            this.txtFieldLength.AcceptsReturn = true;
            this.txtFieldLength.BackColor = SystemColors.Window;
            this.txtFieldLength.Cursor = Cursors.IBeam;
            this.txtFieldLength.Font = this.Font;
            this.txtFieldLength.ForeColor = SystemColors.WindowText;
            this.txtFieldLength.Location = new Point(152, 88);
            this.txtFieldLength.MaxLength = 0;
            this.txtFieldLength.Name = "txtFieldLength";
            this.txtFieldLength.RightToLeft = RightToLeft.No;
            this.txtFieldLength.Size = new Size(89, 19);
            this.txtFieldLength.TabIndex = 9;
            this.txtFieldLength.Text = "txtFieldLength";
            this.cmbFieldType.AutoCompleteMode = AutoCompleteMode.Suggest;
            this.cmbFieldType.AutoCompleteSource = AutoCompleteSource.ListItems;
            this.cmbFieldType.BackColor = SystemColors.Window;
            this.cmbFieldType.Cursor = Cursors.Default;
            this.cmbFieldType.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbFieldType.Font = this.Font;
            this.cmbFieldType.ForeColor = SystemColors.WindowText;
            this.cmbFieldType.Location = new Point(152, 64);
            this.cmbFieldType.Name = "cmbFieldType";
            this.cmbFieldType.RightToLeft = RightToLeft.No;
            this.cmbFieldType.Size = new Size(153, 22);
            this.cmbFieldType.TabIndex = 7;
            this.lblFieldName.BackColor = SystemColors.Control;
            this.lblFieldName.Cursor = Cursors.Default;
            this.lblFieldName.Font = this.Font;
            this.lblFieldName.ForeColor = SystemColors.ControlText;
            this.lblFieldName.Location = new Point(8, 17);
            this.lblFieldName.Name = "lblFieldName";
            this.lblFieldName.RightToLeft = RightToLeft.No;
            this.lblFieldName.Size = new Size(137, 17);
            this.lblFieldName.TabIndex = 1;
            this.lblFieldName.Text = "Field name";
            this.lblFieldDescription.BackColor = SystemColors.Control;
            this.lblFieldDescription.Cursor = Cursors.Default;
            this.lblFieldDescription.Font = this.Font;
            this.lblFieldDescription.ForeColor = SystemColors.ControlText;
            this.lblFieldDescription.Location = new Point(8, 41);
            this.lblFieldDescription.Name = "lblFieldDescription";
            this.lblFieldDescription.RightToLeft = RightToLeft.No;
            this.lblFieldDescription.Size = new Size(137, 17);
            this.lblFieldDescription.TabIndex = 4;
            this.lblFieldDescription.Text = "Description";
            this.lblFieldType.BackColor = SystemColors.Control;
            this.lblFieldType.Cursor = Cursors.Default;
            this.lblFieldType.Font = this.Font;
            this.lblFieldType.ForeColor = SystemColors.ControlText;
            this.lblFieldType.Location = new Point(8, 65);
            this.lblFieldType.Name = "lblFieldType";
            this.lblFieldType.RightToLeft = RightToLeft.No;
            this.lblFieldType.Size = new Size(137, 17);
            this.lblFieldType.TabIndex = 6;
            this.lblFieldType.Text = "Data type";
            this.Label1.BackColor = SystemColors.Control;
            this.Label1.Cursor = Cursors.Default;
            this.Label1.Font = this.Font;
            this.Label1.ForeColor = SystemColors.ControlText;
            this.Label1.Location = new Point(8, 89);
            this.Label1.Name = "Label1";
            this.Label1.RightToLeft = RightToLeft.No;
            this.Label1.Size = new Size(137, 17);
            this.Label1.TabIndex = 8;
            this.Label1.Text = "Length";
            this.Label2.BackColor = SystemColors.Control;
            this.Label2.Cursor = Cursors.Default;
            this.Label2.Font = this.Font;
            this.Label2.ForeColor = SystemColors.ControlText;
            this.Label2.Location = new Point(155, 18);
            this.Label2.Name = "Label2";
            this.Label2.RightToLeft = RightToLeft.No;
            this.Label2.Size = new Size(41, 17);
            this.Label2.TabIndex = 2;
            this.Label2.Text = "X_";
            this.cmdOK.BackColor = SystemColors.Control;
            this.cmdOK.Cursor = Cursors.Default;
            this.cmdOK.Font = this.Font;
            this.cmdOK.ForeColor = SystemColors.ControlText;
            this.cmdOK.Location = new Point(232, 144);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.RightToLeft = RightToLeft.No;
            this.cmdOK.Size = new Size(105, 25);
            this.cmdOK.TabIndex = 10;
            this.cmdOK.Text = "&OK";
            this.cmdOK.UseVisualStyleBackColor = true;
            this.cmdCancel.BackColor = SystemColors.Control;
            this.cmdCancel.Cursor = Cursors.Default;
            this.cmdCancel.Font = this.Font;
            this.cmdCancel.ForeColor = SystemColors.ControlText;
            this.cmdCancel.Location = new Point(344, 144);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.RightToLeft = RightToLeft.No;
            this.cmdCancel.Size = new Size(105, 25);
            this.cmdCancel.TabIndex = 11;
            this.cmdCancel.Text = "&Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            this.AutoScaleDimensions = new SizeF(6f, 14f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.Control;
            this.ClientSize = new Size(458, 181);
            this.Controls.Add(this.Frame1);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.cmdCancel);
            this.Cursor = Cursors.Default;
            this.Font = this.Font;
            this.FormBorderStyle = FormBorderStyle.Sizable;
            this.Location = new Point(75, 156);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmUserDefinedField";
            this.RightToLeft = RightToLeft.No;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "User-defined field";
            this.Frame1.ResumeLayout(false);
            this.Load += new EventHandler(this.frmUserDefinedField_Load);
            this.ResumeLayout(false);
        }

        #endregion

        /// <summary>
        /// Hold the dialog's results between cmdOK_Click and RetrieveFormOptions; an empty
        /// _fieldName means no field was defined.
        /// </summary>
        private string _fieldDescription = string.Empty;
        private string _fieldName = string.Empty;
        private string _fieldType = string.Empty;
        /// <summary>
        /// Default length, also used when the typed length parses to 0.
        /// </summary>
        private int _fieldLength = 10;

        protected override void ApplyTranslations()
        {

            lblFieldName.Text = TorroTec.TorroTec_Resources.Resources.FieldName;
            lblFieldDescription.Text = TorroTec.TorroTec_Resources.Resources.Description;
            lblFieldType.Text = TorroTec.TorroTec_Resources.Resources.DataType;
            Label1.Text = TorroTec.TorroTec_Resources.Resources.Length;
            Label2.Text = TorroTec.TorroTec_Resources.Resources.X;
            cmdOK.Text = TorroTec.TorroTec_Resources.Resources.OK1;
            cmdCancel.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
            this.Text = TorroTec.TorroTec_Resources.Resources.UserDefinedField;

        }

        // Returns field name, description, type, and length from the form
        public void RetrieveFormOptions(ref string FieldName, ref string FieldDesc, ref string FieldType, ref int FieldLength)
        {
            // An empty name, as left by Cancel, returns a blank description and type with length
            // 0, and leaves FieldName as the caller passed it.
            if (!string.IsNullOrEmpty(_fieldName))
            {
                // Double quotes become apostrophes in both name and description, and the stored
                // values are changed as well as the returned ones.
                _fieldName = _fieldName.Replace("\"", "'");
                _fieldDescription = _fieldDescription.Replace("\"", "'");
                // The "X_" prefix matches the label shown before the name box; the combined name
                // then goes through SmartUpperCase and ValidateDBaseFieldName.
                FieldName = modDatabaseTools.ValidateDBaseFieldName("X_" + modDatabaseTools.SmartUpperCase(_fieldName));
                FieldDesc = _fieldDescription;
                FieldType = _fieldType;
                FieldLength = _fieldLength;
            }
            else
            {
                FieldDesc = string.Empty;
                FieldType = string.Empty;
                FieldLength = 0;
            }
        }

        // Handles field type combo
        private void cmbFieldType_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            switch (cmbFieldType.SelectedIndex)
            {
                case 0: // Text
                    {
                        // Text restores the default length 10 and lets it be edited; Date fixes it
                        // at 8 and locks the box, which also discards any length typed before
                        // switching.
                        txtFieldLength.Text = 10.ToString();
                        txtFieldLength.Enabled = true;
                        break;
                    }
                case 1: // Date
                    {
                        txtFieldLength.Text = 8.ToString();
                        txtFieldLength.Enabled = false;
                        break;
                    }
            }
        }

        // Handles cancel button
        private void cmdCancel_Click(object eventSender, EventArgs eventArgs)
        {
            _fieldName = string.Empty;
            Close();
        }

        // Handles OK button
        private void cmdOK_Click(object eventSender, EventArgs eventArgs)
        {
            _fieldName = txtFieldName.Text.Trim();
            _fieldDescription = txtFieldDescription.Text.Trim();

            // Name and description each fill in for the other when blank: with an empty name and
            // description "Customer region", the name becomes "CUSTOMER" (first 8 characters,
            // trimmed, upper-cased).
            if (string.IsNullOrEmpty(_fieldDescription))
                _fieldDescription = _fieldName;

            // If both are blank, the name stays empty and RetrieveFormOptions reports that no
            // field was defined.
            if (string.IsNullOrEmpty(_fieldName))
                _fieldName = Strings.Left(_fieldDescription, 8).Trim().NullSafeUpperInvariant();

            switch (cmbFieldType.SelectedIndex)
            {
                case 0: // Text
                    {
                        _fieldType = FieldTypes.Text;
                        break;
                    }
                case 1: // Date
                    {
                        _fieldType = FieldTypes.Date_;
                        break;
                    }
            }

            // Val reads the leading number and ignores the rest, so "12abc" gives 12, "7.5" rounds
            // to 8, and text with no number gives 0, which falls back to 10.
            _fieldLength = (int)Math.Round(Conversion.Val(txtFieldLength.Text));
            if (_fieldLength == 0)
                _fieldLength = 10;

            Close();
        }

        // Loads the form
        private void frmUserDefinedField_Load(object eventSender, EventArgs eventArgs)
        {
            txtFieldName.Text = _fieldName;
            txtFieldDescription.Text = _fieldDescription;
            txtFieldLength.Text = _fieldLength.ToString();
            // The order in which items are added sets the indexes that both switches use: 0 is
            // Text and 1 is Date.
            cmbFieldType.Items.Add(TorroTec.TorroTec_Resources.Resources.Text);
            cmbFieldType.Items.Add(TorroTec.TorroTec_Resources.Resources.Date_);
            // Selecting index 0 fires cmbFieldType_SelectedIndexChanged, which overwrites the
            // length set above with 10.
            cmbFieldType.SelectedIndex = 0;
        }

        // Validates characters in field name as they are typed
        private void txtFieldName_KeyPress(object eventSender, KeyPressEventArgs eventArgs)
        {
            // The typed character is run through SmartUpperCase, and the first character of the
            // result replaces it; a resulting code of 0 swallows the keystroke.
            int iChar = Strings.Asc(eventArgs.KeyChar);
            iChar = Strings.Asc(modDatabaseTools.SmartUpperCase(Strings.Chr(iChar).ToString()));
            eventArgs.KeyChar = Strings.Chr(iChar);
            if (iChar == 0)
            {
                eventArgs.Handled = true;
            }
        }
    }
}
