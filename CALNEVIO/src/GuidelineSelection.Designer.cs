using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    internal partial class GuidelineSelection : TorroTec.FormTemplate
    {
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.Button cmdCancel;
        public System.Windows.Forms.Button cmdOK;
        public System.Windows.Forms.ComboBox cmbGuidelines;
        public System.Windows.Forms.Label lblQuestion;

        [System.Diagnostics.DebuggerNonUserCode()]
        public GuidelineSelection()
            : base()
        {
            this.InitializeComponent();
        }
        //Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(Disposing);
        }

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            this.cmdOK = new System.Windows.Forms.Button();
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            this.cmbGuidelines = new System.Windows.Forms.ComboBox();
            this.lblQuestion = new System.Windows.Forms.Label();
            this.SuspendLayout();
            //
            //cmdCancel
            //
            this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
            this.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdCancel.Font = this.Font;
            this.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdCancel.Location = new System.Drawing.Point(144, 82);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdCancel.Size = new System.Drawing.Size(121, 23);
            this.cmdCancel.TabIndex = 3;
            this.cmdCancel.Text = "&Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            //
            //cmdOK
            //
            this.cmdOK.BackColor = System.Drawing.SystemColors.Control;
            this.cmdOK.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdOK.Font = this.Font;
            this.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdOK.Location = new System.Drawing.Point(8, 82);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdOK.Size = new System.Drawing.Size(121, 23);
            this.cmdOK.TabIndex = 2;
            this.cmdOK.Text = "&OK";
            this.cmdOK.UseVisualStyleBackColor = true;
            //
            //cmbGuidelines
            //
            this.cmbGuidelines.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.cmbGuidelines.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cmbGuidelines.BackColor = System.Drawing.SystemColors.Window;
            this.cmbGuidelines.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmbGuidelines.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbGuidelines.Font = this.Font;
            this.cmbGuidelines.ForeColor = System.Drawing.SystemColors.WindowText;
            this.cmbGuidelines.Location = new System.Drawing.Point(8, 52);
            this.cmbGuidelines.Name = "cmbGuidelines";
            this.cmbGuidelines.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmbGuidelines.Size = new System.Drawing.Size(257, 21);
            this.cmbGuidelines.TabIndex = 1;
            //
            //lblQuestion
            //
            this.lblQuestion.BackColor = System.Drawing.SystemColors.Control;
            this.lblQuestion.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblQuestion.Font = this.Font;
            this.lblQuestion.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblQuestion.Location = new System.Drawing.Point(16, 7);
            this.lblQuestion.Name = "lblQuestion";
            this.lblQuestion.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblQuestion.Size = new System.Drawing.Size(249, 31);
            this.lblQuestion.TabIndex = 0;
            this.lblQuestion.Text = "lblQuestion";
            //
            //GuidelineSelection
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.cmdCancel;
            this.ClientSize = new System.Drawing.Size(274, 112);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.cmbGuidelines);
            this.Controls.Add(this.lblQuestion);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = this.Font;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Location = new System.Drawing.Point(3, 22);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmGetConfigurationDetail";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Guidelines";
            this.Load += new System.EventHandler(this.frmGetConfigurationDetail_Load);
            this.ResumeLayout(false);
        }

        protected override void ApplyTranslations()
        {
            cmdCancel.Text = Resources.Cancel1;
            cmdOK.Text = Resources.OK1;
            this.Text = Resources.Guidelines;
        }
    }
}
