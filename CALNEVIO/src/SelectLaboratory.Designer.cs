namespace CALNEVIO
{
    internal partial class SelectLaboratory : TorroTec.FormTemplate
    {
        private System.ComponentModel.IContainer components = null;
        internal System.Windows.Forms.Button NewLaboratoryButton;
        internal System.Windows.Forms.Button OpenLaboratoryButton;
        internal System.Windows.Forms.Button ModifyLaboratoryButton;
        internal System.Windows.Forms.Button CopyLaboratoryButton;
        internal System.Windows.Forms.Button DeleteLaboratoryButton;
        internal System.Windows.Forms.Button UpdateLaboratoryToEucastButton;
        internal System.Windows.Forms.Button SelectLanguageButton;
        internal System.Windows.Forms.Button SelectFontsButton;
        internal System.Windows.Forms.Button Cancel_Button;
        internal System.Windows.Forms.GroupBox LaboratoriesContainer;
        internal System.Windows.Forms.ListBox ConfigFilesListBox;
        internal System.Windows.Forms.Button BrowseButton;
        internal System.Windows.Forms.Label ConfigurationFilePathLabel;
        internal System.Windows.Forms.Label CountryCodeLabel;
        internal System.Windows.Forms.Label LaboratoryCodeLabel;
        internal System.Windows.Forms.Label LaboratoryNameLabel;

        public SelectLaboratory()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec.TorroTec_Resources.Resources.SelectLaboratory;
            LaboratoriesContainer.Text = TorroTec.TorroTec_Resources.Resources.Laboratory;
            BrowseButton.Text = TorroTec.TorroTec_Resources.Resources.Browse;
            CountryCodeLabel.Text = TorroTec.TorroTec_Resources.Resources.CountryCode;
            LaboratoryCodeLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryCode;
            LaboratoryNameLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryName;
            NewLaboratoryButton.Text = TorroTec.TorroTec_Resources.Resources.NewLaboratory1;
            OpenLaboratoryButton.Text = TorroTec.TorroTec_Resources.Resources.OpenLaboratory1;
            ModifyLaboratoryButton.Text = TorroTec.TorroTec_Resources.Resources.ModifyLaboratory1;
            CopyLaboratoryButton.Text = TorroTec.TorroTec_Resources.Resources.CopyLaboratory;
            DeleteLaboratoryButton.Text = TorroTec.TorroTec_Resources.Resources.DeleteLaboratory1;
            UpdateLaboratoryToEucastButton.Text = TorroTec.TorroTec_Resources.Resources.UpdateLaboratoryToEucast;
            SelectLanguageButton.Text = TorroTec.TorroTec_Resources.Resources.SelectLanguage1;
            SelectFontsButton.Text = TorroTec.TorroTec_Resources.Resources.SelectFonts1;
            Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.NewLaboratoryButton = new System.Windows.Forms.Button();
            this.NewLaboratoryButton.Click += new System.EventHandler(this.NewLaboratoryButton_Click);
            this.OpenLaboratoryButton = new System.Windows.Forms.Button();
            this.OpenLaboratoryButton.Click += new System.EventHandler(this.OpenLaboratoryButton_Click);
            this.ModifyLaboratoryButton = new System.Windows.Forms.Button();
            this.ModifyLaboratoryButton.Click += new System.EventHandler(this.ModifyLaboratoryButton_Click);
            this.CopyLaboratoryButton = new System.Windows.Forms.Button();
            this.CopyLaboratoryButton.Click += new System.EventHandler(this.CopyLaboratoryButton_Click);
            this.DeleteLaboratoryButton = new System.Windows.Forms.Button();
            this.DeleteLaboratoryButton.Click += new System.EventHandler(this.DeleteLaboratoryButton_Click);
            this.UpdateLaboratoryToEucastButton = new System.Windows.Forms.Button();
            this.UpdateLaboratoryToEucastButton.Click += new System.EventHandler(this.UpdateLaboratoryToEucastButton_Click);
            this.SelectLanguageButton = new System.Windows.Forms.Button();
            this.SelectLanguageButton.Click += new System.EventHandler(this.SelectLanguageButton_Click);
            this.SelectFontsButton = new System.Windows.Forms.Button();
            this.SelectFontsButton.Click += new System.EventHandler(this.SelectFontsButton_Click);
            this.Cancel_Button = new System.Windows.Forms.Button();
            this.Cancel_Button.Click += new System.EventHandler(this.Cancel_Button_Click);
            this.LaboratoriesContainer = new System.Windows.Forms.GroupBox();
            this.ConfigFilesListBox = new System.Windows.Forms.ListBox();
            this.ConfigFilesListBox.DoubleClick += new System.EventHandler(this.ConfigFilesListBox_DoubleClick);
            this.ConfigFilesListBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ConfigFilesListBox_KeyPress);
            this.BrowseButton = new System.Windows.Forms.Button();
            this.BrowseButton.Click += new System.EventHandler(this.BrowseButton_Click);
            this.ConfigurationFilePathLabel = new System.Windows.Forms.Label();
            this.CountryCodeLabel = new System.Windows.Forms.Label();
            this.LaboratoryCodeLabel = new System.Windows.Forms.Label();
            this.LaboratoryNameLabel = new System.Windows.Forms.Label();
            this.LaboratoriesContainer.SuspendLayout();
            this.SuspendLayout();
            // 
            // NewLaboratoryButton
            // 
            this.NewLaboratoryButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.NewLaboratoryButton.Location = new System.Drawing.Point(583, 12);
            this.NewLaboratoryButton.Name = "NewLaboratoryButton";
            this.NewLaboratoryButton.Size = new System.Drawing.Size(201, 25);
            this.NewLaboratoryButton.TabIndex = 2;
            this.NewLaboratoryButton.Text = "&New laboratory";
            this.NewLaboratoryButton.UseVisualStyleBackColor = true;
            // 
            // OpenLaboratoryButton
            // 
            this.OpenLaboratoryButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.OpenLaboratoryButton.Location = new System.Drawing.Point(581, 88);
            this.OpenLaboratoryButton.Name = "OpenLaboratoryButton";
            this.OpenLaboratoryButton.Size = new System.Drawing.Size(201, 25);
            this.OpenLaboratoryButton.TabIndex = 3;
            this.OpenLaboratoryButton.Text = "&Open laboratory";
            this.OpenLaboratoryButton.UseVisualStyleBackColor = true;
            // 
            // ModifyLaboratoryButton
            // 
            this.ModifyLaboratoryButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.ModifyLaboratoryButton.Location = new System.Drawing.Point(581, 126);
            this.ModifyLaboratoryButton.Name = "ModifyLaboratoryButton";
            this.ModifyLaboratoryButton.Size = new System.Drawing.Size(201, 25);
            this.ModifyLaboratoryButton.TabIndex = 4;
            this.ModifyLaboratoryButton.Text = "&Modify laboratory";
            this.ModifyLaboratoryButton.UseVisualStyleBackColor = true;
            // 
            // CopyLaboratoryButton
            // 
            this.CopyLaboratoryButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.CopyLaboratoryButton.Location = new System.Drawing.Point(581, 164);
            this.CopyLaboratoryButton.Name = "CopyLaboratoryButton";
            this.CopyLaboratoryButton.Size = new System.Drawing.Size(201, 25);
            this.CopyLaboratoryButton.TabIndex = 5;
            this.CopyLaboratoryButton.Text = "Co&py laboratory";
            this.CopyLaboratoryButton.UseVisualStyleBackColor = true;
            // 
            // DeleteLaboratoryButton
            // 
            this.DeleteLaboratoryButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.DeleteLaboratoryButton.Location = new System.Drawing.Point(581, 202);
            this.DeleteLaboratoryButton.Name = "DeleteLaboratoryButton";
            this.DeleteLaboratoryButton.Size = new System.Drawing.Size(201, 25);
            this.DeleteLaboratoryButton.TabIndex = 6;
            this.DeleteLaboratoryButton.Text = "&Delete laboratory";
            this.DeleteLaboratoryButton.UseVisualStyleBackColor = true;
            // 
            // UpdateLaboratoryToEucastButton
            // 
            this.UpdateLaboratoryToEucastButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.UpdateLaboratoryToEucastButton.Location = new System.Drawing.Point(581, 240);
            this.UpdateLaboratoryToEucastButton.Name = "UpdateLaboratoryToEucastButton";
            this.UpdateLaboratoryToEucastButton.Size = new System.Drawing.Size(201, 25);
            this.UpdateLaboratoryToEucastButton.TabIndex = 7;
            this.UpdateLaboratoryToEucastButton.Text = "&Update laboratory to EUCAST";
            this.UpdateLaboratoryToEucastButton.UseVisualStyleBackColor = true;
            // 
            // SelectLanguageButton
            // 
            this.SelectLanguageButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.SelectLanguageButton.Location = new System.Drawing.Point(583, 411);
            this.SelectLanguageButton.Name = "SelectLanguageButton";
            this.SelectLanguageButton.Size = new System.Drawing.Size(201, 25);
            this.SelectLanguageButton.TabIndex = 8;
            this.SelectLanguageButton.Text = "Select &language";
            this.SelectLanguageButton.UseVisualStyleBackColor = true;
            // 
            // SelectFontsButton
            // 
            this.SelectFontsButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.SelectFontsButton.Location = new System.Drawing.Point(583, 444);
            this.SelectFontsButton.Name = "SelectFontsButton";
            this.SelectFontsButton.Size = new System.Drawing.Size(201, 25);
            this.SelectFontsButton.TabIndex = 9;
            this.SelectFontsButton.Text = "Select &fonts";
            this.SelectFontsButton.UseVisualStyleBackColor = true;
            // 
            // Cancel_Button
            // 
            this.Cancel_Button.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.Cancel_Button.Location = new System.Drawing.Point(583, 505);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.Size = new System.Drawing.Size(201, 25);
            this.Cancel_Button.TabIndex = 10;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            // 
            // LaboratoriesContainer
            // 
            this.LaboratoriesContainer.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.LaboratoriesContainer.Controls.Add(this.CountryCodeLabel);
            this.LaboratoriesContainer.Controls.Add(this.LaboratoryCodeLabel);
            this.LaboratoriesContainer.Controls.Add(this.LaboratoryNameLabel);
            this.LaboratoriesContainer.Controls.Add(this.ConfigFilesListBox);
            this.LaboratoriesContainer.Controls.Add(this.BrowseButton);
            this.LaboratoriesContainer.Controls.Add(this.ConfigurationFilePathLabel);
            this.LaboratoriesContainer.Location = new System.Drawing.Point(8, 5);
            this.LaboratoriesContainer.Name = "LaboratoriesContainer";
            this.LaboratoriesContainer.Size = new System.Drawing.Size(554, 526);
            this.LaboratoriesContainer.TabIndex = 0;
            this.LaboratoriesContainer.TabStop = false;
            this.LaboratoriesContainer.Text = "Laboratory";
            // 
            // CountryCodeLabel
            // 
            this.CountryCodeLabel.Location = new System.Drawing.Point(10, 14);
            this.CountryCodeLabel.Name = "CountryCodeLabel";
            this.CountryCodeLabel.Size = new System.Drawing.Size(74, 33);
            this.CountryCodeLabel.Text = "Country code";
            // 
            // LaboratoryCodeLabel
            // 
            this.LaboratoryCodeLabel.Location = new System.Drawing.Point(99, 14);
            this.LaboratoryCodeLabel.Name = "LaboratoryCodeLabel";
            this.LaboratoryCodeLabel.Size = new System.Drawing.Size(94, 33);
            this.LaboratoryCodeLabel.Text = "Laboratory code";
            // 
            // LaboratoryNameLabel
            // 
            this.LaboratoryNameLabel.Location = new System.Drawing.Point(210, 14);
            this.LaboratoryNameLabel.Name = "LaboratoryNameLabel";
            this.LaboratoryNameLabel.Size = new System.Drawing.Size(175, 33);
            this.LaboratoryNameLabel.Text = "Laboratory name";
            // 
            // ConfigFilesListBox
            // 
            this.ConfigFilesListBox.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.ConfigFilesListBox.Location = new System.Drawing.Point(6, 47);
            this.ConfigFilesListBox.Name = "ConfigFilesListBox";
            this.ConfigFilesListBox.Size = new System.Drawing.Size(530, 440);
            this.ConfigFilesListBox.TabIndex = 1;
            this.ConfigFilesListBox.UseTabStops = true;
            // 
            // BrowseButton
            // 
            this.BrowseButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left);
            this.BrowseButton.Location = new System.Drawing.Point(8, 492);
            this.BrowseButton.Name = "BrowseButton";
            this.BrowseButton.Size = new System.Drawing.Size(113, 25);
            this.BrowseButton.TabIndex = 11;
            this.BrowseButton.Text = "&Browse";
            this.BrowseButton.UseVisualStyleBackColor = true;
            // 
            // ConfigurationFilePathLabel
            // 
            this.ConfigurationFilePathLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.ConfigurationFilePathLabel.Location = new System.Drawing.Point(129, 497);
            this.ConfigurationFilePathLabel.Name = "ConfigurationFilePathLabel";
            this.ConfigurationFilePathLabel.Size = new System.Drawing.Size(400, 27);
            // 
            // SelectLaboratory
            // 
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new System.Drawing.Size(803, 539);
            this.Controls.Add(this.LaboratoriesContainer);
            this.Controls.Add(this.NewLaboratoryButton);
            this.Controls.Add(this.OpenLaboratoryButton);
            this.Controls.Add(this.ModifyLaboratoryButton);
            this.Controls.Add(this.CopyLaboratoryButton);
            this.Controls.Add(this.DeleteLaboratoryButton);
            this.Controls.Add(this.UpdateLaboratoryToEucastButton);
            this.Controls.Add(this.SelectLanguageButton);
            this.Controls.Add(this.SelectFontsButton);
            this.Controls.Add(this.Cancel_Button);
            this.MinimumSize = new System.Drawing.Size(819, 578);
            this.Name = "SelectLaboratory";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Laboratory";
            this.Load += new System.EventHandler(this.SelectLaboratory_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.SelectLaboratory_FormClosed);
            this.LaboratoriesContainer.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
