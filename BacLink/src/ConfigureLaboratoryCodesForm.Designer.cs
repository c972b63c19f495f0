namespace BacLink
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    partial class ConfigureLaboratoryCodesForm : global::TorroTec.FormTemplate
    {

        // Form overrides dispose to clean up the component list.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (components is object)
                {
                    components.Dispose();
                }
            }
            base.Dispose(Disposing);
        }

        private global::System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new global::System.ComponentModel.Container();
            ToolTip1 = new global::System.Windows.Forms.ToolTip(components);
            OkButton = new global::System.Windows.Forms.Button();
            OkButton.Click += new global::System.EventHandler(OkButton_Click);
            AbxResultsGroupBox = new global::System.Windows.Forms.GroupBox();
            AbxResults_NonSusceptibleTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_NS_Label = new global::System.Windows.Forms.Label();
            AbxResults_SusceptibleDDTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_SusceptibleDDTextBox.Enter += new global::System.EventHandler(EnteringSDD_Box);
            AbxResults_SDD_Label = new global::System.Windows.Forms.Label();
            AbxResults_BLact_IgnoredTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_BLact_IgnoredLabel = new global::System.Windows.Forms.Label();
            AbxResults_IgnoredResultTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_IgnoredLabel = new global::System.Windows.Forms.Label();
            AbxResults_DiskDiffusionPanel = new global::System.Windows.Forms.Panel();
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton = new global::System.Windows.Forms.RadioButton();
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton = new global::System.Windows.Forms.RadioButton();
            AbxResults_BLactUnknownTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_BLactUnknownTextBox.Enter += new global::System.EventHandler(TxtBetaLactamaseCode_0_Enter);
            AbxResults_UnknownTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_UnknownTextBox.Enter += new global::System.EventHandler(TxtInterpretationCode_3_Enter);
            AbxResults_BLact_NegativeTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_BLact_NegativeTextBox.Enter += new global::System.EventHandler(TxtBetaLactamaseCode_2_Enter);
            AbxResults_BLact_PositiveTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_BLact_PositiveTextBox.Enter += new global::System.EventHandler(TxtBetaLactamaseCode_1_Enter);
            AbxResults_SusceptibleTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_SusceptibleTextBox.Enter += new global::System.EventHandler(TxtInterpretationCode_2_Enter);
            AbxResults_IntermediateTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_IntermediateTextBox.Enter += new global::System.EventHandler(TxtInterpretationCode_1_Enter);
            AbxResults_ResistantTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_ResistantTextBox.Enter += new global::System.EventHandler(TxtInterpretationCode_0_Enter);
            AbxResults_BLact_PositiveLabel = new global::System.Windows.Forms.Label();
            AbxResults_BLact_UnknownLabel = new global::System.Windows.Forms.Label();
            AbxResults_BetaLactamaseLabel = new global::System.Windows.Forms.Label();
            AbxResults_UnknownLabel = new global::System.Windows.Forms.Label();
            AbxResults_DiskDiffusionLabel = new global::System.Windows.Forms.Label();
            AbxResults_BLact_NegativeLabel = new global::System.Windows.Forms.Label();
            AbxResults_SusceptibleLabel = new global::System.Windows.Forms.Label();
            AbxResults_IntermediateLabel = new global::System.Windows.Forms.Label();
            AbxResults_ResistantLabel = new global::System.Windows.Forms.Label();
            CodeDictionariesGroupBox = new global::System.Windows.Forms.GroupBox();
            CodeDictionaries_CodePageLabel = new global::System.Windows.Forms.Label();
            CodeDictionaries_CodePageComboBox = new global::System.Windows.Forms.ComboBox();
            CodeDictionaries_CodePageComboBox.SelectedValueChanged += new global::System.EventHandler(DictionaryCodePageChanged);
            CodeDictionaries_FileOriginComboBox = new global::System.Windows.Forms.ComboBox();
            CodeDictionaries_FileOriginComboBox.SelectedIndexChanged += new global::System.EventHandler(DictionaryFileOriginChanged);
            CodeDictionaries_FileOriginLabel = new global::System.Windows.Forms.Label();
            CodeDict_ViewAntibioticDictionaryButton = new global::System.Windows.Forms.Button();
            CodeDict_ViewAntibioticDictionaryButton.Click += new global::System.EventHandler(ViewAntibioticDictionaryButton_Click);
            CodeDict_ViewOrganismDictionaryButton = new global::System.Windows.Forms.Button();
            CodeDict_ViewOrganismDictionaryButton.Click += new global::System.EventHandler(ViewOrganismDictionaryButton_Click);
            CodeDict_ViewSpecimenDictionaryButton = new global::System.Windows.Forms.Button();
            CodeDict_ViewSpecimenDictionaryButton.Click += new global::System.EventHandler(ViewSpecimenDictionaryButton_Click);
            CodeDict_ViewLocationDictionaryButton = new global::System.Windows.Forms.Button();
            CodeDict_ViewLocationDictionaryButton.Click += new global::System.EventHandler(ViewLocationDictionaryButton_Click);
            CodeDict_BrowseForAntibioticDictionaryButton = new global::System.Windows.Forms.Button();
            CodeDict_BrowseForAntibioticDictionaryButton.Click += new global::System.EventHandler(CmdBrowse_3_Click);
            CodeDict_BrowseForOrganismDictionaryButton = new global::System.Windows.Forms.Button();
            CodeDict_BrowseForOrganismDictionaryButton.Click += new global::System.EventHandler(CmdBrowse_2_Click);
            CodeDict_BrowseForSpecimenTypeDictionaryButton = new global::System.Windows.Forms.Button();
            CodeDict_BrowseForSpecimenTypeDictionaryButton.Click += new global::System.EventHandler(CmdBrowse_1_Click);
            CodeDict_BrowseForLocationDictionaryButton = new global::System.Windows.Forms.Button();
            CodeDict_BrowseForLocationDictionaryButton.Click += new global::System.EventHandler(CmdBrowse_0_Click);
            CodeDict_LocationTextBox = new global::System.Windows.Forms.TextBox();
            CodeDict_LocationTextBox.Leave += new global::System.EventHandler(TxtCodeDictionary_0_Leave);
            CodeDict_LocationTextBox.Enter += new global::System.EventHandler(TxtCodeDictionary_0_Enter);
            CodeDict_SpecimenTypeTextBox = new global::System.Windows.Forms.TextBox();
            CodeDict_SpecimenTypeTextBox.Leave += new global::System.EventHandler(TxtCodeDictionary_1_Leave);
            CodeDict_SpecimenTypeTextBox.Enter += new global::System.EventHandler(TxtCodeDictionary_1_Enter);
            CodeDict_OrganismTextBox = new global::System.Windows.Forms.TextBox();
            CodeDict_OrganismTextBox.Leave += new global::System.EventHandler(TxtCodeDictionary_2_Leave);
            CodeDict_OrganismTextBox.Enter += new global::System.EventHandler(TxtCodeDictionary_2_Enter);
            CodeDict_AntibioticTextBox = new global::System.Windows.Forms.TextBox();
            CodeDict_AntibioticTextBox.Leave += new global::System.EventHandler(TxtCodeDictionary_3_Leave);
            CodeDict_AntibioticTextBox.Enter += new global::System.EventHandler(TxtCodeDictionary_3_Enter);
            CodeDict_SpecimenTypeLabel = new global::System.Windows.Forms.Label();
            CodeDict_LocationLabel = new global::System.Windows.Forms.Label();
            CodeDict_OrganismLabel = new global::System.Windows.Forms.Label();
            CodeDict_AntibioticLabel = new global::System.Windows.Forms.Label();
            SexGroupBox = new global::System.Windows.Forms.GroupBox();
            Sex_IgnoredTextBox = new global::System.Windows.Forms.TextBox();
            Sex_IgnoredLabel = new global::System.Windows.Forms.Label();
            Sex_OtherTextBox = new global::System.Windows.Forms.TextBox();
            Sex_OtherLabel = new global::System.Windows.Forms.Label();
            Sex_UnknownTextBox = new global::System.Windows.Forms.TextBox();
            Sex_UnknownTextBox.Enter += new global::System.EventHandler(TxtSexCode_2_Enter);
            Sex_MaleTextBox = new global::System.Windows.Forms.TextBox();
            Sex_MaleTextBox.Enter += new global::System.EventHandler(TxtSexCode_0_Enter);
            Sex_FemaleTextBox = new global::System.Windows.Forms.TextBox();
            Sex_FemaleTextBox.Enter += new global::System.EventHandler(TxtSexCode_1_Enter);
            Sex_UnknownLabel = new global::System.Windows.Forms.Label();
            Sex_MaleLabel = new global::System.Windows.Forms.Label();
            Sex_FemaleLabel = new global::System.Windows.Forms.Label();
            DatesGroupBox = new global::System.Windows.Forms.GroupBox();
            Dates_SpecimenDateComboBox = new global::System.Windows.Forms.ComboBox();
            Dates_SpecimenDateComboBox.Enter += new global::System.EventHandler(CmbDateFormat_0_Enter);
            Dates_SpecimenDateComboBox.Leave += new global::System.EventHandler(CmbDateFormat_0_Leave);
            Dates_DobComboBox = new global::System.Windows.Forms.ComboBox();
            Dates_DobComboBox.Enter += new global::System.EventHandler(CmbDateFormat_1_Enter);
            Dates_DobComboBox.Leave += new global::System.EventHandler(CmbDateFormat_1_Leave);
            Dates_SpecimenDateLabel = new global::System.Windows.Forms.Label();
            Dates_DobLabel = new global::System.Windows.Forms.Label();
            ModifyDataFieldsButton = new global::System.Windows.Forms.Button();
            ModifyDataFieldsButton.Click += new global::System.EventHandler(ModifyDataFieldsButton_Click);
            UnrecognizedCodesButton = new global::System.Windows.Forms.Button();
            UnrecognizedCodesButton.Click += new global::System.EventHandler(UnrecognizedCodesButton_Click);
            AbxResults_WildTypeTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_WT_Label = new global::System.Windows.Forms.Label();
            AbxResults_NonWildTypeTextBox = new global::System.Windows.Forms.TextBox();
            AbxResults_NWT_Label = new global::System.Windows.Forms.Label();
            AbxResultsGroupBox.SuspendLayout();
            AbxResults_DiskDiffusionPanel.SuspendLayout();
            CodeDictionariesGroupBox.SuspendLayout();
            SexGroupBox.SuspendLayout();
            DatesGroupBox.SuspendLayout();
            SuspendLayout();
            // 
            // OkButton
            // 
            OkButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right);
            OkButton.BackColor = global::System.Drawing.SystemColors.Control;
            OkButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            OkButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            OkButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            OkButton.Location = new global::System.Drawing.Point(712, 694);
            OkButton.Name = "OkButton";
            OkButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            OkButton.Size = new global::System.Drawing.Size(122, 23);
            OkButton.TabIndex = 6;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            // 
            // AbxResultsGroupBox
            // 
            AbxResultsGroupBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResultsGroupBox.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResultsGroupBox.Controls.Add(AbxResults_NonWildTypeTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_NWT_Label);
            AbxResultsGroupBox.Controls.Add(AbxResults_WildTypeTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_WT_Label);
            AbxResultsGroupBox.Controls.Add(AbxResults_NonSusceptibleTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_NS_Label);
            AbxResultsGroupBox.Controls.Add(AbxResults_SusceptibleDDTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_SDD_Label);
            AbxResultsGroupBox.Controls.Add(AbxResults_BLact_IgnoredTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_BLact_IgnoredLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_IgnoredResultTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_IgnoredLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_DiskDiffusionPanel);
            AbxResultsGroupBox.Controls.Add(AbxResults_BLactUnknownTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_UnknownTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_BLact_NegativeTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_BLact_PositiveTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_SusceptibleTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_IntermediateTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_ResistantTextBox);
            AbxResultsGroupBox.Controls.Add(AbxResults_BLact_PositiveLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_BLact_UnknownLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_BetaLactamaseLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_UnknownLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_DiskDiffusionLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_BLact_NegativeLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_SusceptibleLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_IntermediateLabel);
            AbxResultsGroupBox.Controls.Add(AbxResults_ResistantLabel);
            AbxResultsGroupBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResultsGroupBox.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResultsGroupBox.Location = new global::System.Drawing.Point(12, 12);
            AbxResultsGroupBox.Name = "AbxResultsGroupBox";
            AbxResultsGroupBox.Padding = new global::System.Windows.Forms.Padding(0);
            AbxResultsGroupBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResultsGroupBox.Size = new global::System.Drawing.Size(822, 314);
            AbxResultsGroupBox.TabIndex = 0;
            AbxResultsGroupBox.TabStop = false;
            AbxResultsGroupBox.Text = "Antibiotic results";
            // 
            // AbxResults_NonSusceptibleTextBox
            // 
            AbxResults_NonSusceptibleTextBox.AcceptsReturn = true;
            AbxResults_NonSusceptibleTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_NonSusceptibleTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_NonSusceptibleTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_NonSusceptibleTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_NonSusceptibleTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_NonSusceptibleTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_NonSusceptibleTextBox.Location = new global::System.Drawing.Point(181, 120);
            AbxResults_NonSusceptibleTextBox.MaxLength = 0;
            AbxResults_NonSusceptibleTextBox.Name = "AbxResults_NonSusceptibleTextBox";
            AbxResults_NonSusceptibleTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_NonSusceptibleTextBox.Size = new global::System.Drawing.Size(261, 20);
            AbxResults_NonSusceptibleTextBox.TabIndex = 10;
            // 
            // AbxResults_NS_Label
            // 
            AbxResults_NS_Label.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_NS_Label.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_NS_Label.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_NS_Label.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_NS_Label.Location = new global::System.Drawing.Point(3, 122);
            AbxResults_NS_Label.Name = "AbxResults_NS_Label";
            AbxResults_NS_Label.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_NS_Label.Size = new global::System.Drawing.Size(172, 20);
            AbxResults_NS_Label.TabIndex = 24;
            AbxResults_NS_Label.Text = "Non-susceptible";
            // 
            // AbxResults_SusceptibleDDTextBox
            // 
            AbxResults_SusceptibleDDTextBox.AcceptsReturn = true;
            AbxResults_SusceptibleDDTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_SusceptibleDDTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_SusceptibleDDTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_SusceptibleDDTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_SusceptibleDDTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_SusceptibleDDTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_SusceptibleDDTextBox.Location = new global::System.Drawing.Point(181, 94);
            AbxResults_SusceptibleDDTextBox.MaxLength = 0;
            AbxResults_SusceptibleDDTextBox.Name = "AbxResults_SusceptibleDDTextBox";
            AbxResults_SusceptibleDDTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_SusceptibleDDTextBox.Size = new global::System.Drawing.Size(261, 20);
            AbxResults_SusceptibleDDTextBox.TabIndex = 8;
            // 
            // AbxResults_SDD_Label
            // 
            AbxResults_SDD_Label.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_SDD_Label.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_SDD_Label.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_SDD_Label.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_SDD_Label.Location = new global::System.Drawing.Point(3, 96);
            AbxResults_SDD_Label.Name = "AbxResults_SDD_Label";
            AbxResults_SDD_Label.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_SDD_Label.Size = new global::System.Drawing.Size(172, 20);
            AbxResults_SDD_Label.TabIndex = 22;
            AbxResults_SDD_Label.Text = "Susceptible, dose dependent";
            // 
            // AbxResults_BLact_IgnoredTextBox
            // 
            AbxResults_BLact_IgnoredTextBox.AcceptsReturn = true;
            AbxResults_BLact_IgnoredTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_BLact_IgnoredTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_BLact_IgnoredTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_BLact_IgnoredTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_BLact_IgnoredTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_BLact_IgnoredTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_BLact_IgnoredTextBox.Location = new global::System.Drawing.Point(628, 114);
            AbxResults_BLact_IgnoredTextBox.MaxLength = 0;
            AbxResults_BLact_IgnoredTextBox.Name = "AbxResults_BLact_IgnoredTextBox";
            AbxResults_BLact_IgnoredTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_BLact_IgnoredTextBox.Size = new global::System.Drawing.Size(191, 20);
            AbxResults_BLact_IgnoredTextBox.TabIndex = 19;
            // 
            // AbxResults_BLact_IgnoredLabel
            // 
            AbxResults_BLact_IgnoredLabel.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_BLact_IgnoredLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_BLact_IgnoredLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_BLact_IgnoredLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_BLact_IgnoredLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_BLact_IgnoredLabel.Location = new global::System.Drawing.Point(514, 116);
            AbxResults_BLact_IgnoredLabel.Name = "AbxResults_BLact_IgnoredLabel";
            AbxResults_BLact_IgnoredLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_BLact_IgnoredLabel.Size = new global::System.Drawing.Size(107, 18);
            AbxResults_BLact_IgnoredLabel.TabIndex = 20;
            AbxResults_BLact_IgnoredLabel.Text = "Ignored";
            // 
            // AbxResults_IgnoredResultTextBox
            // 
            AbxResults_IgnoredResultTextBox.AcceptsReturn = true;
            AbxResults_IgnoredResultTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_IgnoredResultTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_IgnoredResultTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_IgnoredResultTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_IgnoredResultTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_IgnoredResultTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_IgnoredResultTextBox.Location = new global::System.Drawing.Point(181, 224);
            AbxResults_IgnoredResultTextBox.MaxLength = 0;
            AbxResults_IgnoredResultTextBox.Name = "AbxResults_IgnoredResultTextBox";
            AbxResults_IgnoredResultTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_IgnoredResultTextBox.Size = new global::System.Drawing.Size(261, 20);
            AbxResults_IgnoredResultTextBox.TabIndex = 14;
            // 
            // AbxResults_IgnoredLabel
            // 
            AbxResults_IgnoredLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_IgnoredLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_IgnoredLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_IgnoredLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_IgnoredLabel.Location = new global::System.Drawing.Point(3, 226);
            AbxResults_IgnoredLabel.Name = "AbxResults_IgnoredLabel";
            AbxResults_IgnoredLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_IgnoredLabel.Size = new global::System.Drawing.Size(172, 20);
            AbxResults_IgnoredLabel.TabIndex = 18;
            AbxResults_IgnoredLabel.Text = "Ignored";
            // 
            // AbxResults_DiskDiffusionPanel
            // 
            AbxResults_DiskDiffusionPanel.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_DiskDiffusionPanel.Controls.Add(AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton);
            AbxResults_DiskDiffusionPanel.Controls.Add(AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton);
            AbxResults_DiskDiffusionPanel.Location = new global::System.Drawing.Point(181, 250);
            AbxResults_DiskDiffusionPanel.Name = "AbxResults_DiskDiffusionPanel";
            AbxResults_DiskDiffusionPanel.Size = new global::System.Drawing.Size(638, 59);
            AbxResults_DiskDiffusionPanel.TabIndex = 15;
            // 
            // AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton
            // 
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.Location = new global::System.Drawing.Point(3, 30);
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.Name = "AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton";
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.Size = new global::System.Drawing.Size(632, 24);
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.TabIndex = 18;
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.TabStop = true;
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.Text = "\"0\" = 6 mm";
            AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton.UseVisualStyleBackColor = true;
            // 
            // AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton
            // 
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Location = new global::System.Drawing.Point(3, 3);
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Name = "AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton";
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Size = new global::System.Drawing.Size(632, 21);
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.TabIndex = 17;
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.TabStop = true;
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.Text = "\"0\" = Not tested";
            AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton.UseVisualStyleBackColor = true;
            // 
            // AbxResults_BLactUnknownTextBox
            // 
            AbxResults_BLactUnknownTextBox.AcceptsReturn = true;
            AbxResults_BLactUnknownTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_BLactUnknownTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_BLactUnknownTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_BLactUnknownTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_BLactUnknownTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_BLactUnknownTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_BLactUnknownTextBox.Location = new global::System.Drawing.Point(628, 88);
            AbxResults_BLactUnknownTextBox.MaxLength = 0;
            AbxResults_BLactUnknownTextBox.Name = "AbxResults_BLactUnknownTextBox";
            AbxResults_BLactUnknownTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_BLactUnknownTextBox.Size = new global::System.Drawing.Size(191, 20);
            AbxResults_BLactUnknownTextBox.TabIndex = 18;
            // 
            // AbxResults_UnknownTextBox
            // 
            AbxResults_UnknownTextBox.AcceptsReturn = true;
            AbxResults_UnknownTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_UnknownTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_UnknownTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_UnknownTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_UnknownTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_UnknownTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_UnknownTextBox.Location = new global::System.Drawing.Point(181, 198);
            AbxResults_UnknownTextBox.MaxLength = 0;
            AbxResults_UnknownTextBox.Name = "AbxResults_UnknownTextBox";
            AbxResults_UnknownTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_UnknownTextBox.Size = new global::System.Drawing.Size(261, 20);
            AbxResults_UnknownTextBox.TabIndex = 13;
            // 
            // AbxResults_BLact_NegativeTextBox
            // 
            AbxResults_BLact_NegativeTextBox.AcceptsReturn = true;
            AbxResults_BLact_NegativeTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_BLact_NegativeTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_BLact_NegativeTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_BLact_NegativeTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_BLact_NegativeTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_BLact_NegativeTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_BLact_NegativeTextBox.Location = new global::System.Drawing.Point(628, 62);
            AbxResults_BLact_NegativeTextBox.MaxLength = 0;
            AbxResults_BLact_NegativeTextBox.Name = "AbxResults_BLact_NegativeTextBox";
            AbxResults_BLact_NegativeTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_BLact_NegativeTextBox.Size = new global::System.Drawing.Size(191, 20);
            AbxResults_BLact_NegativeTextBox.TabIndex = 17;
            // 
            // AbxResults_BLact_PositiveTextBox
            // 
            AbxResults_BLact_PositiveTextBox.AcceptsReturn = true;
            AbxResults_BLact_PositiveTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_BLact_PositiveTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_BLact_PositiveTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_BLact_PositiveTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_BLact_PositiveTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_BLact_PositiveTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_BLact_PositiveTextBox.Location = new global::System.Drawing.Point(628, 36);
            AbxResults_BLact_PositiveTextBox.MaxLength = 0;
            AbxResults_BLact_PositiveTextBox.Name = "AbxResults_BLact_PositiveTextBox";
            AbxResults_BLact_PositiveTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_BLact_PositiveTextBox.Size = new global::System.Drawing.Size(191, 20);
            AbxResults_BLact_PositiveTextBox.TabIndex = 16;
            // 
            // AbxResults_SusceptibleTextBox
            // 
            AbxResults_SusceptibleTextBox.AcceptsReturn = true;
            AbxResults_SusceptibleTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_SusceptibleTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_SusceptibleTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_SusceptibleTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_SusceptibleTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_SusceptibleTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_SusceptibleTextBox.Location = new global::System.Drawing.Point(181, 68);
            AbxResults_SusceptibleTextBox.MaxLength = 0;
            AbxResults_SusceptibleTextBox.Name = "AbxResults_SusceptibleTextBox";
            AbxResults_SusceptibleTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_SusceptibleTextBox.Size = new global::System.Drawing.Size(261, 20);
            AbxResults_SusceptibleTextBox.TabIndex = 6;
            // 
            // AbxResults_IntermediateTextBox
            // 
            AbxResults_IntermediateTextBox.AcceptsReturn = true;
            AbxResults_IntermediateTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_IntermediateTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_IntermediateTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_IntermediateTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_IntermediateTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_IntermediateTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_IntermediateTextBox.Location = new global::System.Drawing.Point(181, 42);
            AbxResults_IntermediateTextBox.MaxLength = 0;
            AbxResults_IntermediateTextBox.Name = "AbxResults_IntermediateTextBox";
            AbxResults_IntermediateTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_IntermediateTextBox.Size = new global::System.Drawing.Size(261, 20);
            AbxResults_IntermediateTextBox.TabIndex = 4;
            // 
            // AbxResults_ResistantTextBox
            // 
            AbxResults_ResistantTextBox.AcceptsReturn = true;
            AbxResults_ResistantTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_ResistantTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_ResistantTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_ResistantTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_ResistantTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_ResistantTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_ResistantTextBox.Location = new global::System.Drawing.Point(181, 16);
            AbxResults_ResistantTextBox.MaxLength = 0;
            AbxResults_ResistantTextBox.Name = "AbxResults_ResistantTextBox";
            AbxResults_ResistantTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_ResistantTextBox.Size = new global::System.Drawing.Size(261, 20);
            AbxResults_ResistantTextBox.TabIndex = 2;
            // 
            // AbxResults_BLact_PositiveLabel
            // 
            AbxResults_BLact_PositiveLabel.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_BLact_PositiveLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_BLact_PositiveLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_BLact_PositiveLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_BLact_PositiveLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_BLact_PositiveLabel.Location = new global::System.Drawing.Point(514, 38);
            AbxResults_BLact_PositiveLabel.Name = "AbxResults_BLact_PositiveLabel";
            AbxResults_BLact_PositiveLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_BLact_PositiveLabel.Size = new global::System.Drawing.Size(107, 25);
            AbxResults_BLact_PositiveLabel.TabIndex = 10;
            AbxResults_BLact_PositiveLabel.Text = "Positive";
            // 
            // AbxResults_BLact_UnknownLabel
            // 
            AbxResults_BLact_UnknownLabel.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_BLact_UnknownLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_BLact_UnknownLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_BLact_UnknownLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_BLact_UnknownLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_BLact_UnknownLabel.Location = new global::System.Drawing.Point(514, 90);
            AbxResults_BLact_UnknownLabel.Name = "AbxResults_BLact_UnknownLabel";
            AbxResults_BLact_UnknownLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_BLact_UnknownLabel.Size = new global::System.Drawing.Size(107, 18);
            AbxResults_BLact_UnknownLabel.TabIndex = 14;
            AbxResults_BLact_UnknownLabel.Text = "Unknown";
            // 
            // AbxResults_BetaLactamaseLabel
            // 
            AbxResults_BetaLactamaseLabel.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_BetaLactamaseLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_BetaLactamaseLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_BetaLactamaseLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_BetaLactamaseLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_BetaLactamaseLabel.Location = new global::System.Drawing.Point(485, 18);
            AbxResults_BetaLactamaseLabel.Name = "AbxResults_BetaLactamaseLabel";
            AbxResults_BetaLactamaseLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_BetaLactamaseLabel.Size = new global::System.Drawing.Size(134, 20);
            AbxResults_BetaLactamaseLabel.TabIndex = 9;
            AbxResults_BetaLactamaseLabel.Text = "Beta-lactamase";
            // 
            // AbxResults_UnknownLabel
            // 
            AbxResults_UnknownLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_UnknownLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_UnknownLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_UnknownLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_UnknownLabel.Location = new global::System.Drawing.Point(3, 200);
            AbxResults_UnknownLabel.Name = "AbxResults_UnknownLabel";
            AbxResults_UnknownLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_UnknownLabel.Size = new global::System.Drawing.Size(172, 20);
            AbxResults_UnknownLabel.TabIndex = 7;
            AbxResults_UnknownLabel.Text = "Unknown";
            // 
            // AbxResults_DiskDiffusionLabel
            // 
            AbxResults_DiskDiffusionLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_DiskDiffusionLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_DiskDiffusionLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_DiskDiffusionLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_DiskDiffusionLabel.Location = new global::System.Drawing.Point(11, 250);
            AbxResults_DiskDiffusionLabel.Name = "AbxResults_DiskDiffusionLabel";
            AbxResults_DiskDiffusionLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_DiskDiffusionLabel.Size = new global::System.Drawing.Size(150, 30);
            AbxResults_DiskDiffusionLabel.TabIndex = 16;
            AbxResults_DiskDiffusionLabel.Text = "Disk diffusion";
            // 
            // AbxResults_BLact_NegativeLabel
            // 
            AbxResults_BLact_NegativeLabel.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_BLact_NegativeLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_BLact_NegativeLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_BLact_NegativeLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_BLact_NegativeLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_BLact_NegativeLabel.Location = new global::System.Drawing.Point(514, 64);
            AbxResults_BLact_NegativeLabel.Name = "AbxResults_BLact_NegativeLabel";
            AbxResults_BLact_NegativeLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_BLact_NegativeLabel.Size = new global::System.Drawing.Size(107, 23);
            AbxResults_BLact_NegativeLabel.TabIndex = 12;
            AbxResults_BLact_NegativeLabel.Text = "Negative";
            // 
            // AbxResults_SusceptibleLabel
            // 
            AbxResults_SusceptibleLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_SusceptibleLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_SusceptibleLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_SusceptibleLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_SusceptibleLabel.Location = new global::System.Drawing.Point(3, 70);
            AbxResults_SusceptibleLabel.Name = "AbxResults_SusceptibleLabel";
            AbxResults_SusceptibleLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_SusceptibleLabel.Size = new global::System.Drawing.Size(172, 20);
            AbxResults_SusceptibleLabel.TabIndex = 5;
            AbxResults_SusceptibleLabel.Text = "Susceptible";
            // 
            // AbxResults_IntermediateLabel
            // 
            AbxResults_IntermediateLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_IntermediateLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_IntermediateLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_IntermediateLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_IntermediateLabel.Location = new global::System.Drawing.Point(3, 44);
            AbxResults_IntermediateLabel.Name = "AbxResults_IntermediateLabel";
            AbxResults_IntermediateLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_IntermediateLabel.Size = new global::System.Drawing.Size(173, 20);
            AbxResults_IntermediateLabel.TabIndex = 3;
            AbxResults_IntermediateLabel.Text = "Intermediate";
            // 
            // AbxResults_ResistantLabel
            // 
            AbxResults_ResistantLabel.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_ResistantLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_ResistantLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_ResistantLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_ResistantLabel.Location = new global::System.Drawing.Point(3, 19);
            AbxResults_ResistantLabel.Name = "AbxResults_ResistantLabel";
            AbxResults_ResistantLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_ResistantLabel.Size = new global::System.Drawing.Size(172, 20);
            AbxResults_ResistantLabel.TabIndex = 1;
            AbxResults_ResistantLabel.Text = "Resistant";
            // 
            // CodeDictionariesGroupBox
            // 
            CodeDictionariesGroupBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDictionariesGroupBox.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDictionariesGroupBox.Controls.Add(CodeDictionaries_CodePageLabel);
            CodeDictionariesGroupBox.Controls.Add(CodeDictionaries_CodePageComboBox);
            CodeDictionariesGroupBox.Controls.Add(CodeDictionaries_FileOriginComboBox);
            CodeDictionariesGroupBox.Controls.Add(CodeDictionaries_FileOriginLabel);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_ViewAntibioticDictionaryButton);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_ViewOrganismDictionaryButton);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_ViewSpecimenDictionaryButton);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_ViewLocationDictionaryButton);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_BrowseForAntibioticDictionaryButton);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_BrowseForOrganismDictionaryButton);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_BrowseForSpecimenTypeDictionaryButton);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_BrowseForLocationDictionaryButton);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_LocationTextBox);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_SpecimenTypeTextBox);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_OrganismTextBox);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_AntibioticTextBox);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_SpecimenTypeLabel);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_LocationLabel);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_OrganismLabel);
            CodeDictionariesGroupBox.Controls.Add(CodeDict_AntibioticLabel);
            CodeDictionariesGroupBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDictionariesGroupBox.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDictionariesGroupBox.Location = new global::System.Drawing.Point(12, 491);
            CodeDictionariesGroupBox.Name = "CodeDictionariesGroupBox";
            CodeDictionariesGroupBox.Padding = new global::System.Windows.Forms.Padding(0);
            CodeDictionariesGroupBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDictionariesGroupBox.Size = new global::System.Drawing.Size(821, 194);
            CodeDictionariesGroupBox.TabIndex = 3;
            CodeDictionariesGroupBox.TabStop = false;
            CodeDictionariesGroupBox.Text = "Code dictionaries";
            // 
            // CodeDictionaries_CodePageLabel
            // 
            CodeDictionaries_CodePageLabel.Location = new global::System.Drawing.Point(3, 47);
            CodeDictionaries_CodePageLabel.Name = "CodeDictionaries_CodePageLabel";
            CodeDictionaries_CodePageLabel.Size = new global::System.Drawing.Size(157, 14);
            CodeDictionaries_CodePageLabel.TabIndex = 51;
            CodeDictionaries_CodePageLabel.Text = "Character set";
            // 
            // CodeDictionaries_CodePageComboBox
            // 
            CodeDictionaries_CodePageComboBox.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            CodeDictionaries_CodePageComboBox.FormattingEnabled = true;
            CodeDictionaries_CodePageComboBox.Location = new global::System.Drawing.Point(166, 44);
            CodeDictionaries_CodePageComboBox.Name = "CodeDictionaries_CodePageComboBox";
            CodeDictionaries_CodePageComboBox.Size = new global::System.Drawing.Size(282, 22);
            CodeDictionaries_CodePageComboBox.TabIndex = 1;
            // 
            // CodeDictionaries_FileOriginComboBox
            // 
            CodeDictionaries_FileOriginComboBox.DropDownStyle = global::System.Windows.Forms.ComboBoxStyle.DropDownList;
            CodeDictionaries_FileOriginComboBox.FormattingEnabled = true;
            CodeDictionaries_FileOriginComboBox.Location = new global::System.Drawing.Point(166, 16);
            CodeDictionaries_FileOriginComboBox.Name = "CodeDictionaries_FileOriginComboBox";
            CodeDictionaries_FileOriginComboBox.Size = new global::System.Drawing.Size(282, 22);
            CodeDictionaries_FileOriginComboBox.TabIndex = 0;
            // 
            // CodeDictionaries_FileOriginLabel
            // 
            CodeDictionaries_FileOriginLabel.Location = new global::System.Drawing.Point(3, 19);
            CodeDictionaries_FileOriginLabel.Name = "CodeDictionaries_FileOriginLabel";
            CodeDictionaries_FileOriginLabel.Size = new global::System.Drawing.Size(157, 13);
            CodeDictionaries_FileOriginLabel.TabIndex = 48;
            CodeDictionaries_FileOriginLabel.Text = "File origin";
            // 
            // CodeDict_ViewAntibioticDictionaryButton
            // 
            CodeDict_ViewAntibioticDictionaryButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_ViewAntibioticDictionaryButton.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_ViewAntibioticDictionaryButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_ViewAntibioticDictionaryButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_ViewAntibioticDictionaryButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_ViewAntibioticDictionaryButton.Location = new global::System.Drawing.Point(654, 157);
            CodeDict_ViewAntibioticDictionaryButton.Name = "CodeDict_ViewAntibioticDictionaryButton";
            CodeDict_ViewAntibioticDictionaryButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_ViewAntibioticDictionaryButton.Size = new global::System.Drawing.Size(164, 23);
            CodeDict_ViewAntibioticDictionaryButton.TabIndex = 13;
            CodeDict_ViewAntibioticDictionaryButton.Text = "&View dictionary";
            CodeDict_ViewAntibioticDictionaryButton.UseVisualStyleBackColor = true;
            // 
            // CodeDict_ViewOrganismDictionaryButton
            // 
            CodeDict_ViewOrganismDictionaryButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_ViewOrganismDictionaryButton.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_ViewOrganismDictionaryButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_ViewOrganismDictionaryButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_ViewOrganismDictionaryButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_ViewOrganismDictionaryButton.Location = new global::System.Drawing.Point(654, 128);
            CodeDict_ViewOrganismDictionaryButton.Name = "CodeDict_ViewOrganismDictionaryButton";
            CodeDict_ViewOrganismDictionaryButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_ViewOrganismDictionaryButton.Size = new global::System.Drawing.Size(164, 23);
            CodeDict_ViewOrganismDictionaryButton.TabIndex = 10;
            CodeDict_ViewOrganismDictionaryButton.Text = "&View dictionary";
            CodeDict_ViewOrganismDictionaryButton.UseVisualStyleBackColor = true;
            // 
            // CodeDict_ViewSpecimenDictionaryButton
            // 
            CodeDict_ViewSpecimenDictionaryButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_ViewSpecimenDictionaryButton.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_ViewSpecimenDictionaryButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_ViewSpecimenDictionaryButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_ViewSpecimenDictionaryButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_ViewSpecimenDictionaryButton.Location = new global::System.Drawing.Point(654, 99);
            CodeDict_ViewSpecimenDictionaryButton.Name = "CodeDict_ViewSpecimenDictionaryButton";
            CodeDict_ViewSpecimenDictionaryButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_ViewSpecimenDictionaryButton.Size = new global::System.Drawing.Size(164, 23);
            CodeDict_ViewSpecimenDictionaryButton.TabIndex = 7;
            CodeDict_ViewSpecimenDictionaryButton.Text = "&View dictionary";
            CodeDict_ViewSpecimenDictionaryButton.UseVisualStyleBackColor = true;
            // 
            // CodeDict_ViewLocationDictionaryButton
            // 
            CodeDict_ViewLocationDictionaryButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_ViewLocationDictionaryButton.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_ViewLocationDictionaryButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_ViewLocationDictionaryButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_ViewLocationDictionaryButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_ViewLocationDictionaryButton.Location = new global::System.Drawing.Point(654, 70);
            CodeDict_ViewLocationDictionaryButton.Name = "CodeDict_ViewLocationDictionaryButton";
            CodeDict_ViewLocationDictionaryButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_ViewLocationDictionaryButton.Size = new global::System.Drawing.Size(164, 23);
            CodeDict_ViewLocationDictionaryButton.TabIndex = 4;
            CodeDict_ViewLocationDictionaryButton.Text = "&View dictionary";
            CodeDict_ViewLocationDictionaryButton.UseVisualStyleBackColor = true;
            // 
            // CodeDict_BrowseForAntibioticDictionaryButton
            // 
            CodeDict_BrowseForAntibioticDictionaryButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_BrowseForAntibioticDictionaryButton.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_BrowseForAntibioticDictionaryButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_BrowseForAntibioticDictionaryButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_BrowseForAntibioticDictionaryButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_BrowseForAntibioticDictionaryButton.Location = new global::System.Drawing.Point(516, 157);
            CodeDict_BrowseForAntibioticDictionaryButton.Name = "CodeDict_BrowseForAntibioticDictionaryButton";
            CodeDict_BrowseForAntibioticDictionaryButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_BrowseForAntibioticDictionaryButton.Size = new global::System.Drawing.Size(132, 23);
            CodeDict_BrowseForAntibioticDictionaryButton.TabIndex = 12;
            CodeDict_BrowseForAntibioticDictionaryButton.Text = "&Browse";
            CodeDict_BrowseForAntibioticDictionaryButton.UseVisualStyleBackColor = true;
            // 
            // CodeDict_BrowseForOrganismDictionaryButton
            // 
            CodeDict_BrowseForOrganismDictionaryButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_BrowseForOrganismDictionaryButton.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_BrowseForOrganismDictionaryButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_BrowseForOrganismDictionaryButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_BrowseForOrganismDictionaryButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_BrowseForOrganismDictionaryButton.Location = new global::System.Drawing.Point(516, 128);
            CodeDict_BrowseForOrganismDictionaryButton.Name = "CodeDict_BrowseForOrganismDictionaryButton";
            CodeDict_BrowseForOrganismDictionaryButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_BrowseForOrganismDictionaryButton.Size = new global::System.Drawing.Size(132, 23);
            CodeDict_BrowseForOrganismDictionaryButton.TabIndex = 9;
            CodeDict_BrowseForOrganismDictionaryButton.Text = "&Browse";
            CodeDict_BrowseForOrganismDictionaryButton.UseVisualStyleBackColor = true;
            // 
            // CodeDict_BrowseForSpecimenTypeDictionaryButton
            // 
            CodeDict_BrowseForSpecimenTypeDictionaryButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_BrowseForSpecimenTypeDictionaryButton.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_BrowseForSpecimenTypeDictionaryButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_BrowseForSpecimenTypeDictionaryButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_BrowseForSpecimenTypeDictionaryButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_BrowseForSpecimenTypeDictionaryButton.Location = new global::System.Drawing.Point(516, 99);
            CodeDict_BrowseForSpecimenTypeDictionaryButton.Name = "CodeDict_BrowseForSpecimenTypeDictionaryButton";
            CodeDict_BrowseForSpecimenTypeDictionaryButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_BrowseForSpecimenTypeDictionaryButton.Size = new global::System.Drawing.Size(132, 23);
            CodeDict_BrowseForSpecimenTypeDictionaryButton.TabIndex = 6;
            CodeDict_BrowseForSpecimenTypeDictionaryButton.Text = "&Browse";
            CodeDict_BrowseForSpecimenTypeDictionaryButton.UseVisualStyleBackColor = true;
            // 
            // CodeDict_BrowseForLocationDictionaryButton
            // 
            CodeDict_BrowseForLocationDictionaryButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_BrowseForLocationDictionaryButton.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_BrowseForLocationDictionaryButton.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_BrowseForLocationDictionaryButton.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_BrowseForLocationDictionaryButton.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_BrowseForLocationDictionaryButton.Location = new global::System.Drawing.Point(516, 70);
            CodeDict_BrowseForLocationDictionaryButton.Name = "CodeDict_BrowseForLocationDictionaryButton";
            CodeDict_BrowseForLocationDictionaryButton.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_BrowseForLocationDictionaryButton.Size = new global::System.Drawing.Size(132, 23);
            CodeDict_BrowseForLocationDictionaryButton.TabIndex = 3;
            CodeDict_BrowseForLocationDictionaryButton.Text = "&Browse";
            CodeDict_BrowseForLocationDictionaryButton.UseVisualStyleBackColor = true;
            // 
            // CodeDict_LocationTextBox
            // 
            CodeDict_LocationTextBox.AcceptsReturn = true;
            CodeDict_LocationTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_LocationTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            CodeDict_LocationTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            CodeDict_LocationTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            CodeDict_LocationTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_LocationTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            CodeDict_LocationTextBox.Location = new global::System.Drawing.Point(166, 72);
            CodeDict_LocationTextBox.MaxLength = 0;
            CodeDict_LocationTextBox.Name = "CodeDict_LocationTextBox";
            CodeDict_LocationTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_LocationTextBox.Size = new global::System.Drawing.Size(344, 20);
            CodeDict_LocationTextBox.TabIndex = 2;
            // 
            // CodeDict_SpecimenTypeTextBox
            // 
            CodeDict_SpecimenTypeTextBox.AcceptsReturn = true;
            CodeDict_SpecimenTypeTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_SpecimenTypeTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            CodeDict_SpecimenTypeTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            CodeDict_SpecimenTypeTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            CodeDict_SpecimenTypeTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_SpecimenTypeTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            CodeDict_SpecimenTypeTextBox.Location = new global::System.Drawing.Point(166, 101);
            CodeDict_SpecimenTypeTextBox.MaxLength = 0;
            CodeDict_SpecimenTypeTextBox.Name = "CodeDict_SpecimenTypeTextBox";
            CodeDict_SpecimenTypeTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_SpecimenTypeTextBox.Size = new global::System.Drawing.Size(344, 20);
            CodeDict_SpecimenTypeTextBox.TabIndex = 5;
            // 
            // CodeDict_OrganismTextBox
            // 
            CodeDict_OrganismTextBox.AcceptsReturn = true;
            CodeDict_OrganismTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_OrganismTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            CodeDict_OrganismTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            CodeDict_OrganismTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            CodeDict_OrganismTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_OrganismTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            CodeDict_OrganismTextBox.Location = new global::System.Drawing.Point(166, 130);
            CodeDict_OrganismTextBox.MaxLength = 0;
            CodeDict_OrganismTextBox.Name = "CodeDict_OrganismTextBox";
            CodeDict_OrganismTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_OrganismTextBox.Size = new global::System.Drawing.Size(344, 20);
            CodeDict_OrganismTextBox.TabIndex = 8;
            // 
            // CodeDict_AntibioticTextBox
            // 
            CodeDict_AntibioticTextBox.AcceptsReturn = true;
            CodeDict_AntibioticTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            CodeDict_AntibioticTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            CodeDict_AntibioticTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            CodeDict_AntibioticTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            CodeDict_AntibioticTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_AntibioticTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            CodeDict_AntibioticTextBox.Location = new global::System.Drawing.Point(166, 159);
            CodeDict_AntibioticTextBox.MaxLength = 0;
            CodeDict_AntibioticTextBox.Name = "CodeDict_AntibioticTextBox";
            CodeDict_AntibioticTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_AntibioticTextBox.Size = new global::System.Drawing.Size(344, 20);
            CodeDict_AntibioticTextBox.TabIndex = 11;
            // 
            // CodeDict_SpecimenTypeLabel
            // 
            CodeDict_SpecimenTypeLabel.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_SpecimenTypeLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_SpecimenTypeLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_SpecimenTypeLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_SpecimenTypeLabel.Location = new global::System.Drawing.Point(3, 103);
            CodeDict_SpecimenTypeLabel.Name = "CodeDict_SpecimenTypeLabel";
            CodeDict_SpecimenTypeLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_SpecimenTypeLabel.Size = new global::System.Drawing.Size(157, 20);
            CodeDict_SpecimenTypeLabel.TabIndex = 36;
            CodeDict_SpecimenTypeLabel.Text = "Specimen type";
            // 
            // CodeDict_LocationLabel
            // 
            CodeDict_LocationLabel.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_LocationLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_LocationLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_LocationLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_LocationLabel.Location = new global::System.Drawing.Point(3, 74);
            CodeDict_LocationLabel.Name = "CodeDict_LocationLabel";
            CodeDict_LocationLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_LocationLabel.Size = new global::System.Drawing.Size(157, 20);
            CodeDict_LocationLabel.TabIndex = 32;
            CodeDict_LocationLabel.Text = "Location";
            // 
            // CodeDict_OrganismLabel
            // 
            CodeDict_OrganismLabel.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_OrganismLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_OrganismLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_OrganismLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_OrganismLabel.Location = new global::System.Drawing.Point(3, 132);
            CodeDict_OrganismLabel.Name = "CodeDict_OrganismLabel";
            CodeDict_OrganismLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_OrganismLabel.Size = new global::System.Drawing.Size(157, 20);
            CodeDict_OrganismLabel.TabIndex = 40;
            CodeDict_OrganismLabel.Text = "Organism";
            // 
            // CodeDict_AntibioticLabel
            // 
            CodeDict_AntibioticLabel.BackColor = global::System.Drawing.SystemColors.Control;
            CodeDict_AntibioticLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            CodeDict_AntibioticLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            CodeDict_AntibioticLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            CodeDict_AntibioticLabel.Location = new global::System.Drawing.Point(3, 161);
            CodeDict_AntibioticLabel.Name = "CodeDict_AntibioticLabel";
            CodeDict_AntibioticLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            CodeDict_AntibioticLabel.Size = new global::System.Drawing.Size(157, 20);
            CodeDict_AntibioticLabel.TabIndex = 44;
            CodeDict_AntibioticLabel.Text = "Antibiotic";
            // 
            // SexGroupBox
            // 
            SexGroupBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            SexGroupBox.BackColor = global::System.Drawing.SystemColors.Control;
            SexGroupBox.Controls.Add(Sex_IgnoredTextBox);
            SexGroupBox.Controls.Add(Sex_IgnoredLabel);
            SexGroupBox.Controls.Add(Sex_OtherTextBox);
            SexGroupBox.Controls.Add(Sex_OtherLabel);
            SexGroupBox.Controls.Add(Sex_UnknownTextBox);
            SexGroupBox.Controls.Add(Sex_MaleTextBox);
            SexGroupBox.Controls.Add(Sex_FemaleTextBox);
            SexGroupBox.Controls.Add(Sex_UnknownLabel);
            SexGroupBox.Controls.Add(Sex_MaleLabel);
            SexGroupBox.Controls.Add(Sex_FemaleLabel);
            SexGroupBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            SexGroupBox.ForeColor = global::System.Drawing.SystemColors.ControlText;
            SexGroupBox.Location = new global::System.Drawing.Point(405, 332);
            SexGroupBox.Name = "SexGroupBox";
            SexGroupBox.Padding = new global::System.Windows.Forms.Padding(0);
            SexGroupBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            SexGroupBox.Size = new global::System.Drawing.Size(429, 153);
            SexGroupBox.TabIndex = 2;
            SexGroupBox.TabStop = false;
            SexGroupBox.Text = "Sex";
            // 
            // Sex_IgnoredTextBox
            // 
            Sex_IgnoredTextBox.AcceptsReturn = true;
            Sex_IgnoredTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            Sex_IgnoredTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            Sex_IgnoredTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            Sex_IgnoredTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            Sex_IgnoredTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_IgnoredTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            Sex_IgnoredTextBox.Location = new global::System.Drawing.Point(119, 121);
            Sex_IgnoredTextBox.MaxLength = 0;
            Sex_IgnoredTextBox.Name = "Sex_IgnoredTextBox";
            Sex_IgnoredTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_IgnoredTextBox.Size = new global::System.Drawing.Size(307, 20);
            Sex_IgnoredTextBox.TabIndex = 32;
            // 
            // Sex_IgnoredLabel
            // 
            Sex_IgnoredLabel.BackColor = global::System.Drawing.SystemColors.Control;
            Sex_IgnoredLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            Sex_IgnoredLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_IgnoredLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            Sex_IgnoredLabel.Location = new global::System.Drawing.Point(3, 123);
            Sex_IgnoredLabel.Name = "Sex_IgnoredLabel";
            Sex_IgnoredLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_IgnoredLabel.Size = new global::System.Drawing.Size(130, 20);
            Sex_IgnoredLabel.TabIndex = 33;
            Sex_IgnoredLabel.Text = "Ignored";
            // 
            // Sex_OtherTextBox
            // 
            Sex_OtherTextBox.AcceptsReturn = true;
            Sex_OtherTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            Sex_OtherTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            Sex_OtherTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            Sex_OtherTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            Sex_OtherTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_OtherTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            Sex_OtherTextBox.Location = new global::System.Drawing.Point(119, 68);
            Sex_OtherTextBox.MaxLength = 0;
            Sex_OtherTextBox.Name = "Sex_OtherTextBox";
            Sex_OtherTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_OtherTextBox.Size = new global::System.Drawing.Size(307, 20);
            Sex_OtherTextBox.TabIndex = 2;
            // 
            // Sex_OtherLabel
            // 
            Sex_OtherLabel.BackColor = global::System.Drawing.SystemColors.Control;
            Sex_OtherLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            Sex_OtherLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_OtherLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            Sex_OtherLabel.Location = new global::System.Drawing.Point(3, 70);
            Sex_OtherLabel.Name = "Sex_OtherLabel";
            Sex_OtherLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_OtherLabel.Size = new global::System.Drawing.Size(130, 20);
            Sex_OtherLabel.TabIndex = 31;
            Sex_OtherLabel.Text = "Other";
            // 
            // Sex_UnknownTextBox
            // 
            Sex_UnknownTextBox.AcceptsReturn = true;
            Sex_UnknownTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            Sex_UnknownTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            Sex_UnknownTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            Sex_UnknownTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            Sex_UnknownTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_UnknownTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            Sex_UnknownTextBox.Location = new global::System.Drawing.Point(119, 95);
            Sex_UnknownTextBox.MaxLength = 0;
            Sex_UnknownTextBox.Name = "Sex_UnknownTextBox";
            Sex_UnknownTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_UnknownTextBox.Size = new global::System.Drawing.Size(307, 20);
            Sex_UnknownTextBox.TabIndex = 3;
            // 
            // Sex_MaleTextBox
            // 
            Sex_MaleTextBox.AcceptsReturn = true;
            Sex_MaleTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            Sex_MaleTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            Sex_MaleTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            Sex_MaleTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            Sex_MaleTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_MaleTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            Sex_MaleTextBox.Location = new global::System.Drawing.Point(119, 16);
            Sex_MaleTextBox.MaxLength = 0;
            Sex_MaleTextBox.Name = "Sex_MaleTextBox";
            Sex_MaleTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_MaleTextBox.Size = new global::System.Drawing.Size(307, 20);
            Sex_MaleTextBox.TabIndex = 0;
            // 
            // Sex_FemaleTextBox
            // 
            Sex_FemaleTextBox.AcceptsReturn = true;
            Sex_FemaleTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            Sex_FemaleTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            Sex_FemaleTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            Sex_FemaleTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            Sex_FemaleTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_FemaleTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            Sex_FemaleTextBox.Location = new global::System.Drawing.Point(119, 42);
            Sex_FemaleTextBox.MaxLength = 0;
            Sex_FemaleTextBox.Name = "Sex_FemaleTextBox";
            Sex_FemaleTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_FemaleTextBox.Size = new global::System.Drawing.Size(307, 20);
            Sex_FemaleTextBox.TabIndex = 1;
            // 
            // Sex_UnknownLabel
            // 
            Sex_UnknownLabel.BackColor = global::System.Drawing.SystemColors.Control;
            Sex_UnknownLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            Sex_UnknownLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_UnknownLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            Sex_UnknownLabel.Location = new global::System.Drawing.Point(3, 97);
            Sex_UnknownLabel.Name = "Sex_UnknownLabel";
            Sex_UnknownLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_UnknownLabel.Size = new global::System.Drawing.Size(130, 20);
            Sex_UnknownLabel.TabIndex = 29;
            Sex_UnknownLabel.Text = "Unknown";
            // 
            // Sex_MaleLabel
            // 
            Sex_MaleLabel.BackColor = global::System.Drawing.SystemColors.Control;
            Sex_MaleLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            Sex_MaleLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_MaleLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            Sex_MaleLabel.Location = new global::System.Drawing.Point(3, 18);
            Sex_MaleLabel.Name = "Sex_MaleLabel";
            Sex_MaleLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_MaleLabel.Size = new global::System.Drawing.Size(110, 20);
            Sex_MaleLabel.TabIndex = 25;
            Sex_MaleLabel.Text = "Male";
            // 
            // Sex_FemaleLabel
            // 
            Sex_FemaleLabel.BackColor = global::System.Drawing.SystemColors.Control;
            Sex_FemaleLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            Sex_FemaleLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Sex_FemaleLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            Sex_FemaleLabel.Location = new global::System.Drawing.Point(3, 44);
            Sex_FemaleLabel.Name = "Sex_FemaleLabel";
            Sex_FemaleLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Sex_FemaleLabel.Size = new global::System.Drawing.Size(130, 20);
            Sex_FemaleLabel.TabIndex = 27;
            Sex_FemaleLabel.Text = "Female";
            // 
            // DatesGroupBox
            // 
            DatesGroupBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            DatesGroupBox.BackColor = global::System.Drawing.SystemColors.Control;
            DatesGroupBox.Controls.Add(Dates_SpecimenDateComboBox);
            DatesGroupBox.Controls.Add(Dates_DobComboBox);
            DatesGroupBox.Controls.Add(Dates_SpecimenDateLabel);
            DatesGroupBox.Controls.Add(Dates_DobLabel);
            DatesGroupBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            DatesGroupBox.ForeColor = global::System.Drawing.SystemColors.ControlText;
            DatesGroupBox.Location = new global::System.Drawing.Point(12, 332);
            DatesGroupBox.Name = "DatesGroupBox";
            DatesGroupBox.Padding = new global::System.Windows.Forms.Padding(0);
            DatesGroupBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            DatesGroupBox.Size = new global::System.Drawing.Size(381, 75);
            DatesGroupBox.TabIndex = 1;
            DatesGroupBox.TabStop = false;
            DatesGroupBox.Text = "Dates";
            // 
            // Dates_SpecimenDateComboBox
            // 
            Dates_SpecimenDateComboBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            Dates_SpecimenDateComboBox.BackColor = global::System.Drawing.SystemColors.Window;
            Dates_SpecimenDateComboBox.Cursor = global::System.Windows.Forms.Cursors.Default;
            Dates_SpecimenDateComboBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Dates_SpecimenDateComboBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            Dates_SpecimenDateComboBox.Location = new global::System.Drawing.Point(224, 16);
            Dates_SpecimenDateComboBox.Name = "Dates_SpecimenDateComboBox";
            Dates_SpecimenDateComboBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Dates_SpecimenDateComboBox.Size = new global::System.Drawing.Size(154, 22);
            Dates_SpecimenDateComboBox.TabIndex = 21;
            // 
            // Dates_DobComboBox
            // 
            Dates_DobComboBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right);
            Dates_DobComboBox.BackColor = global::System.Drawing.SystemColors.Window;
            Dates_DobComboBox.Cursor = global::System.Windows.Forms.Cursors.Default;
            Dates_DobComboBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Dates_DobComboBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            Dates_DobComboBox.Location = new global::System.Drawing.Point(224, 44);
            Dates_DobComboBox.Name = "Dates_DobComboBox";
            Dates_DobComboBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Dates_DobComboBox.Size = new global::System.Drawing.Size(154, 22);
            Dates_DobComboBox.TabIndex = 23;
            // 
            // Dates_SpecimenDateLabel
            // 
            Dates_SpecimenDateLabel.BackColor = global::System.Drawing.SystemColors.Control;
            Dates_SpecimenDateLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            Dates_SpecimenDateLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Dates_SpecimenDateLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            Dates_SpecimenDateLabel.Location = new global::System.Drawing.Point(3, 19);
            Dates_SpecimenDateLabel.Name = "Dates_SpecimenDateLabel";
            Dates_SpecimenDateLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Dates_SpecimenDateLabel.Size = new global::System.Drawing.Size(180, 20);
            Dates_SpecimenDateLabel.TabIndex = 20;
            Dates_SpecimenDateLabel.Text = "Specimen date";
            // 
            // Dates_DobLabel
            // 
            Dates_DobLabel.BackColor = global::System.Drawing.SystemColors.Control;
            Dates_DobLabel.Cursor = global::System.Windows.Forms.Cursors.Default;
            Dates_DobLabel.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Dates_DobLabel.ForeColor = global::System.Drawing.SystemColors.ControlText;
            Dates_DobLabel.Location = new global::System.Drawing.Point(3, 47);
            Dates_DobLabel.Name = "Dates_DobLabel";
            Dates_DobLabel.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            Dates_DobLabel.Size = new global::System.Drawing.Size(160, 20);
            Dates_DobLabel.TabIndex = 22;
            Dates_DobLabel.Text = "Date of birth";
            // 
            // ModifyDataFieldsButton
            // 
            ModifyDataFieldsButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left);
            ModifyDataFieldsButton.Location = new global::System.Drawing.Point(12, 694);
            ModifyDataFieldsButton.Name = "ModifyDataFieldsButton";
            ModifyDataFieldsButton.Size = new global::System.Drawing.Size(243, 23);
            ModifyDataFieldsButton.TabIndex = 4;
            ModifyDataFieldsButton.Text = "Modify the list of data fields";
            ModifyDataFieldsButton.UseVisualStyleBackColor = true;
            // 
            // UnrecognizedCodesButton
            // 
            UnrecognizedCodesButton.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left);
            UnrecognizedCodesButton.Location = new global::System.Drawing.Point(261, 694);
            UnrecognizedCodesButton.Name = "UnrecognizedCodesButton";
            UnrecognizedCodesButton.Size = new global::System.Drawing.Size(190, 23);
            UnrecognizedCodesButton.TabIndex = 5;
            UnrecognizedCodesButton.Text = "Unrecognized codes";
            UnrecognizedCodesButton.UseVisualStyleBackColor = true;
            // 
            // AbxResults_WildTypeTextBox
            // 
            AbxResults_WildTypeTextBox.AcceptsReturn = true;
            AbxResults_WildTypeTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_WildTypeTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_WildTypeTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_WildTypeTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_WildTypeTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_WildTypeTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_WildTypeTextBox.Location = new global::System.Drawing.Point(181, 146);
            AbxResults_WildTypeTextBox.MaxLength = 0;
            AbxResults_WildTypeTextBox.Name = "AbxResults_WildTypeTextBox";
            AbxResults_WildTypeTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_WildTypeTextBox.Size = new global::System.Drawing.Size(261, 20);
            AbxResults_WildTypeTextBox.TabIndex = 11;
            // 
            // AbxResults_WT_Label
            // 
            AbxResults_WT_Label.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_WT_Label.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_WT_Label.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_WT_Label.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_WT_Label.Location = new global::System.Drawing.Point(3, 148);
            AbxResults_WT_Label.Name = "AbxResults_WT_Label";
            AbxResults_WT_Label.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_WT_Label.Size = new global::System.Drawing.Size(172, 20);
            AbxResults_WT_Label.TabIndex = 26;
            AbxResults_WT_Label.Text = "Wild type";
            // 
            // AbxResults_NonWildTypeTextBox
            // 
            AbxResults_NonWildTypeTextBox.AcceptsReturn = true;
            AbxResults_NonWildTypeTextBox.Anchor = (global::System.Windows.Forms.AnchorStyles)(global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left | global::System.Windows.Forms.AnchorStyles.Right);
            AbxResults_NonWildTypeTextBox.BackColor = global::System.Drawing.SystemColors.Window;
            AbxResults_NonWildTypeTextBox.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            AbxResults_NonWildTypeTextBox.Cursor = global::System.Windows.Forms.Cursors.IBeam;
            AbxResults_NonWildTypeTextBox.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_NonWildTypeTextBox.ForeColor = global::System.Drawing.SystemColors.WindowText;
            AbxResults_NonWildTypeTextBox.Location = new global::System.Drawing.Point(181, 172);
            AbxResults_NonWildTypeTextBox.MaxLength = 0;
            AbxResults_NonWildTypeTextBox.Name = "AbxResults_NonWildTypeTextBox";
            AbxResults_NonWildTypeTextBox.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_NonWildTypeTextBox.Size = new global::System.Drawing.Size(261, 20);
            AbxResults_NonWildTypeTextBox.TabIndex = 12;
            // 
            // AbxResults_NWT_Label
            // 
            AbxResults_NWT_Label.BackColor = global::System.Drawing.SystemColors.Control;
            AbxResults_NWT_Label.Cursor = global::System.Windows.Forms.Cursors.Default;
            AbxResults_NWT_Label.Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            AbxResults_NWT_Label.ForeColor = global::System.Drawing.SystemColors.ControlText;
            AbxResults_NWT_Label.Location = new global::System.Drawing.Point(3, 174);
            AbxResults_NWT_Label.Name = "AbxResults_NWT_Label";
            AbxResults_NWT_Label.RightToLeft = global::System.Windows.Forms.RightToLeft.No;
            AbxResults_NWT_Label.Size = new global::System.Drawing.Size(172, 20);
            AbxResults_NWT_Label.TabIndex = 28;
            AbxResults_NWT_Label.Text = "Non-wild type";
            // 
            // ConfigureLaboratoryCodesForm
            // 
            AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Inherit;
            BackColor = global::System.Drawing.SystemColors.Control;
            ClientSize = new global::System.Drawing.Size(846, 729);
            Controls.Add(UnrecognizedCodesButton);
            Controls.Add(ModifyDataFieldsButton);
            Controls.Add(OkButton);
            Controls.Add(AbxResultsGroupBox);
            Controls.Add(CodeDictionariesGroupBox);
            Controls.Add(SexGroupBox);
            Controls.Add(DatesGroupBox);
            Cursor = global::System.Windows.Forms.Cursors.Default;
            Font = new global::System.Drawing.Font("Arial", 8.0f, global::System.Drawing.FontStyle.Regular, global::System.Drawing.GraphicsUnit.Point, (byte)0);
            Location = new global::System.Drawing.Point(4, 28);
            MaximizeBox = false;
            MinimizeBox = false;
            MinimumSize = new global::System.Drawing.Size(862, 768);
            Name = "ConfigureLaboratoryCodesForm";
            ShowInTaskbar = false;
            StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Codes and dates";
            AbxResultsGroupBox.ResumeLayout(false);
            AbxResultsGroupBox.PerformLayout();
            AbxResults_DiskDiffusionPanel.ResumeLayout(false);
            CodeDictionariesGroupBox.ResumeLayout(false);
            CodeDictionariesGroupBox.PerformLayout();
            SexGroupBox.ResumeLayout(false);
            SexGroupBox.PerformLayout();
            DatesGroupBox.ResumeLayout(false);
            Load += new global::System.EventHandler(frmConfigCodes_Load);
            ResumeLayout(false);
        }

        public global::System.Windows.Forms.ToolTip ToolTip1;
        public global::System.Windows.Forms.Button OkButton;
        public global::System.Windows.Forms.TextBox AbxResults_BLactUnknownTextBox;
        public global::System.Windows.Forms.TextBox AbxResults_UnknownTextBox;
        public global::System.Windows.Forms.TextBox AbxResults_BLact_NegativeTextBox;
        public global::System.Windows.Forms.TextBox AbxResults_BLact_PositiveTextBox;
        public global::System.Windows.Forms.TextBox AbxResults_SusceptibleTextBox;
        public global::System.Windows.Forms.TextBox AbxResults_IntermediateTextBox;
        public global::System.Windows.Forms.TextBox AbxResults_ResistantTextBox;
        public global::System.Windows.Forms.Label AbxResults_BLact_PositiveLabel;
        public global::System.Windows.Forms.Label AbxResults_BLact_UnknownLabel;
        public global::System.Windows.Forms.Label AbxResults_BetaLactamaseLabel;
        public global::System.Windows.Forms.Label AbxResults_UnknownLabel;
        public global::System.Windows.Forms.Label AbxResults_DiskDiffusionLabel;
        public global::System.Windows.Forms.Label AbxResults_BLact_NegativeLabel;
        public global::System.Windows.Forms.Label AbxResults_SusceptibleLabel;
        public global::System.Windows.Forms.Label AbxResults_IntermediateLabel;
        public global::System.Windows.Forms.Label AbxResults_ResistantLabel;
        public global::System.Windows.Forms.GroupBox AbxResultsGroupBox;
        public global::System.Windows.Forms.Button CodeDict_ViewAntibioticDictionaryButton;
        public global::System.Windows.Forms.Button CodeDict_ViewOrganismDictionaryButton;
        public global::System.Windows.Forms.Button CodeDict_ViewSpecimenDictionaryButton;
        public global::System.Windows.Forms.Button CodeDict_ViewLocationDictionaryButton;
        public global::System.Windows.Forms.Button CodeDict_BrowseForAntibioticDictionaryButton;
        public global::System.Windows.Forms.Button CodeDict_BrowseForOrganismDictionaryButton;
        public global::System.Windows.Forms.Button CodeDict_BrowseForSpecimenTypeDictionaryButton;
        public global::System.Windows.Forms.Button CodeDict_BrowseForLocationDictionaryButton;
        public global::System.Windows.Forms.TextBox CodeDict_LocationTextBox;
        public global::System.Windows.Forms.TextBox CodeDict_SpecimenTypeTextBox;
        public global::System.Windows.Forms.TextBox CodeDict_OrganismTextBox;
        public global::System.Windows.Forms.TextBox CodeDict_AntibioticTextBox;
        public global::System.Windows.Forms.Label CodeDict_SpecimenTypeLabel;
        public global::System.Windows.Forms.Label CodeDict_LocationLabel;
        public global::System.Windows.Forms.Label CodeDict_OrganismLabel;
        public global::System.Windows.Forms.Label CodeDict_AntibioticLabel;
        public global::System.Windows.Forms.GroupBox CodeDictionariesGroupBox;
        public global::System.Windows.Forms.TextBox Sex_UnknownTextBox;
        public global::System.Windows.Forms.TextBox Sex_MaleTextBox;
        public global::System.Windows.Forms.TextBox Sex_FemaleTextBox;
        public global::System.Windows.Forms.Label Sex_UnknownLabel;
        public global::System.Windows.Forms.Label Sex_MaleLabel;
        public global::System.Windows.Forms.Label Sex_FemaleLabel;
        public global::System.Windows.Forms.GroupBox SexGroupBox;
        public global::System.Windows.Forms.ComboBox Dates_SpecimenDateComboBox;
        public global::System.Windows.Forms.ComboBox Dates_DobComboBox;
        public global::System.Windows.Forms.Label Dates_SpecimenDateLabel;
        public global::System.Windows.Forms.Label Dates_DobLabel;
        public global::System.Windows.Forms.GroupBox DatesGroupBox;
        internal global::System.Windows.Forms.Panel AbxResults_DiskDiffusionPanel;
        public global::System.Windows.Forms.RadioButton AbxResults_DiskDiffusion_ZeroMeans6mmRadioButton;
        public global::System.Windows.Forms.RadioButton AbxResults_DiskDiffusion_ZeroMeansNotTestedRadioButton;
        internal global::System.Windows.Forms.Button ModifyDataFieldsButton;
        internal global::System.Windows.Forms.Button UnrecognizedCodesButton;
        internal global::System.Windows.Forms.Label CodeDictionaries_CodePageLabel;
        internal global::System.Windows.Forms.ComboBox CodeDictionaries_CodePageComboBox;
        internal global::System.Windows.Forms.ComboBox CodeDictionaries_FileOriginComboBox;
        internal global::System.Windows.Forms.Label CodeDictionaries_FileOriginLabel;
        public global::System.Windows.Forms.TextBox Sex_OtherTextBox;
        public global::System.Windows.Forms.Label Sex_OtherLabel;
        public global::System.Windows.Forms.TextBox AbxResults_IgnoredResultTextBox;
        public global::System.Windows.Forms.Label AbxResults_IgnoredLabel;
        public global::System.Windows.Forms.TextBox AbxResults_BLact_IgnoredTextBox;
        public global::System.Windows.Forms.Label AbxResults_BLact_IgnoredLabel;
        public global::System.Windows.Forms.TextBox Sex_IgnoredTextBox;
        public global::System.Windows.Forms.Label Sex_IgnoredLabel;
        public global::System.Windows.Forms.TextBox AbxResults_SusceptibleDDTextBox;
        public global::System.Windows.Forms.Label AbxResults_SDD_Label;
        public global::System.Windows.Forms.TextBox AbxResults_NonSusceptibleTextBox;
        public global::System.Windows.Forms.Label AbxResults_NS_Label;
        public global::System.Windows.Forms.TextBox AbxResults_WildTypeTextBox;
        public global::System.Windows.Forms.Label AbxResults_WT_Label;
        public global::System.Windows.Forms.TextBox AbxResults_NonWildTypeTextBox;
        public global::System.Windows.Forms.Label AbxResults_NWT_Label;

        protected override void ApplyTranslations()
        {
            Text = TorroTec.TorroTec_Resources.Resources.CodesAndDates;
            ModifyDataFieldsButton.Text = TorroTec.TorroTec_Resources.Resources.ModifyTheListOfDataFields;
            OkButton.Text = TorroTec.TorroTec_Resources.Resources.OK1;
            AbxResultsGroupBox.Text = TorroTec.TorroTec_Resources.Resources.AntibioticResults;
            AbxResults_BetaLactamaseLabel.Text = TorroTec.TorroTec_Resources.Resources.BetaLactamase;
            AbxResults_BLact_PositiveLabel.Text = TorroTec.TorroTec_Resources.Resources.Positive;
            AbxResults_BLact_NegativeLabel.Text = TorroTec.TorroTec_Resources.Resources.Negative;
            AbxResults_BLact_UnknownLabel.Text = TorroTec.TorroTec_Resources.Resources.Unknown;
            AbxResults_BLact_IgnoredLabel.Text = TorroTec.TorroTec_Resources.Resources.Ignored;
            AbxResults_UnknownLabel.Text = TorroTec.TorroTec_Resources.Resources.Unknown;
            AbxResults_DiskDiffusionLabel.Text = TorroTec.TorroTec_Resources.Resources.DiskDiffusion;
            AbxResults_SusceptibleLabel.Text = TorroTec.TorroTec_Resources.Resources.Susceptible;
            AbxResults_SDD_Label.Text = TorroTec.TorroTec_Resources.Resources.SusceptibleDoseDependent;
            AbxResults_NS_Label.Text = TorroTec.TorroTec_Resources.Resources.NonSusceptible;
            AbxResults_IntermediateLabel.Text = TorroTec.TorroTec_Resources.Resources.Intermediate;
            AbxResults_ResistantLabel.Text = TorroTec.TorroTec_Resources.Resources.Resistant;
            AbxResults_IgnoredLabel.Text = TorroTec.TorroTec_Resources.Resources.Ignored;
            CodeDictionariesGroupBox.Text = TorroTec.TorroTec_Resources.Resources.CodeDictionaries;
            CodeDict_ViewAntibioticDictionaryButton.Text = TorroTec.TorroTec_Resources.Resources.ViewDictionary1;
            CodeDict_ViewOrganismDictionaryButton.Text = TorroTec.TorroTec_Resources.Resources.ViewDictionary1;
            CodeDict_ViewSpecimenDictionaryButton.Text = TorroTec.TorroTec_Resources.Resources.ViewDictionary1;
            CodeDict_ViewLocationDictionaryButton.Text = TorroTec.TorroTec_Resources.Resources.ViewDictionary1;
            CodeDict_BrowseForAntibioticDictionaryButton.Text = TorroTec.TorroTec_Resources.Resources.Browse1;
            CodeDict_BrowseForOrganismDictionaryButton.Text = TorroTec.TorroTec_Resources.Resources.Browse1;
            CodeDict_BrowseForSpecimenTypeDictionaryButton.Text = TorroTec.TorroTec_Resources.Resources.Browse1;
            CodeDict_BrowseForLocationDictionaryButton.Text = TorroTec.TorroTec_Resources.Resources.Browse1;
            CodeDict_SpecimenTypeLabel.Text = TorroTec.TorroTec_Resources.Resources.SpecimenType;
            CodeDict_LocationLabel.Text = TorroTec.TorroTec_Resources.Resources.Location;
            CodeDict_OrganismLabel.Text = TorroTec.TorroTec_Resources.Resources.Organism;
            CodeDict_AntibioticLabel.Text = TorroTec.TorroTec_Resources.Resources.Antibiotic;
            SexGroupBox.Text = TorroTec.TorroTec_Resources.Resources.Sex;
            Sex_UnknownLabel.Text = TorroTec.TorroTec_Resources.Resources.Unknown;
            Sex_MaleLabel.Text = TorroTec.TorroTec_Resources.Resources.Male;
            Sex_FemaleLabel.Text = TorroTec.TorroTec_Resources.Resources.Female;
            Sex_OtherLabel.Text = TorroTec.TorroTec_Resources.Resources.Other;
            Sex_IgnoredLabel.Text = TorroTec.TorroTec_Resources.Resources.Ignored;
            DatesGroupBox.Text = TorroTec.TorroTec_Resources.Resources.Dates;
            Dates_SpecimenDateLabel.Text = TorroTec.TorroTec_Resources.Resources.SpecimenDate;
            Dates_DobLabel.Text = TorroTec.TorroTec_Resources.Resources.DateOfBirth;
            UnrecognizedCodesButton.Text = TorroTec.TorroTec_Resources.Resources.UnrecognizedCodes;
            CodeDictionaries_FileOriginLabel.Text = TorroTec.TorroTec_Resources.Resources.FileOrigin;
            CodeDictionaries_CodePageLabel.Text = TorroTec.TorroTec_Resources.Resources.CharacterSet;
        }
    }
}
