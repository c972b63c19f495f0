/*
 * Edits the laboratory's identity (country, code, name and type flags) and opens the antibiotic,
 * location, data-field and alert editors. Load shows Globals.Laboratory and records the
 * configuration file name. Changing the country or leaving the code box runs GetConfigFileName,
 * which derives a candidate file name; when it differs, the method asks before adopting it or
 * restores the controls from the globals. Save validates the entries, copies the controls into
 * Globals.Laboratory and writes the configuration. Closing with changes pending asks whether to
 * save, and No rereads the file the dialog opened with. A close that goes ahead deletes two
 * temporary session files and clears the section name set in Load.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace CALNEVIO
{
	/// <summary>
	/// Dialog for Globals.Laboratory. Field edits reach the globals before Save, so the No branch
	/// on close rereads the original configuration file to discard them.
	/// </summary>
	internal class ModifyLaboratory : TorroTec.FormTemplate
	{

		// --- Designer-managed controls ---

		private System.ComponentModel.IContainer components;
		public ToolTip ToolTip1;
		public Button ExpertRulesButton;
		public Button LocationsButton;
		public Button DataFieldsButton;
		public Button AntibioticsButton;
		public Label DefineAlertRulesLabel;
		public Label InstructionsLabel;
		public Label AntibioticExplanationLabel;
		public Label LocationsLabel;
		public GroupBox fraConfigOptions;
		public Button SaveButton;
		public Button Cancel_Button;
		public TextBox LaboratoryNameTextbox;
		public TextBox LaboratoryCodeTextbox;
		public ComboBox CountryNameComboBox;
		public Label CountryCodeTextbox;
		public Label ConfigurationFileLabel;
		public Label LaboratoryNameLabel;
		public Label LaboratoryCodeLabel;
		public Label CountryLabel;
		public GroupBox fraConfiguration;
		internal Panel LaboratoryTypePanel;
		internal CheckBox HumanCheckbox;
		internal CheckBox AnimalCheckbox;
		internal CheckBox EnvironmentalCheckbox;
		internal CheckBox FoodCheckbox;
		internal Label LaboratoryTypeLabel;

		/// <summary>
		/// Set by text edits through SetModifStatus and by each sub-editor button. It is cleared in
		/// Load and after a successful Save. FormClosing prompts only while it is true.
		/// </summary>
		private bool _dataIsModified;
		/// <summary>
		/// The name that GetConfigFileName compares new names against. It starts as the loaded file
		/// name and becomes the new name when the user accepts one.
		/// </summary>
		private string _originalConfigurationFile;
		/// <summary>
		/// Never changed after Load. The No answer on closing restores
		/// Globals.Laboratory.ConfigurationFile to this name before rereading.
		/// </summary>
		private string _loadedConfigurationFile;

		// --- Dispose ---

		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool Disposing)
		{
			if (Disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(Disposing);
		}

		// --- Designer-generated InitializeComponent ---

		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.fraConfigOptions = new System.Windows.Forms.GroupBox();
			this.ExpertRulesButton = new System.Windows.Forms.Button();
			this.ExpertRulesButton.Click += new System.EventHandler(this.cmdExpertRules_Click);
			this.LocationsButton = new System.Windows.Forms.Button();
			this.LocationsButton.Click += new System.EventHandler(this.LocationsButton_Click);
			this.DataFieldsButton = new System.Windows.Forms.Button();
			this.DataFieldsButton.Click += new System.EventHandler(this.DataFieldsButton_Click);
			this.AntibioticsButton = new System.Windows.Forms.Button();
			this.AntibioticsButton.Click += new System.EventHandler(this.AntibioticsButton_Click);
			this.DefineAlertRulesLabel = new System.Windows.Forms.Label();
			this.InstructionsLabel = new System.Windows.Forms.Label();
			this.AntibioticExplanationLabel = new System.Windows.Forms.Label();
			this.LocationsLabel = new System.Windows.Forms.Label();
			this.SaveButton = new System.Windows.Forms.Button();
			this.SaveButton.Click += new System.EventHandler(this.cmdSave_Click);
			this.Cancel_Button = new System.Windows.Forms.Button();
			this.Cancel_Button.Click += new System.EventHandler(this.cmdCancel_Click);
			this.fraConfiguration = new System.Windows.Forms.GroupBox();
			this.LaboratoryTypePanel = new System.Windows.Forms.Panel();
			this.EnvironmentalCheckbox = new System.Windows.Forms.CheckBox();
			this.FoodCheckbox = new System.Windows.Forms.CheckBox();
			this.AnimalCheckbox = new System.Windows.Forms.CheckBox();
			this.HumanCheckbox = new System.Windows.Forms.CheckBox();
			this.LaboratoryNameTextbox = new System.Windows.Forms.TextBox();
			this.LaboratoryNameTextbox.TextChanged += new System.EventHandler(this.txtLaboratoryName_TextChanged);
			this.LaboratoryNameTextbox.Leave += new System.EventHandler(this.txtLaboratoryName_Leave);
			this.LaboratoryCodeTextbox = new System.Windows.Forms.TextBox();
			this.LaboratoryCodeTextbox.TextChanged += new System.EventHandler(this.txtLaboratoryCode_TextChanged);
			this.LaboratoryCodeTextbox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtLaboratoryCode_KeyPress);
			this.LaboratoryCodeTextbox.Leave += new System.EventHandler(this.txtLaboratoryCode_Leave);
			this.CountryNameComboBox = new System.Windows.Forms.ComboBox();
			this.CountryNameComboBox.Leave += new System.EventHandler(this.cmbCountryName_Leave);
			this.CountryNameComboBox.SelectedValueChanged += new System.EventHandler(this.cmbCountryName_SelectedValueChanged);
			this.CountryCodeTextbox = new System.Windows.Forms.Label();
			this.ConfigurationFileLabel = new System.Windows.Forms.Label();
			this.LaboratoryNameLabel = new System.Windows.Forms.Label();
			this.LaboratoryCodeLabel = new System.Windows.Forms.Label();
			this.CountryLabel = new System.Windows.Forms.Label();
			this.LaboratoryTypeLabel = new System.Windows.Forms.Label();
			this.fraConfigOptions.SuspendLayout();
			this.fraConfiguration.SuspendLayout();
			this.LaboratoryTypePanel.SuspendLayout();
			this.SuspendLayout();
			//
			//fraConfigOptions
			//
			this.fraConfigOptions.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.fraConfigOptions.BackColor = System.Drawing.SystemColors.Control;
			this.fraConfigOptions.Controls.Add(this.ExpertRulesButton);
			this.fraConfigOptions.Controls.Add(this.LocationsButton);
			this.fraConfigOptions.Controls.Add(this.DataFieldsButton);
			this.fraConfigOptions.Controls.Add(this.AntibioticsButton);
			this.fraConfigOptions.Controls.Add(this.DefineAlertRulesLabel);
			this.fraConfigOptions.Controls.Add(this.InstructionsLabel);
			this.fraConfigOptions.Controls.Add(this.AntibioticExplanationLabel);
			this.fraConfigOptions.Controls.Add(this.LocationsLabel);
			this.fraConfigOptions.Font = this.Font;
			this.fraConfigOptions.ForeColor = System.Drawing.SystemColors.ControlText;
			this.fraConfigOptions.Location = new System.Drawing.Point(18, 254);
			this.fraConfigOptions.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.fraConfigOptions.Name = "fraConfigOptions";
			this.fraConfigOptions.Padding = new System.Windows.Forms.Padding(0);
			this.fraConfigOptions.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.fraConfigOptions.Size = new System.Drawing.Size(1116, 263);
			this.fraConfigOptions.TabIndex = 9;
			this.fraConfigOptions.TabStop = false;
			//
			//ExpertRulesButton
			//
			this.ExpertRulesButton.BackColor = System.Drawing.SystemColors.Control;
			this.ExpertRulesButton.Cursor = System.Windows.Forms.Cursors.Default;
			this.ExpertRulesButton.Font = this.Font;
			this.ExpertRulesButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ExpertRulesButton.Location = new System.Drawing.Point(4, 205);
			this.ExpertRulesButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.ExpertRulesButton.Name = "ExpertRulesButton";
			this.ExpertRulesButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ExpertRulesButton.Size = new System.Drawing.Size(255, 35);
			this.ExpertRulesButton.TabIndex = 21;
			this.ExpertRulesButton.Text = "&Alerts";
			this.ExpertRulesButton.UseVisualStyleBackColor = true;
			//
			//LocationsButton
			//
			this.LocationsButton.BackColor = System.Drawing.SystemColors.Control;
			this.LocationsButton.Cursor = System.Windows.Forms.Cursors.Default;
			this.LocationsButton.Font = this.Font;
			this.LocationsButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.LocationsButton.Location = new System.Drawing.Point(4, 89);
			this.LocationsButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.LocationsButton.Name = "LocationsButton";
			this.LocationsButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.LocationsButton.Size = new System.Drawing.Size(255, 35);
			this.LocationsButton.TabIndex = 12;
			this.LocationsButton.Text = "&Locations";
			this.LocationsButton.UseVisualStyleBackColor = true;
			//
			//DataFieldsButton
			//
			this.DataFieldsButton.BackColor = System.Drawing.SystemColors.Control;
			this.DataFieldsButton.Cursor = System.Windows.Forms.Cursors.Default;
			this.DataFieldsButton.Font = this.Font;
			this.DataFieldsButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.DataFieldsButton.Location = new System.Drawing.Point(4, 148);
			this.DataFieldsButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.DataFieldsButton.Name = "DataFieldsButton";
			this.DataFieldsButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.DataFieldsButton.Size = new System.Drawing.Size(255, 35);
			this.DataFieldsButton.TabIndex = 14;
			this.DataFieldsButton.Text = "&Data fields";
			this.DataFieldsButton.UseVisualStyleBackColor = true;
			//
			//AntibioticsButton
			//
			this.AntibioticsButton.BackColor = System.Drawing.SystemColors.Control;
			this.AntibioticsButton.Cursor = System.Windows.Forms.Cursors.Default;
			this.AntibioticsButton.Font = this.Font;
			this.AntibioticsButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.AntibioticsButton.Location = new System.Drawing.Point(4, 31);
			this.AntibioticsButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.AntibioticsButton.Name = "AntibioticsButton";
			this.AntibioticsButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.AntibioticsButton.Size = new System.Drawing.Size(255, 35);
			this.AntibioticsButton.TabIndex = 10;
			this.AntibioticsButton.Text = "&Antibiotics";
			this.AntibioticsButton.UseVisualStyleBackColor = true;
			//
			//DefineAlertRulesLabel
			//
			this.DefineAlertRulesLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.DefineAlertRulesLabel.BackColor = System.Drawing.SystemColors.Control;
			this.DefineAlertRulesLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.DefineAlertRulesLabel.Font = this.Font;
			this.DefineAlertRulesLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.DefineAlertRulesLabel.Location = new System.Drawing.Point(268, 212);
			this.DefineAlertRulesLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.DefineAlertRulesLabel.Name = "DefineAlertRulesLabel";
			this.DefineAlertRulesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.DefineAlertRulesLabel.Size = new System.Drawing.Size(843, 43);
			this.DefineAlertRulesLabel.TabIndex = 22;
			this.DefineAlertRulesLabel.Text = "Optional:  Define alert rules";
			//
			//InstructionsLabel
			//
			this.InstructionsLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.InstructionsLabel.BackColor = System.Drawing.SystemColors.Control;
			this.InstructionsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.InstructionsLabel.Font = this.Font;
			this.InstructionsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.InstructionsLabel.Location = new System.Drawing.Point(268, 155);
			this.InstructionsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.InstructionsLabel.Name = "InstructionsLabel";
			this.InstructionsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.InstructionsLabel.Size = new System.Drawing.Size(843, 48);
			this.InstructionsLabel.TabIndex = 15;
			this.InstructionsLabel.Text = "Optional:  Select the fields to include in your data files.";
			//
			//AntibioticExplanationLabel
			//
			this.AntibioticExplanationLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.AntibioticExplanationLabel.BackColor = System.Drawing.SystemColors.Control;
			this.AntibioticExplanationLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.AntibioticExplanationLabel.Font = this.Font;
			this.AntibioticExplanationLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.AntibioticExplanationLabel.Location = new System.Drawing.Point(268, 38);
			this.AntibioticExplanationLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.AntibioticExplanationLabel.Name = "AntibioticExplanationLabel";
			this.AntibioticExplanationLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.AntibioticExplanationLabel.Size = new System.Drawing.Size(843, 48);
			this.AntibioticExplanationLabel.TabIndex = 11;
			this.AntibioticExplanationLabel.Text = "Required:  Enter the antibiotics tested in your laboratory.";
			//
			//LocationsLabel
			//
			this.LocationsLabel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.LocationsLabel.BackColor = System.Drawing.SystemColors.Control;
			this.LocationsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.LocationsLabel.Font = this.Font;
			this.LocationsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.LocationsLabel.Location = new System.Drawing.Point(268, 97);
			this.LocationsLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.LocationsLabel.Name = "LocationsLabel";
			this.LocationsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.LocationsLabel.Size = new System.Drawing.Size(843, 38);
			this.LocationsLabel.TabIndex = 13;
			this.LocationsLabel.Text = "Optional:  Enter your patient locations, departments, and institutions.";
			//
			//SaveButton
			//
			this.SaveButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.SaveButton.BackColor = System.Drawing.SystemColors.Control;
			this.SaveButton.Cursor = System.Windows.Forms.Cursors.Default;
			this.SaveButton.Font = this.Font;
			this.SaveButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.SaveButton.Location = new System.Drawing.Point(762, 526);
			this.SaveButton.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.SaveButton.Name = "SaveButton";
			this.SaveButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.SaveButton.Size = new System.Drawing.Size(182, 35);
			this.SaveButton.TabIndex = 16;
			this.SaveButton.Text = "&Save";
			this.SaveButton.UseVisualStyleBackColor = true;
			//
			//Cancel_Button
			//
			this.Cancel_Button.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.Cancel_Button.BackColor = System.Drawing.SystemColors.Control;
			this.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default;
			this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.Cancel_Button.Font = this.Font;
			this.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText;
			this.Cancel_Button.Location = new System.Drawing.Point(952, 526);
			this.Cancel_Button.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.Cancel_Button.Name = "Cancel_Button";
			this.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.Cancel_Button.Size = new System.Drawing.Size(182, 35);
			this.Cancel_Button.TabIndex = 17;
			this.Cancel_Button.Text = "&Cancel";
			this.Cancel_Button.UseVisualStyleBackColor = true;
			//
			//fraConfiguration
			//
			this.fraConfiguration.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.fraConfiguration.BackColor = System.Drawing.SystemColors.Control;
			this.fraConfiguration.Controls.Add(this.LaboratoryTypeLabel);
			this.fraConfiguration.Controls.Add(this.LaboratoryTypePanel);
			this.fraConfiguration.Controls.Add(this.LaboratoryNameTextbox);
			this.fraConfiguration.Controls.Add(this.LaboratoryCodeTextbox);
			this.fraConfiguration.Controls.Add(this.CountryNameComboBox);
			this.fraConfiguration.Controls.Add(this.CountryCodeTextbox);
			this.fraConfiguration.Controls.Add(this.ConfigurationFileLabel);
			this.fraConfiguration.Controls.Add(this.LaboratoryNameLabel);
			this.fraConfiguration.Controls.Add(this.LaboratoryCodeLabel);
			this.fraConfiguration.Controls.Add(this.CountryLabel);
			this.fraConfiguration.Font = this.Font;
			this.fraConfiguration.ForeColor = System.Drawing.SystemColors.ControlText;
			this.fraConfiguration.Location = new System.Drawing.Point(18, 18);
			this.fraConfiguration.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.fraConfiguration.Name = "fraConfiguration";
			this.fraConfiguration.Padding = new System.Windows.Forms.Padding(0);
			this.fraConfiguration.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.fraConfiguration.Size = new System.Drawing.Size(1116, 226);
			this.fraConfiguration.TabIndex = 0;
			this.fraConfiguration.TabStop = false;
			//
			//LaboratoryTypePanel
			//
			this.LaboratoryTypePanel.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.LaboratoryTypePanel.Controls.Add(this.EnvironmentalCheckbox);
			this.LaboratoryTypePanel.Controls.Add(this.FoodCheckbox);
			this.LaboratoryTypePanel.Controls.Add(this.AnimalCheckbox);
			this.LaboratoryTypePanel.Controls.Add(this.HumanCheckbox);
			this.LaboratoryTypePanel.Location = new System.Drawing.Point(240, 154);
			this.LaboratoryTypePanel.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.LaboratoryTypePanel.Name = "LaboratoryTypePanel";
			this.LaboratoryTypePanel.Size = new System.Drawing.Size(634, 65);
			this.LaboratoryTypePanel.TabIndex = 7;
			//
			//EnvironmentalCheckbox
			//
			this.EnvironmentalCheckbox.AutoSize = true;
			this.EnvironmentalCheckbox.Location = new System.Drawing.Point(236, 33);
			this.EnvironmentalCheckbox.Name = "EnvironmentalCheckbox";
			this.EnvironmentalCheckbox.Size = new System.Drawing.Size(124, 24);
			this.EnvironmentalCheckbox.TabIndex = 3;
			this.EnvironmentalCheckbox.Text = "Environment";
			this.EnvironmentalCheckbox.UseVisualStyleBackColor = true;
			//
			//FoodCheckbox
			//
			this.FoodCheckbox.AutoSize = true;
			this.FoodCheckbox.Location = new System.Drawing.Point(236, 3);
			this.FoodCheckbox.Name = "FoodCheckbox";
			this.FoodCheckbox.Size = new System.Drawing.Size(72, 24);
			this.FoodCheckbox.TabIndex = 2;
			this.FoodCheckbox.Text = "Food";
			this.FoodCheckbox.UseVisualStyleBackColor = true;
			//
			//AnimalCheckbox
			//
			this.AnimalCheckbox.AutoSize = true;
			this.AnimalCheckbox.Location = new System.Drawing.Point(4, 33);
			this.AnimalCheckbox.Name = "AnimalCheckbox";
			this.AnimalCheckbox.Size = new System.Drawing.Size(83, 24);
			this.AnimalCheckbox.TabIndex = 1;
			this.AnimalCheckbox.Text = "Animal";
			this.AnimalCheckbox.UseVisualStyleBackColor = true;
			//
			//HumanCheckbox
			//
			this.HumanCheckbox.AutoSize = true;
			this.HumanCheckbox.Location = new System.Drawing.Point(4, 3);
			this.HumanCheckbox.Name = "HumanCheckbox";
			this.HumanCheckbox.Size = new System.Drawing.Size(87, 24);
			this.HumanCheckbox.TabIndex = 0;
			this.HumanCheckbox.Text = "Human";
			this.HumanCheckbox.UseVisualStyleBackColor = true;
			//
			//LaboratoryNameTextbox
			//
			this.LaboratoryNameTextbox.AcceptsReturn = true;
			this.LaboratoryNameTextbox.BackColor = System.Drawing.Color.White;
			this.LaboratoryNameTextbox.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.LaboratoryNameTextbox.Font = this.Font;
			this.LaboratoryNameTextbox.ForeColor = System.Drawing.SystemColors.WindowText;
			this.LaboratoryNameTextbox.Location = new System.Drawing.Point(240, 68);
			this.LaboratoryNameTextbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.LaboratoryNameTextbox.MaxLength = 80;
			this.LaboratoryNameTextbox.Name = "LaboratoryNameTextbox";
			this.LaboratoryNameTextbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.LaboratoryNameTextbox.Size = new System.Drawing.Size(634, 26);
			this.LaboratoryNameTextbox.TabIndex = 4;
			//
			//LaboratoryCodeTextbox
			//
			this.LaboratoryCodeTextbox.AcceptsReturn = true;
			this.LaboratoryCodeTextbox.BackColor = System.Drawing.Color.White;
			this.LaboratoryCodeTextbox.Cursor = System.Windows.Forms.Cursors.IBeam;
			this.LaboratoryCodeTextbox.Font = this.Font;
			this.LaboratoryCodeTextbox.ForeColor = System.Drawing.SystemColors.WindowText;
			this.LaboratoryCodeTextbox.Location = new System.Drawing.Point(240, 114);
			this.LaboratoryCodeTextbox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.LaboratoryCodeTextbox.MaxLength = 10;
			this.LaboratoryCodeTextbox.Name = "LaboratoryCodeTextbox";
			this.LaboratoryCodeTextbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.LaboratoryCodeTextbox.Size = new System.Drawing.Size(148, 26);
			this.LaboratoryCodeTextbox.TabIndex = 6;
			//
			//CountryNameComboBox
			//
			this.CountryNameComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.CountryNameComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.CountryNameComboBox.BackColor = System.Drawing.Color.White;
			this.CountryNameComboBox.Cursor = System.Windows.Forms.Cursors.Default;
			this.CountryNameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.CountryNameComboBox.Font = this.Font;
			this.CountryNameComboBox.ForeColor = System.Drawing.SystemColors.WindowText;
			this.CountryNameComboBox.Location = new System.Drawing.Point(240, 23);
			this.CountryNameComboBox.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.CountryNameComboBox.Name = "CountryNameComboBox";
			this.CountryNameComboBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.CountryNameComboBox.Size = new System.Drawing.Size(634, 28);
			this.CountryNameComboBox.Sorted = true;
			this.CountryNameComboBox.TabIndex = 2;
			//
			//CountryCodeTextbox
			//
			this.CountryCodeTextbox.BackColor = System.Drawing.SystemColors.Control;
			this.CountryCodeTextbox.Cursor = System.Windows.Forms.Cursors.Default;
			this.CountryCodeTextbox.Font = this.Font;
			this.CountryCodeTextbox.ForeColor = System.Drawing.SystemColors.ControlText;
			this.CountryCodeTextbox.Location = new System.Drawing.Point(885, 28);
			this.CountryCodeTextbox.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.CountryCodeTextbox.Name = "CountryCodeTextbox";
			this.CountryCodeTextbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.CountryCodeTextbox.Size = new System.Drawing.Size(226, 25);
			this.CountryCodeTextbox.TabIndex = 18;
			this.CountryCodeTextbox.Text = "<Country code>";
			//
			//ConfigurationFileLabel
			//
			this.ConfigurationFileLabel.BackColor = System.Drawing.SystemColors.Control;
			this.ConfigurationFileLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.ConfigurationFileLabel.Font = this.Font;
			this.ConfigurationFileLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ConfigurationFileLabel.Location = new System.Drawing.Point(399, 118);
			this.ConfigurationFileLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.ConfigurationFileLabel.Name = "ConfigurationFileLabel";
			this.ConfigurationFileLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ConfigurationFileLabel.Size = new System.Drawing.Size(434, 25);
			this.ConfigurationFileLabel.TabIndex = 7;
			//
			//LaboratoryNameLabel
			//
			this.LaboratoryNameLabel.BackColor = System.Drawing.SystemColors.Control;
			this.LaboratoryNameLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.LaboratoryNameLabel.Font = this.Font;
			this.LaboratoryNameLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.LaboratoryNameLabel.Location = new System.Drawing.Point(12, 69);
			this.LaboratoryNameLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.LaboratoryNameLabel.Name = "LaboratoryNameLabel";
			this.LaboratoryNameLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.LaboratoryNameLabel.Size = new System.Drawing.Size(218, 25);
			this.LaboratoryNameLabel.TabIndex = 3;
			this.LaboratoryNameLabel.Text = "Laboratory name";
			//
			//LaboratoryCodeLabel
			//
			this.LaboratoryCodeLabel.BackColor = System.Drawing.SystemColors.Control;
			this.LaboratoryCodeLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.LaboratoryCodeLabel.Font = this.Font;
			this.LaboratoryCodeLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.LaboratoryCodeLabel.Location = new System.Drawing.Point(12, 114);
			this.LaboratoryCodeLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.LaboratoryCodeLabel.Name = "LaboratoryCodeLabel";
			this.LaboratoryCodeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.LaboratoryCodeLabel.Size = new System.Drawing.Size(218, 25);
			this.LaboratoryCodeLabel.TabIndex = 5;
			this.LaboratoryCodeLabel.Text = "Laboratory code";
			//
			//CountryLabel
			//
			this.CountryLabel.BackColor = System.Drawing.SystemColors.Control;
			this.CountryLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.CountryLabel.Font = this.Font;
			this.CountryLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.CountryLabel.Location = new System.Drawing.Point(12, 23);
			this.CountryLabel.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.CountryLabel.Name = "CountryLabel";
			this.CountryLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.CountryLabel.Size = new System.Drawing.Size(218, 25);
			this.CountryLabel.TabIndex = 1;
			this.CountryLabel.Text = "Country";
			//
			//LaboratoryTypeLabel
			//
			this.LaboratoryTypeLabel.AutoSize = true;
			this.LaboratoryTypeLabel.Location = new System.Drawing.Point(12, 158);
			this.LaboratoryTypeLabel.Name = "LaboratoryTypeLabel";
			this.LaboratoryTypeLabel.Size = new System.Drawing.Size(119, 20);
			this.LaboratoryTypeLabel.TabIndex = 19;
			this.LaboratoryTypeLabel.Text = "Laboratory type";
			//
			//ModifyLaboratory
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(9.0f, 20.0f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.CancelButton = this.Cancel_Button;
			this.ClientSize = new System.Drawing.Size(1152, 580);
			this.Controls.Add(this.fraConfigOptions);
			this.Controls.Add(this.SaveButton);
			this.Controls.Add(this.Cancel_Button);
			this.Controls.Add(this.fraConfiguration);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.Font = this.Font;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
			this.Location = new System.Drawing.Point(82, 110);
			this.Margin = new System.Windows.Forms.Padding(4, 5, 4, 5);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(782, 636);
			this.Name = "ModifyLaboratory";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Laboratory configuration";
			this.fraConfigOptions.ResumeLayout(false);
			this.fraConfiguration.ResumeLayout(false);
			this.fraConfiguration.PerformLayout();
			this.LaboratoryTypePanel.ResumeLayout(false);
			this.LaboratoryTypePanel.PerformLayout();
			this.Load += new System.EventHandler(this.frmLaboratoryConfiguration_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmLaboratoryConfiguration_FormClosing);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Replaces the designer texts with the library's resource strings.
		/// </summary>
		protected override void ApplyTranslations()
		{
			this.ExpertRulesButton.Text = TorroTec.TorroTec_Resources.Resources.Alerts1;
			this.LocationsButton.Text = TorroTec.TorroTec_Resources.Resources.Locations1;
			this.DataFieldsButton.Text = TorroTec.TorroTec_Resources.Resources.DataFields1;
			this.AntibioticsButton.Text = TorroTec.TorroTec_Resources.Resources.Antibiotics1;
			this.DefineAlertRulesLabel.Text = TorroTec.TorroTec_Resources.Resources.OptionalDefineAlertRules;
			this.InstructionsLabel.Text = TorroTec.TorroTec_Resources.Resources.OptionalSelectTheFieldsToIncludeInYourDataFiles;
			this.AntibioticExplanationLabel.Text = TorroTec.TorroTec_Resources.Resources.RequiredEnterTheAntibioticsTestedInYourLaboratory;
			this.LocationsLabel.Text = TorroTec.TorroTec_Resources.Resources.OptionalEnterYourPatientLocationsDepartmentsAndInstitutions;
			this.SaveButton.Text = TorroTec.TorroTec_Resources.Resources.Save1;
			this.Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
			this.HumanCheckbox.Text = TorroTec.TorroTec_Resources.Resources.Human;
			this.AnimalCheckbox.Text = TorroTec.TorroTec_Resources.Resources.Animal;
			this.FoodCheckbox.Text = TorroTec.TorroTec_Resources.Resources.Food;
			this.EnvironmentalCheckbox.Text = TorroTec.TorroTec_Resources.Resources.Environment;
			this.LaboratoryTypeLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryType;
			this.LaboratoryNameLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryName;
			this.LaboratoryCodeLabel.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryCode;
			this.CountryLabel.Text = TorroTec.TorroTec_Resources.Resources.Country;

			this.Text = TorroTec.TorroTec_Resources.Resources.LaboratoryConfiguration;
		}

		// --- Constructor ---

		public ModifyLaboratory()
		{
			// InitializeComponent must run first, because the country list is filled into the
			// combo box it creates.
			InitializeComponent();
			// Filled here, before Load, so DisplayConfiguration can select the stored country.
			modConfigurationRoutines.FillCountryLists(CountryNameComboBox);
		}

		// --- Methods ---

		private void DisplayConfiguration()
		{
			this.Cursor = Cursors.WaitCursor;
			var lab = Globals.Laboratory;
			modConfigurationRoutines.SetCountryCodeDisplay(lab.CountryCode, CountryNameComboBox);
			// The label is set straight from the stored code, so it shows that code whether or not
			// the combo selection changed.
			CountryCodeTextbox.Text = lab.CountryCode;
			LaboratoryNameTextbox.Text = lab.LaboratoryName;
			LaboratoryCodeTextbox.Text = lab.LaboratoryCode;
			// The file name is shown in upper case; a null name shows empty.
			ConfigurationFileLabel.Text = String.Format("{0}: {1}", TorroTec.TorroTec_Resources.Resources.ConfigurationFile, TorroTec.String_Ext.NullSafeUpperInvariant(lab.ConfigurationFile));
			// The four type flags map one to one onto the checkboxes. SaveLaboratory later
			// requires at least one of them to be checked.
			HumanCheckbox.Checked = lab.HumanLab;
			AnimalCheckbox.Checked = lab.AnimalLab;
			FoodCheckbox.Checked = lab.FoodLab;
			EnvironmentalCheckbox.Checked = lab.EnvironmentalLab;
			this.Cursor = Cursors.Arrow;
		}

		private void cmbCountryName_Leave(object eventSender, EventArgs eventArgs)
		{
			if (CountryNameComboBox.DroppedDown)
			{
				// The selection is saved before the list closes and assigned again afterwards, so
				// the item selected when focus left is the one kept.
				var country = ((Tuple<string, string, int>)CountryNameComboBox.SelectedItem);
				CountryNameComboBox.DroppedDown = false;
				CountryNameComboBox.SelectedItem = country;
			}
		}

		private void cmbCountryName_SelectedValueChanged(object s, EventArgs e)
		{
			var cmb = (ComboBox)s;
			// Null when nothing is selected. Items must be Tuple<string, string, int>, with Item2
			// as the country code; any other type throws on the cast.
			if (cmb.SelectedItem != null)
			{
				var tuple = (Tuple<string, string, int>)cmb.SelectedItem;
				CountryCodeTextbox.Text = tuple.Item2;
				// The file name is recomputed on every country change, which may show the
				// create-file prompt or revert the controls.
				GetConfigFileName();
			}
		}

		private void cmdCancel_Click(object eventSender, EventArgs eventArgs)
		{
			Close();
		}

		private void AntibioticsButton_Click(object eventSender, EventArgs eventArgs)
		{
			using (var form = new AntibioticConfigurationForm())
			{
				TorroTec.FormHelper.ShowModalChild(this, form, false, FormStartPosition.CenterParent);
			}

			// Runs however the editor was closed.
			modConfigurationRoutines.DefineAntibioticFields();
			// Any visit to the editor counts as a change, even if nothing was edited, so closing
			// will prompt.
			_dataIsModified = true;
		}

		private void DataFieldsButton_Click(object eventSender, EventArgs eventArgs)
		{
			// There is no catch here, so an exception from the editor still propagates after the
			// flag is set.
			try
			{
				using (DataFieldConfiguration form = new DataFieldConfiguration())
				{
					TorroTec.FormHelper.ShowModalChild(this, form, false, FormStartPosition.CenterParent);
				}
			}
			finally
			{
				// In finally, so the dialog counts as modified even if the editor throws.
				_dataIsModified = true;
			}
		}

		private void LocationsButton_Click(object eventSender, EventArgs eventArgs)
		{
			// Skip(1) ignores element 0; these arrays are used from index 1, as the two
			// institution slots below show.
			try
			{
				// make sure the "ward" field is enabled--otherwise the location editor won't work
				if (Globals.s_labDataFields.Skip(1).Any(f => (f.dbName ?? "") == (TorroTec.CommonFields.Location.Ward ?? "")))
				{
					// if the institution list is empty, create dummy list with 2 items
					// laboratory code; lab_1 --> fake OTH value (assigned below)
					// ... in any case, we need to be able to assign OTH to something
					// To support this, if the datafield is enabled, there must be at least two institutions to choose from: OTH and the first one
					if (Information.UBound(Globals.s_institutions, 1) == 0)
					{
						// UBound of 0 means only the unused slot 0 exists. The default pair is
						// built only when both code and name are non-blank; otherwise the editor
						// opens with the list as it was.
						if (!string.IsNullOrWhiteSpace(LaboratoryCodeTextbox.Text))
						{
							if (!string.IsNullOrWhiteSpace(LaboratoryNameTextbox.Text))
							{
								if (Information.UBound(Globals.s_institutions, 1) == 0)
								{
									// The default takes the code and name from the text boxes as
									// they are now, not from Globals.Laboratory, so unsaved
									// entries reach the institution list.
									SetDefaultInstitutions();
								}
							}
						}
					}

					using (LocationEditor form = new LocationEditor())
					{
						TorroTec.FormHelper.ShowModalChild(this, form, false, FormStartPosition.CenterParent);
					}
					// Set only when the editor opened; the message path leaves the flag unchanged.
					_dataIsModified = true;
				}
				else
				{
					MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustAddTheLocationDataFieldToThisConfigurationToEnableTheLocationEditor, TorroTec.TorroTec_Resources.Resources.Location, MessageBoxButtons.OK);
				}
			}
			catch (Exception ex)
			{
				// Receives the handler's ref output, which is not used here.
				bool dummy = false;
				// Errors from the location editor or from building the default list go to the
				// shared handler instead of leaving the click handler.
				modMiscellaneous.SystemErrorHandler(ex, "LocationsButton_Click", "ModifyLaboratory", false, ref dummy, false);
			}
		}

		private void cmdExpertRules_Click(object eventSender, EventArgs eventArgs)
		{
			// Each click reads the predefined rules again, before the editor is created and
			// loaded.
			modConfigurationRoutines.ReadPredefinedExpertRules();
			using (AlertEditor form = new AlertEditor())
			{
				form.LoadForm();
				TorroTec.FormHelper.ShowModalChild(this, form, false, FormStartPosition.CenterParent);
			}
			// As with the other editors, visiting the alert editor marks the dialog modified.
			_dataIsModified = true;
		}

		private void cmdSave_Click(object eventSender, EventArgs eventArgs)
		{
			// The flag is cleared before Close so FormClosing does not ask to save again.
			if (SaveLaboratory())
			{
				_dataIsModified = false;
				// Null when the main form is not open; the menu refresh is then skipped.
				var f = Application.OpenForms.OfType<CALNEVIO_MainForm>().FirstOrDefault();
				f?.SetMenuVisibility();
				Close();
			}
		}

		private void frmLaboratoryConfiguration_Load(object eventSender, EventArgs eventArgs)
		{
			this.Cursor = Cursors.WaitCursor;
			Globals.s_calnevioSection = "LABORATORY CONFIGURATION";

			// Forcing the normal state keeps the dialog from opening minimised or maximised,
			// whatever state it was given.
			WindowState = FormWindowState.Normal;

			// Captured before the controls are filled, because filling them raises
			// SelectedValueChanged and GetConfigFileName, which compare against this name.
			_originalConfigurationFile = Globals.Laboratory.ConfigurationFile;
			// Kept apart from the name above, which a new file name accepted in GetConfigFileName
			// replaces, so that No on closing rereads the file the dialog opened with.
			_loadedConfigurationFile = Globals.Laboratory.ConfigurationFile;
			// Filling the text boxes raises TextChanged and sets the modified flag; it is cleared
			// just below so opening and closing unchanged does not prompt.
			DisplayConfiguration();

			// read to see if modified
			_dataIsModified = false;

			// Shown only once a country code has been loaded.
			if (!string.IsNullOrEmpty(CountryCodeTextbox.Text))
			{
				CountryCodeTextbox.Visible = true;
			}
			this.Cursor = Cursors.Arrow;
		}
		private bool SaveLaboratory()
		{
			// Checks run in order, and the first failure focuses its control and returns false
			// with nothing written to the globals.
			if (string.IsNullOrWhiteSpace(CountryCodeTextbox.Text))
			{
				// For example, a blank country code together with a blank name reports only the
				// country code. The name is checked on the next Save.
				modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.YouMustEnterACountryCode, "");
				CountryNameComboBox.Focus();
				return false;
			}
			else if (string.IsNullOrWhiteSpace(LaboratoryNameTextbox.Text))
			{
				modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.YouMustEnterALaboratoryName, "");
				LaboratoryNameTextbox.Focus();
				return false;
			}
			else if (string.IsNullOrWhiteSpace(LaboratoryCodeTextbox.Text))
			{
				modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.YouMustEnterALaboratoryCode, "");
				LaboratoryCodeTextbox.Focus();
				return false;
			}
			else if (!HumanCheckbox.Checked && !AnimalCheckbox.Checked && !FoodCheckbox.Checked && !EnvironmentalCheckbox.Checked)
			{
				modMiscellaneous.WarningMsg(TorroTec.TorroTec_Resources.Resources.PleaseChooseAtLeastOneOption, TorroTec.TorroTec_Resources.Resources.LaboratoryType);
				// Focus goes to the panel that holds the four checkboxes, not to any one of them.
				LaboratoryTypePanel.Focus();
				return false;
			}

			// The controls are copied into Globals.Laboratory before the save call.
			ReadConfigurationDisplay();
			// The save runs only after every check has passed and the controls have been copied,
			// so a rejected Save writes no file.
			modConfigurationRoutines.SaveConfigurationFile(false);

			// True lets the caller clear the modified flag and close the dialog.
			return true;
		}

		private void ReadConfigurationDisplay()
		{
			// The try/finally puts the arrow cursor back even if reading a control throws.
			this.Cursor = Cursors.WaitCursor;
			try
			{
				// A ref local, so the assignments land in Globals.Laboratory itself and not in a
				// copy.
				ref var lab = ref Globals.Laboratory;
				// Each value is trimmed, so "  ABC " is stored as "ABC". The country name comes
				// from the combo box's display text.
				lab.CountryName = CountryNameComboBox.Text.Trim();
				lab.CountryCode = CountryCodeTextbox.Text.Trim();
				lab.LaboratoryCode = LaboratoryCodeTextbox.Text.Trim();
				lab.LaboratoryName = LaboratoryNameTextbox.Text.Trim();
				if (!string.IsNullOrWhiteSpace(lab.CountryCode) && !string.IsNullOrWhiteSpace(Globals.Laboratory.LaboratoryCode))
				{
					// Example: country "XX" and lab "ABC" give "LABXX.ABC". The period separates
					// the two codes, which is why the code box rejects '.'.
					lab.ConfigurationFile = "LAB" + Globals.Laboratory.CountryCode + "." + Globals.Laboratory.LaboratoryCode;
				}
				else
				{
					lab.ConfigurationFile = string.Empty;
				}
				lab.HumanLab = HumanCheckbox.Checked;
				lab.AnimalLab = AnimalCheckbox.Checked;
				lab.FoodLab = FoodCheckbox.Checked;
				lab.EnvironmentalLab = EnvironmentalCheckbox.Checked;
				// Slot 1 of the report heading follows the laboratory name.
				Globals.s_clinicalReportFormat.ReportHeading[1] = Globals.Laboratory.LaboratoryName;
			}
			finally
			{
				this.Cursor = Cursors.Arrow;
			}
		}

		private void frmLaboratoryConfiguration_FormClosing(object eventSender, FormClosingEventArgs eventArgs)
		{
			// Starts from the Cancel value the event arrived with. It is only ever set to true
			// below, never cleared.
			bool Cancel = eventArgs.Cancel;
			bool DontExitWhenCancel = false;

			this.Cursor = Cursors.WaitCursor;

			// Prompts only when modified. Yes saves, and stays open if validation fails. No
			// restores the original file name and rereads it. Cancel stays open.
			if (_dataIsModified)
			{
				// QuerySave's result is cast to MsgBoxResult. An answer other than Yes, No or
				// Cancel matches no case, and closing goes ahead.
				switch ((MsgBoxResult)modMiscellaneous.QuerySave(this.Text))
				{
					case MsgBoxResult.Yes:
						// Save the data and exit
						if (!SaveLaboratory())
						{
							// A failed validation has already warned and focused the offending
							// control. Keeping the dialog open lets the user correct it.
							DontExitWhenCancel = true;
						}
						else
						{
							// After a successful save the main form's menus are refreshed, as the
							// Save button also does.
							var f = Application.OpenForms.OfType<CALNEVIO_MainForm>().FirstOrDefault();
							f?.SetMenuVisibility();
						}
						break;

					case MsgBoxResult.No:
						// Do not save the data, reset config to original config, and exit if a config is present
						Globals.Laboratory.ConfigurationFile = _loadedConfigurationFile;
						// With no original file there is nothing to reread, and edits stay in the
						// globals.
						if (!string.IsNullOrEmpty(Globals.Laboratory.ConfigurationFile))
						{
							modConfigurationRoutines.ReadConfigurationFile(false, false);
						}

						var f2 = Application.OpenForms.OfType<CALNEVIO_MainForm>().FirstOrDefault();
						// The menus are refreshed after No as well, whether or not a file was
						// reread.
						f2?.SetMenuVisibility();
						break;

					case MsgBoxResult.Cancel:
						// Cancel keeps the dialog open, with the edits and the modified flag as
						// they are.
						DontExitWhenCancel = true;
						break;
				}
			}

			// allows you to return to the system modal form that initiated the unload
			if ((DontExitWhenCancel))
			{
				Cancel = true;
			}
			else
			{
				// remove temporary sqlite database file
				bool sessionFound = false;
				// The file is removed only when closing goes ahead. The path is joined by plain
				// concatenation, so TemporaryFilesPath must end with a separator.
				if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.TempFileCalnevioSessionSQLite, true, ref sessionFound))
				{
					File.Delete(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite);
				}

				// remove temporary file
				bool validEntriesFound = false;
				// The second temporary file follows the same check-then-delete steps as the first;
				// a file that is not found is skipped.
				if (modDatabaseTools.FileExists(Globals.TemporaryFilesPath, Globals.TempFileValidEntriesSession, true, ref validEntriesFound))
				{
					File.Delete(Globals.TemporaryFilesPath + Globals.TempFileValidEntriesSession);
				}

				// Set in Load; cleared only when the dialog actually closes.
				Globals.s_calnevioSection = string.Empty;
			}

			this.Cursor = Cursors.Arrow;
			// Writing the value back is what actually cancels or allows the close.
			eventArgs.Cancel = Cancel;

		}

		private void txtLaboratoryCode_TextChanged(object eventSender, EventArgs eventArgs)
		{
			// Any change to the code box text marks the dialog modified, including text set by
			// code such as ResetConfig.
			SetModifStatus(true);
		}

		/// <summary>
		/// Runs only when both the original and the proposed names are non-empty, and compares them
		/// in upper case. A differing name either replaces an existing file, or, on OK, is adopted
		/// as the new original with its codes committed to the globals. Any refusal reverts the
		/// controls.
		/// </summary>
		private void GetConfigFileName()
		{
			string tempLaboratoryCode, tempCountryCode, theConfigurationFileTempName;
			bool found = false;

			this.Cursor = Cursors.WaitCursor;

			tempCountryCode = CountryCodeTextbox.Text;
			tempLaboratoryCode = LaboratoryCodeTextbox.Text.Trim();
			// The country code is taken as shown and the laboratory code is trimmed. For example,
			// "XX" and " ABC" give the name that MakeConfigFileName builds from "XX" and "ABC".
			if (!string.IsNullOrEmpty(tempCountryCode) && !string.IsNullOrEmpty(tempLaboratoryCode))
			{
				theConfigurationFileTempName = modConfigurationRoutines.MakeConfigFileName(tempCountryCode, tempLaboratoryCode);
			}
			else
			{
				theConfigurationFileTempName = string.Empty;
			}

			// If there is a change in configuration name copy the configuration file rename
			// the entries in the configuration file to conform to the new name
			if (Strings.Len(_originalConfigurationFile) > 0 && Strings.Len(theConfigurationFileTempName) > 0)
			{
				// The names are compared in upper case, so "labxx.abc" and "LABXX.ABC" count as
				// the same name and nothing happens.
				if ((TorroTec.String_Ext.NullSafeUpperInvariant(_originalConfigurationFile) ?? "") != (TorroTec.String_Ext.NullSafeUpperInvariant(theConfigurationFileTempName) ?? ""))
				{
					// config file name has changed
					if (modDatabaseTools.FileExists(Globals.s_applicationConfigPath, theConfigurationFileTempName, true, ref found))
					{
						// config file with new name already exists overwrite
						if (!TorroTec.FileHelper.ReplaceFile(Globals.s_applicationConfigPath, theConfigurationFileTempName, true))
						{
							// A refused replacement restores the controls and the shown name from
							// the globals.
							ResetConfig(ref theConfigurationFileTempName);
						}
					}
					else if (found)
					{
							// FileExists sets found through ref. When the call returns false but
							// sets found, the controls are restored as well.
							ResetConfig(ref theConfigurationFileTempName);
					}
					else
					{
						// question to see if to use new name
						switch (Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.DoYouWantToCreateANewConfigurationFile + "\r\n" + _originalConfigurationFile + " --> " + theConfigurationFileTempName, (MsgBoxStyle)((int)MsgBoxStyle.OkCancel + (int)MsgBoxStyle.Question), null))
						{
							case MsgBoxResult.Ok:
								// Only the codes are committed here. The laboratory name and the
								// ConfigurationFile field are left for Save to write.
								Globals.Laboratory.CountryCode = tempCountryCode;
								Globals.Laboratory.LaboratoryCode = tempLaboratoryCode;

								_originalConfigurationFile = theConfigurationFileTempName;
								break;

							case MsgBoxResult.Cancel:
								ResetConfig(ref theConfigurationFileTempName);
								break;
						}
					}
				}
			}

			// The label ends up showing the latest candidate name. ResetConfig may have replaced
			// it with the name rebuilt from the globals, and it is empty when either code is
			// blank.
			ConfigurationFileLabel.Text = String.Format("{0}: {1}", TorroTec.TorroTec_Resources.Resources.ConfigurationFile, TorroTec.String_Ext.NullSafeUpperInvariant(theConfigurationFileTempName));
			this.Cursor = Cursors.Arrow;
		}
		/// <summary>
		/// Restores the controls from the last accepted codes in Globals.Laboratory. Setting the
		/// code text raises TextChanged and marks the dialog modified.
		/// </summary>
		private void ResetConfig(ref string theConfigurationFileTempName)
		{
			this.Cursor = Cursors.WaitCursor;

			// The country display is reset first. If that changes the selection,
			// SelectedValueChanged runs GetConfigFileName again, this time against the restored
			// codes.
			modConfigurationRoutines.SetCountryCodeDisplay(Globals.Laboratory.CountryCode, CountryNameComboBox);
			LaboratoryCodeTextbox.Text = Globals.Laboratory.LaboratoryCode;
			// The rebuilt name goes back to the caller through ref, so GetConfigFileName shows it
			// too.
			theConfigurationFileTempName = modConfigurationRoutines.MakeConfigFileName(Globals.Laboratory.CountryCode, Globals.Laboratory.LaboratoryCode);
			ConfigurationFileLabel.Text = String.Format("{0}: {1}", TorroTec.TorroTec_Resources.Resources.ConfigurationFile, TorroTec.String_Ext.NullSafeUpperInvariant(theConfigurationFileTempName));

			this.Cursor = Cursors.Arrow;
		}

		private void txtLaboratoryCode_KeyPress(object eventSender, KeyPressEventArgs eventArgs)
		{
			// The key is handled through its character code, so that 0 can mark a rejected key.
			int KeyAscii = Strings.Asc(eventArgs.KeyChar);

			// Check for invalid characters
			// invalid chars for filenames are: * ? : ; / \ | < > 
			// Period (.) is used to delimit the filename and is disallowed.
			if (Strings.InStr(".,*?;/\\|<>+=", Strings.Chr(KeyAscii).ToString(), Microsoft.VisualBasic.CompareMethod.Binary) != 0)
			{
				// The rejected characters are the ones in the string above: period, comma, *, ?,
				// ;, /, \, |, <, >, + and =.
				Interaction.MsgBox(TorroTec.TorroTec_Resources.Resources.YouHaveEnteredAnInvalidCharacter + "\r\n" + Strings.Chr(KeyAscii).ToString(), MsgBoxStyle.OkOnly);
				KeyAscii = 0;
			}

			// A rejected key becomes character 0, and Handled keeps it out of the box. An accepted
			// key is written back unchanged.
			eventArgs.KeyChar = Strings.Chr(KeyAscii);
			if (KeyAscii == 0)
				eventArgs.Handled = true;
		}

		private void txtLaboratoryCode_Leave(object eventSender, EventArgs eventArgs)
		{
			// Runs before the globals are updated, since it may reset the text boxes from them.
			// This handler then fills an empty institution list with the two-entry default.
			GetConfigFileName();
			// The name and code are written to the globals as typed, untrimmed, even if
			// GetConfigFileName has just restored the code box. SaveLaboratory later stores
			// trimmed values.
			Globals.Laboratory.LaboratoryName = LaboratoryNameTextbox.Text;
			Globals.Laboratory.LaboratoryCode = LaboratoryCodeTextbox.Text;
			// A null list, or one holding only slot 0, counts as empty. For example, a length-1
			// array is replaced by the three-slot default.
			if (Globals.s_institutions == null || Globals.s_institutions.Length <= 1)
				SetDefaultInstitutions();
		}

		private void txtLaboratoryName_TextChanged(object eventSender, EventArgs eventArgs)
		{
			SetModifStatus(true);
		}
		/// <summary>
		/// This only ever raises the flag: once it is true, a call with false leaves it true. Load
		/// and Save therefore clear the field directly.
		/// </summary>
		public void SetModifStatus(bool DataIsModifiedNewValue)
		{
			// this is "write once" only, so only really reset if currently false
			if (!_dataIsModified)
			{
				_dataIsModified = DataIsModifiedNewValue;
			}
		}

		private void txtLaboratoryName_Leave(object eventSender, EventArgs eventArgs)
		{
			// Same as leaving the code box, but without recomputing the file name, since the
			// laboratory name is not part of that name.
			Globals.Laboratory.LaboratoryName = LaboratoryNameTextbox.Text;
			Globals.Laboratory.LaboratoryCode = LaboratoryCodeTextbox.Text;
			if (Globals.s_institutions == null || Globals.s_institutions.Length <= 1)
				SetDefaultInstitutions();
		}

		// The two-entry default institution list, from the laboratory code and name boxes. Length 3:
		// slot 0 unused, slot 1 the laboratory itself, slot 2 the "oth" entry.
		private void SetDefaultInstitutions()
		{
			// A fresh array replaces any existing list. Its elements hold default CodeText values
			// until the two slots are filled.
			Globals.s_institutions = new TorroTec.CodeText[3];
			// The code and name are trimmed here, unlike the untrimmed copies written when the
			// boxes lose focus.
			Globals.s_institutions[1].Code = LaboratoryCodeTextbox.Text.Trim();
			Globals.s_institutions[1].Text = LaboratoryNameTextbox.Text.Trim();
			// The "oth" entry gives locations a catch-all institution besides the laboratory
			// itself.
			Globals.s_institutions[2].Code = "oth";
			Globals.s_institutions[2].Text = TorroTec.TorroTec_Resources.Resources.Other;
		}
	}
}
