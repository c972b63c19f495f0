namespace CALNEVIO
{
    partial class frmAbxBreakpointsSpeciesAdd : global::TorroTec.FormTemplate
    {
        //Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(Disposing);
        }

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.CheckBox chkExtendedList;
        public System.Windows.Forms.ListBox lstOrganismList;
        public System.Windows.Forms.CheckBox chkOrganismGroups;
        public System.Windows.Forms.GroupBox Frame3;
        public System.Windows.Forms.ListBox lstLocalAntibioticList;
        public System.Windows.Forms.GroupBox Frame2;
        public System.Windows.Forms.Button cmdCancel;
        public System.Windows.Forms.Button cmdOK;
        public System.Windows.Forms.Label lblOrganismCode;
        public System.Windows.Forms.Label lblAntibioticCode;
        public System.Windows.Forms.Label Label6;
        public System.Windows.Forms.Label Label4;
        public System.Windows.Forms.Label Label5;
        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.
        //Do not modify it using the code editor.
        internal System.Windows.Forms.SplitContainer MainSplitContainer;
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.Frame3 = new System.Windows.Forms.GroupBox();
            this.chkExtendedList = new System.Windows.Forms.CheckBox();
            this.chkExtendedList.CheckStateChanged += new System.EventHandler(this.chkExtendedList_CheckStateChanged);
            this.lstOrganismList = new System.Windows.Forms.ListBox();
            this.lstOrganismList.SelectedIndexChanged += new System.EventHandler(this.lstOrganismList_SelectedIndexChanged);
            this.chkOrganismGroups = new System.Windows.Forms.CheckBox();
            this.chkOrganismGroups.CheckStateChanged += new System.EventHandler(this.chkOrganismGroups_CheckStateChanged);
            this.Frame2 = new System.Windows.Forms.GroupBox();
            this.lstLocalAntibioticList = new System.Windows.Forms.ListBox();
            this.lstLocalAntibioticList.SelectedIndexChanged += new System.EventHandler(this.lstLocalAntibioticList_SelectedIndexChanged);
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
            this.cmdOK = new System.Windows.Forms.Button();
            this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
            this.lblOrganismCode = new System.Windows.Forms.Label();
            this.lblAntibioticCode = new System.Windows.Forms.Label();
            this.Label6 = new System.Windows.Forms.Label();
            this.Label4 = new System.Windows.Forms.Label();
            this.Label5 = new System.Windows.Forms.Label();
            this.MainSplitContainer = new System.Windows.Forms.SplitContainer();
            this.Frame3.SuspendLayout();
            this.Frame2.SuspendLayout();
            (this.MainSplitContainer as System.ComponentModel.ISupportInitialize).BeginInit();
            this.MainSplitContainer.Panel1.SuspendLayout();
            this.MainSplitContainer.Panel2.SuspendLayout();
            this.MainSplitContainer.SuspendLayout();
            this.SuspendLayout();
            //
            //Frame3
            //
            this.Frame3.BackColor = System.Drawing.SystemColors.Control;
            this.Frame3.Controls.Add(this.chkExtendedList);
            this.Frame3.Controls.Add(this.lstOrganismList);
            this.Frame3.Controls.Add(this.chkOrganismGroups);
            this.Frame3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Frame3.Font = this.Font;
            this.Frame3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Frame3.Location = new System.Drawing.Point(0, 0);
            this.Frame3.Name = "Frame3";
            this.Frame3.Padding = new System.Windows.Forms.Padding(0);
            this.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Frame3.Size = new System.Drawing.Size(358, 319);
            this.Frame3.TabIndex = 4;
            this.Frame3.TabStop = false;
            this.Frame3.Text = "Organism list";
            //
            //chkExtendedList
            //
            this.chkExtendedList.BackColor = System.Drawing.SystemColors.Control;
            this.chkExtendedList.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkExtendedList.Font = this.Font;
            this.chkExtendedList.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkExtendedList.Location = new System.Drawing.Point(3, 15);
            this.chkExtendedList.Name = "chkExtendedList";
            this.chkExtendedList.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkExtendedList.Size = new System.Drawing.Size(121, 16);
            this.chkExtendedList.TabIndex = 7;
            this.chkExtendedList.Text = "&Extended list";
            this.chkExtendedList.UseVisualStyleBackColor = true;
            //
            //lstOrganismList
            //
            this.lstOrganismList.Anchor = ((System.Windows.Forms.AnchorStyles)(((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right))));
            this.lstOrganismList.BackColor = System.Drawing.SystemColors.Window;
            this.lstOrganismList.Cursor = System.Windows.Forms.Cursors.Default;
            this.lstOrganismList.Font = this.Font;
            this.lstOrganismList.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lstOrganismList.Location = new System.Drawing.Point(3, 38);
            this.lstOrganismList.Name = "lstOrganismList";
            this.lstOrganismList.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lstOrganismList.Size = new System.Drawing.Size(352, 277);
            this.lstOrganismList.TabIndex = 6;
            //
            //chkOrganismGroups
            //
            this.chkOrganismGroups.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.chkOrganismGroups.BackColor = System.Drawing.SystemColors.Control;
            this.chkOrganismGroups.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkOrganismGroups.Font = this.Font;
            this.chkOrganismGroups.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkOrganismGroups.Location = new System.Drawing.Point(177, 14);
            this.chkOrganismGroups.Name = "chkOrganismGroups";
            this.chkOrganismGroups.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkOrganismGroups.Size = new System.Drawing.Size(178, 19);
            this.chkOrganismGroups.TabIndex = 5;
            this.chkOrganismGroups.Text = "Organism &groups";
            this.chkOrganismGroups.UseVisualStyleBackColor = true;
            //
            //Frame2
            //
            this.Frame2.BackColor = System.Drawing.SystemColors.Control;
            this.Frame2.Controls.Add(this.lstLocalAntibioticList);
            this.Frame2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Frame2.Font = this.Font;
            this.Frame2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Frame2.Location = new System.Drawing.Point(0, 0);
            this.Frame2.Name = "Frame2";
            this.Frame2.Padding = new System.Windows.Forms.Padding(0);
            this.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Frame2.Size = new System.Drawing.Size(343, 319);
            this.Frame2.TabIndex = 2;
            this.Frame2.TabStop = false;
            this.Frame2.Text = "Antibiotic list";
            //
            //lstLocalAntibioticList
            //
            this.lstLocalAntibioticList.Anchor = ((System.Windows.Forms.AnchorStyles)(((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right))));
            this.lstLocalAntibioticList.BackColor = System.Drawing.SystemColors.Window;
            this.lstLocalAntibioticList.Cursor = System.Windows.Forms.Cursors.Default;
            this.lstLocalAntibioticList.Font = this.Font;
            this.lstLocalAntibioticList.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lstLocalAntibioticList.Location = new System.Drawing.Point(3, 38);
            this.lstLocalAntibioticList.Name = "lstLocalAntibioticList";
            this.lstLocalAntibioticList.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lstLocalAntibioticList.Size = new System.Drawing.Size(337, 277);
            this.lstLocalAntibioticList.TabIndex = 3;
            //
            //cmdCancel
            //
            this.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
            this.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdCancel.Font = this.Font;
            this.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdCancel.Location = new System.Drawing.Point(617, 376);
            this.cmdCancel.Name = "cmdCancel";
            this.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdCancel.Size = new System.Drawing.Size(97, 23);
            this.cmdCancel.TabIndex = 1;
            this.cmdCancel.Text = "&Cancel";
            this.cmdCancel.UseVisualStyleBackColor = true;
            //
            //cmdOK
            //
            this.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.cmdOK.BackColor = System.Drawing.SystemColors.Control;
            this.cmdOK.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdOK.Enabled = false;
            this.cmdOK.Font = this.Font;
            this.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdOK.Location = new System.Drawing.Point(506, 376);
            this.cmdOK.Name = "cmdOK";
            this.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdOK.Size = new System.Drawing.Size(105, 23);
            this.cmdOK.TabIndex = 0;
            this.cmdOK.Text = "&OK";
            this.cmdOK.UseVisualStyleBackColor = true;
            //
            //lblOrganismCode
            //
            this.lblOrganismCode.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left);
            this.lblOrganismCode.BackColor = System.Drawing.SystemColors.Control;
            this.lblOrganismCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblOrganismCode.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblOrganismCode.Font = this.Font;
            this.lblOrganismCode.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblOrganismCode.Location = new System.Drawing.Point(337, 31);
            this.lblOrganismCode.Name = "lblOrganismCode";
            this.lblOrganismCode.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblOrganismCode.Size = new System.Drawing.Size(33, 16);
            this.lblOrganismCode.TabIndex = 12;
            //
            //lblAntibioticCode
            //
            this.lblAntibioticCode.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.lblAntibioticCode.BackColor = System.Drawing.SystemColors.Control;
            this.lblAntibioticCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblAntibioticCode.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblAntibioticCode.Font = this.Font;
            this.lblAntibioticCode.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblAntibioticCode.Location = new System.Drawing.Point(620, 31);
            this.lblAntibioticCode.Name = "lblAntibioticCode";
            this.lblAntibioticCode.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblAntibioticCode.Size = new System.Drawing.Size(97, 16);
            this.lblAntibioticCode.TabIndex = 11;
            //
            //Label6
            //
            this.Label6.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.Label6.BackColor = System.Drawing.SystemColors.Control;
            this.Label6.Cursor = System.Windows.Forms.Cursors.Default;
            this.Label6.Font = this.Font;
            this.Label6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Label6.Location = new System.Drawing.Point(485, 32);
            this.Label6.Name = "Label6";
            this.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Label6.Size = new System.Drawing.Size(129, 16);
            this.Label6.TabIndex = 10;
            this.Label6.Text = "Antibiotic code";
            this.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //Label4
            //
            this.Label4.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left);
            this.Label4.BackColor = System.Drawing.SystemColors.Control;
            this.Label4.Cursor = System.Windows.Forms.Cursors.Default;
            this.Label4.Font = this.Font;
            this.Label4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Label4.Location = new System.Drawing.Point(202, 32);
            this.Label4.Name = "Label4";
            this.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Label4.Size = new System.Drawing.Size(129, 16);
            this.Label4.TabIndex = 9;
            this.Label4.Text = "Organism code";
            this.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight;
            //
            //Label5
            //
            this.Label5.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.Label5.BackColor = System.Drawing.SystemColors.Control;
            this.Label5.Cursor = System.Windows.Forms.Cursors.Default;
            this.Label5.Font = this.Font;
            this.Label5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Label5.Location = new System.Drawing.Point(12, 9);
            this.Label5.Name = "Label5";
            this.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Label5.Size = new System.Drawing.Size(705, 22);
            this.Label5.TabIndex = 8;
            this.Label5.Text = "Click on the organism and the antibiotic for the new breakpoint.";
            //
            //MainSplitContainer
            //
            this.MainSplitContainer.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.MainSplitContainer.Location = new System.Drawing.Point(12, 51);
            this.MainSplitContainer.Name = "MainSplitContainer";
            //
            //MainSplitContainer.Panel1
            //
            this.MainSplitContainer.Panel1.Controls.Add(this.Frame3);
            this.MainSplitContainer.Panel1MinSize = 330;
            //
            //MainSplitContainer.Panel2
            //
            this.MainSplitContainer.Panel2.Controls.Add(this.Frame2);
            this.MainSplitContainer.Panel2MinSize = 200;
            this.MainSplitContainer.Size = new System.Drawing.Size(705, 319);
            this.MainSplitContainer.SplitterDistance = 358;
            this.MainSplitContainer.TabIndex = 13;
            //
            //frmAbxBreakpointsSpeciesAdd
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(729, 408);
            this.Controls.Add(this.MainSplitContainer);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdOK);
            this.Controls.Add(this.lblOrganismCode);
            this.Controls.Add(this.lblAntibioticCode);
            this.Controls.Add(this.Label6);
            this.Controls.Add(this.Label4);
            this.Controls.Add(this.Label5);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = this.Font;
            this.Location = new System.Drawing.Point(99, 63);
            this.MinimumSize = new System.Drawing.Size(684, 435);
            this.Name = "frmAbxBreakpointsSpeciesAdd";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Add Species-Specific Breakpoint";
            this.Frame3.ResumeLayout(false);
            this.Frame2.ResumeLayout(false);
            this.MainSplitContainer.Panel1.ResumeLayout(false);
            this.MainSplitContainer.Panel2.ResumeLayout(false);
            (this.MainSplitContainer as System.ComponentModel.ISupportInitialize).EndInit();
            this.MainSplitContainer.ResumeLayout(false);
            this.Load += new System.EventHandler(this.frmAbxBreakpointsSpeciesAdd_Load);
            this.ResumeLayout(false);
        }
    }
}
