using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    internal partial class FileStructureDifferenceNotificationForm : TorroTec.FormTemplate
    {
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.Button Cancel_Button;
        public System.Windows.Forms.Button ContinueWithDataEntryButton;
        public System.Windows.Forms.Button ReviewTheDifferencesButton;
        public System.Windows.Forms.Label WhatDoYouWantToDoLabel;
        public System.Windows.Forms.GroupBox Frame2;
        public System.Windows.Forms.Label LabConfigFileNameLabel;
        public System.Windows.Forms.Label DataFileNameLabel;
        public System.Windows.Forms.Label DataFileLabel;
        public System.Windows.Forms.Label LaboratoryLabel;
        public System.Windows.Forms.Label FormExplanationLabel;
        public System.Windows.Forms.GroupBox Frame1;

        [System.Diagnostics.DebuggerNonUserCode()]
        public FileStructureDifferenceNotificationForm()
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
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(FileStructureDifferenceNotificationForm));
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.Frame2 = new System.Windows.Forms.GroupBox();
            this.Cancel_Button = new System.Windows.Forms.Button();
            this.Cancel_Button.Click += new System.EventHandler(this.Cancel_Button_Click);
            this.ContinueWithDataEntryButton = new System.Windows.Forms.Button();
            this.ContinueWithDataEntryButton.Click += new System.EventHandler(this.ContinueWithDataEntryButton_Click);
            this.ReviewTheDifferencesButton = new System.Windows.Forms.Button();
            this.ReviewTheDifferencesButton.Click += new System.EventHandler(this.ReviewTheDifferencesButton_Click);
            this.WhatDoYouWantToDoLabel = new System.Windows.Forms.Label();
            this.Frame1 = new System.Windows.Forms.GroupBox();
            this.LabConfigFileNameLabel = new System.Windows.Forms.Label();
            this.DataFileNameLabel = new System.Windows.Forms.Label();
            this.DataFileLabel = new System.Windows.Forms.Label();
            this.LaboratoryLabel = new System.Windows.Forms.Label();
            this.FormExplanationLabel = new System.Windows.Forms.Label();
            this.Frame2.SuspendLayout();
            this.Frame1.SuspendLayout();
            this.SuspendLayout();
            //
            //Frame2
            //
            this.Frame2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.Frame2.BackColor = System.Drawing.SystemColors.Control;
            this.Frame2.Controls.Add(this.Cancel_Button);
            this.Frame2.Controls.Add(this.ContinueWithDataEntryButton);
            this.Frame2.Controls.Add(this.ReviewTheDifferencesButton);
            this.Frame2.Controls.Add(this.WhatDoYouWantToDoLabel);
            this.Frame2.Font = this.Font;
            this.Frame2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Frame2.Location = new System.Drawing.Point(3, 104);
            this.Frame2.Name = "Frame2";
            this.Frame2.Padding = new System.Windows.Forms.Padding(0);
            this.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Frame2.Size = new System.Drawing.Size(398, 121);
            this.Frame2.TabIndex = 2;
            this.Frame2.TabStop = false;
            //
            //Cancel_Button
            //
            this.Cancel_Button.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.Cancel_Button.BackColor = System.Drawing.SystemColors.Control;
            this.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default;
            this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Cancel_Button.Font = this.Font;
            this.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Cancel_Button.Location = new System.Drawing.Point(178, 87);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Cancel_Button.Size = new System.Drawing.Size(213, 29);
            this.Cancel_Button.TabIndex = 6;
            this.Cancel_Button.Text = "Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            //
            //ContinueWithDataEntryButton
            //
            this.ContinueWithDataEntryButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ContinueWithDataEntryButton.BackColor = System.Drawing.SystemColors.Control;
            this.ContinueWithDataEntryButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.ContinueWithDataEntryButton.Font = this.Font;
            this.ContinueWithDataEntryButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ContinueWithDataEntryButton.Location = new System.Drawing.Point(178, 51);
            this.ContinueWithDataEntryButton.Name = "ContinueWithDataEntryButton";
            this.ContinueWithDataEntryButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ContinueWithDataEntryButton.Size = new System.Drawing.Size(213, 29);
            this.ContinueWithDataEntryButton.TabIndex = 5;
            this.ContinueWithDataEntryButton.Text = "Continue with data &entry";
            this.ContinueWithDataEntryButton.UseVisualStyleBackColor = true;
            //
            //ReviewTheDifferencesButton
            //
            this.ReviewTheDifferencesButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ReviewTheDifferencesButton.BackColor = System.Drawing.SystemColors.Control;
            this.ReviewTheDifferencesButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.ReviewTheDifferencesButton.Font = this.Font;
            this.ReviewTheDifferencesButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ReviewTheDifferencesButton.Location = new System.Drawing.Point(178, 15);
            this.ReviewTheDifferencesButton.Name = "ReviewTheDifferencesButton";
            this.ReviewTheDifferencesButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.ReviewTheDifferencesButton.Size = new System.Drawing.Size(213, 29);
            this.ReviewTheDifferencesButton.TabIndex = 4;
            this.ReviewTheDifferencesButton.Text = "Review the differences";
            this.ReviewTheDifferencesButton.UseVisualStyleBackColor = true;
            //
            //WhatDoYouWantToDoLabel
            //
            this.WhatDoYouWantToDoLabel.BackColor = System.Drawing.SystemColors.Control;
            this.WhatDoYouWantToDoLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.WhatDoYouWantToDoLabel.Font = this.Font;
            this.WhatDoYouWantToDoLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.WhatDoYouWantToDoLabel.Location = new System.Drawing.Point(13, 21);
            this.WhatDoYouWantToDoLabel.Name = "WhatDoYouWantToDoLabel";
            this.WhatDoYouWantToDoLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.WhatDoYouWantToDoLabel.Size = new System.Drawing.Size(158, 31);
            this.WhatDoYouWantToDoLabel.TabIndex = 3;
            this.WhatDoYouWantToDoLabel.Text = "What do you want to do?";
            //
            //Frame1
            //
            this.Frame1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.Frame1.BackColor = System.Drawing.SystemColors.Control;
            this.Frame1.Controls.Add(this.LabConfigFileNameLabel);
            this.Frame1.Controls.Add(this.DataFileNameLabel);
            this.Frame1.Controls.Add(this.DataFileLabel);
            this.Frame1.Controls.Add(this.LaboratoryLabel);
            this.Frame1.Controls.Add(this.FormExplanationLabel);
            this.Frame1.Font = this.Font;
            this.Frame1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Frame1.Location = new System.Drawing.Point(3, 4);
            this.Frame1.Name = "Frame1";
            this.Frame1.Padding = new System.Windows.Forms.Padding(0);
            this.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Frame1.Size = new System.Drawing.Size(398, 95);
            this.Frame1.TabIndex = 0;
            this.Frame1.TabStop = false;
            //
            //LabConfigFileNameLabel
            //
            this.LabConfigFileNameLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.LabConfigFileNameLabel.BackColor = System.Drawing.SystemColors.Control;
            this.LabConfigFileNameLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.LabConfigFileNameLabel.Font = this.Font;
            this.LabConfigFileNameLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.LabConfigFileNameLabel.Location = new System.Drawing.Point(110, 29);
            this.LabConfigFileNameLabel.Name = "LabConfigFileNameLabel";
            this.LabConfigFileNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.LabConfigFileNameLabel.Size = new System.Drawing.Size(281, 17);
            this.LabConfigFileNameLabel.TabIndex = 10;
            this.LabConfigFileNameLabel.Text = "Laboratory";
            //
            //DataFileNameLabel
            //
            this.DataFileNameLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.DataFileNameLabel.BackColor = System.Drawing.SystemColors.Control;
            this.DataFileNameLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.DataFileNameLabel.Font = this.Font;
            this.DataFileNameLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataFileNameLabel.Location = new System.Drawing.Point(109, 13);
            this.DataFileNameLabel.Name = "DataFileNameLabel";
            this.DataFileNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataFileNameLabel.Size = new System.Drawing.Size(282, 17);
            this.DataFileNameLabel.TabIndex = 9;
            this.DataFileNameLabel.Text = "Data file";
            //
            //DataFileLabel
            //
            this.DataFileLabel.BackColor = System.Drawing.SystemColors.Control;
            this.DataFileLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.DataFileLabel.Font = this.Font;
            this.DataFileLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DataFileLabel.Location = new System.Drawing.Point(9, 13);
            this.DataFileLabel.Name = "DataFileLabel";
            this.DataFileLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DataFileLabel.Size = new System.Drawing.Size(97, 17);
            this.DataFileLabel.TabIndex = 8;
            this.DataFileLabel.Text = "Data file";
            //
            //LaboratoryLabel
            //
            this.LaboratoryLabel.BackColor = System.Drawing.SystemColors.Control;
            this.LaboratoryLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.LaboratoryLabel.Font = this.Font;
            this.LaboratoryLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.LaboratoryLabel.Location = new System.Drawing.Point(9, 29);
            this.LaboratoryLabel.Name = "LaboratoryLabel";
            this.LaboratoryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.LaboratoryLabel.Size = new System.Drawing.Size(96, 17);
            this.LaboratoryLabel.TabIndex = 7;
            this.LaboratoryLabel.Text = "Laboratory";
            //
            //FormExplanationLabel
            //
            this.FormExplanationLabel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.FormExplanationLabel.BackColor = System.Drawing.SystemColors.Control;
            this.FormExplanationLabel.Cursor = System.Windows.Forms.Cursors.Default;
            this.FormExplanationLabel.Font = this.Font;
            this.FormExplanationLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.FormExplanationLabel.Location = new System.Drawing.Point(7, 64);
            this.FormExplanationLabel.Name = "FormExplanationLabel";
            this.FormExplanationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.FormExplanationLabel.Size = new System.Drawing.Size(381, 26);
            this.FormExplanationLabel.TabIndex = 1;
            this.FormExplanationLabel.Text = "The data file and the laboratory configuration have different data fields.";
            //
            //FileStructureDifferenceNotificationForm
            //
            this.AcceptButton = this.Cancel_Button;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new System.Drawing.Size(410, 235);
            this.Controls.Add(this.Frame2);
            this.Controls.Add(this.Frame1);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = this.Font;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Location = new System.Drawing.Point(166, 87);
            this.Name = "FileStructureDifferenceNotificationForm";
            this.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Data file structure";
            this.Frame2.ResumeLayout(false);
            this.Frame1.ResumeLayout(false);
            this.Load += new System.EventHandler(this.frmFileStructureWarning_Load);
            this.ResumeLayout(false);
        }

        protected override void ApplyTranslations()
        {
            this.Text = Resources.DataFileStructure;
            Cancel_Button.Text = Resources.Cancel1;
            ContinueWithDataEntryButton.Text = Resources.ContinueWithDataEntry1;
            ReviewTheDifferencesButton.Text = Resources.ReviewTheDifferences;
            WhatDoYouWantToDoLabel.Text = Resources.WhatDoYouWantToDo;
            LabConfigFileNameLabel.Text = Resources.Laboratory;
            DataFileNameLabel.Text = Resources.DataFile;
            DataFileLabel.Text = Resources.DataFile;
            LaboratoryLabel.Text = Resources.Laboratory;
            FormExplanationLabel.Text = Resources.TheDataFileAndTheLaboratoryConfigurationHaveDifferentDataFields;
        }
        public FormAction RetrieveFormOptions()
        {
            return this.RequestedUserAction;
        }
    }
}
