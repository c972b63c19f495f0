/*
 * Lets the user pick a culture code for the application's messages and for each of eight content
 * areas, plus a short date format and a four-digit-year option, then stores and applies them. The
 * constructor fills every list. The Load handler selects the saved values and only then sets
 * Loaded, which switches on the Messages cascade and the date sample. Each language combo shows
 * its translated language name in the label stored in its Tag. OK writes the settings, applies the
 * culture when it differs, and reloads global and laboratory configuration. Cancel re-applies the
 * saved culture.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
	/// <summary>
	/// The nine language combos share one change handler, and the date combo and checkbox share
	/// another, so the behaviour per row comes from the combo's Tag and the Loaded flag rather than
	/// from separate handlers.
	/// </summary>
	internal class LanguageAndDates : FormTemplate
	{
		/// <summary>
		/// This container owns the ToolTip created in InitializeComponent, and Dispose releases it.
		/// </summary>
		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.ToolTip ToolTip1;
		public System.Windows.Forms.Button Cancel_Button;
		public System.Windows.Forms.Button OkButton;
		public System.Windows.Forms.ComboBox MessagesDropDown;
		public System.Windows.Forms.Label MessagesLangTranslated;
		public System.Windows.Forms.Label MessagesLabel;
		public System.Windows.Forms.ComboBox DataFieldsDropDown;
		public System.Windows.Forms.Label DataFieldsLangTranslated;
		public System.Windows.Forms.Label DataFieldsLabel;
		public System.Windows.Forms.ComboBox AntibioticsDropDown;
		public System.Windows.Forms.Label AntibioticsLangTranslated;
		public System.Windows.Forms.Label AntibioticsLabel;
		public System.Windows.Forms.ComboBox CountriesDropDown;
		public System.Windows.Forms.Label CountriesLangTranslated;
		public System.Windows.Forms.Label CountriesLabel;
		public System.Windows.Forms.ComboBox ExpertRulesDropDown;
		public System.Windows.Forms.Label ExpertRulesLangTranslated;
		public System.Windows.Forms.Label AlertsLabel;
		public System.Windows.Forms.ComboBox OrganismsDropDown;
		public System.Windows.Forms.Label OrganismsLangTranslated;
		public System.Windows.Forms.Label OrganismsLabel;
		public System.Windows.Forms.ComboBox SpecimensDropDown;
		public System.Windows.Forms.Label SpecimensLangTranslation;
		public System.Windows.Forms.Label SpecimensLabel;
		internal System.Windows.Forms.Label DateFormatLabel;
		internal System.Windows.Forms.ComboBox DateFormatComboBox;
		internal System.Windows.Forms.Label DateFormatExampleLabel;
		internal System.Windows.Forms.TabControl CultureSettingsTabContainer;
		internal System.Windows.Forms.TabPage LanguageSettingsTab;
		internal System.Windows.Forms.TabPage DateSettingsTab;
		internal System.Windows.Forms.CheckBox UseFourDigitYearCheckBox;
		public System.Windows.Forms.ComboBox CodeListsDropDown;
		public System.Windows.Forms.Label CodeListsLangTranslated;
		public System.Windows.Forms.Label CodeListsLabel;
		public System.Windows.Forms.ComboBox ReportsDropDown;
		public System.Windows.Forms.Label ReportsLangTranslated;
		public System.Windows.Forms.Label ReportsLabel;

		[System.Diagnostics.DebuggerNonUserCode]
		protected override void Dispose(bool Disposing)
		{
			// components is null until InitializeComponent runs, so the null check covers a form
			// disposed before that.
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
			this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.Cancel_Button = new System.Windows.Forms.Button();
			this.OkButton = new System.Windows.Forms.Button();
			this.DateFormatExampleLabel = new System.Windows.Forms.Label();
			this.DateFormatComboBox = new System.Windows.Forms.ComboBox();
			this.DateFormatLabel = new System.Windows.Forms.Label();
			this.SpecimensDropDown = new System.Windows.Forms.ComboBox();
			this.SpecimensLangTranslation = new System.Windows.Forms.Label();
			this.SpecimensLabel = new System.Windows.Forms.Label();
			this.OrganismsDropDown = new System.Windows.Forms.ComboBox();
			this.OrganismsLangTranslated = new System.Windows.Forms.Label();
			this.OrganismsLabel = new System.Windows.Forms.Label();
			this.ExpertRulesDropDown = new System.Windows.Forms.ComboBox();
			this.ExpertRulesLangTranslated = new System.Windows.Forms.Label();
			this.AlertsLabel = new System.Windows.Forms.Label();
			this.CountriesDropDown = new System.Windows.Forms.ComboBox();
			this.CountriesLangTranslated = new System.Windows.Forms.Label();
			this.CountriesLabel = new System.Windows.Forms.Label();
			this.AntibioticsDropDown = new System.Windows.Forms.ComboBox();
			this.AntibioticsLangTranslated = new System.Windows.Forms.Label();
			this.AntibioticsLabel = new System.Windows.Forms.Label();
			this.DataFieldsDropDown = new System.Windows.Forms.ComboBox();
			this.DataFieldsLangTranslated = new System.Windows.Forms.Label();
			this.DataFieldsLabel = new System.Windows.Forms.Label();
			this.MessagesDropDown = new System.Windows.Forms.ComboBox();
			this.MessagesLangTranslated = new System.Windows.Forms.Label();
			this.MessagesLabel = new System.Windows.Forms.Label();
			this.CultureSettingsTabContainer = new System.Windows.Forms.TabControl();
			this.LanguageSettingsTab = new System.Windows.Forms.TabPage();
			this.CodeListsDropDown = new System.Windows.Forms.ComboBox();
			this.CodeListsLangTranslated = new System.Windows.Forms.Label();
			this.CodeListsLabel = new System.Windows.Forms.Label();
			this.DateSettingsTab = new System.Windows.Forms.TabPage();
			this.UseFourDigitYearCheckBox = new System.Windows.Forms.CheckBox();
			this.ReportsDropDown = new System.Windows.Forms.ComboBox();
			this.ReportsLangTranslated = new System.Windows.Forms.Label();
			this.ReportsLabel = new System.Windows.Forms.Label();
			this.CultureSettingsTabContainer.SuspendLayout();
			this.LanguageSettingsTab.SuspendLayout();
			this.DateSettingsTab.SuspendLayout();
			this.SuspendLayout();
			//
			// Cancel_Button
			//
			this.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.Cancel_Button.BackColor = System.Drawing.SystemColors.Control;
			this.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default;
			this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.Cancel_Button.Font = this.Font;
			this.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText;
			this.Cancel_Button.Location = new System.Drawing.Point(467, 300);
			this.Cancel_Button.Name = "Cancel_Button";
			this.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.Cancel_Button.Size = new System.Drawing.Size(105, 23);
			this.Cancel_Button.TabIndex = 2;
			this.Cancel_Button.Text = "&Cancel";
			this.Cancel_Button.UseVisualStyleBackColor = true;
			this.Cancel_Button.Click += new System.EventHandler(this.DiscardChanges);
			//
			// OkButton
			//
			this.OkButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
			this.OkButton.BackColor = System.Drawing.SystemColors.Control;
			this.OkButton.Cursor = System.Windows.Forms.Cursors.Default;
			this.OkButton.Font = this.Font;
			this.OkButton.ForeColor = System.Drawing.SystemColors.ControlText;
			this.OkButton.Location = new System.Drawing.Point(356, 300);
			this.OkButton.Name = "OkButton";
			this.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.OkButton.Size = new System.Drawing.Size(105, 23);
			this.OkButton.TabIndex = 1;
			this.OkButton.Text = "&OK";
			this.OkButton.UseVisualStyleBackColor = true;
			this.OkButton.Click += new System.EventHandler(this.SaveChanges);
			//
			// DateFormatExampleLabel
			//
			this.DateFormatExampleLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.DateFormatExampleLabel.Location = new System.Drawing.Point(401, 9);
			this.DateFormatExampleLabel.Name = "DateFormatExampleLabel";
			this.DateFormatExampleLabel.Size = new System.Drawing.Size(150, 13);
			this.DateFormatExampleLabel.TabIndex = 35;
			this.DateFormatExampleLabel.Text = "[Date sample]";
			this.DateFormatExampleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			//
			// DateFormatComboBox
			//
			this.DateFormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.DateFormatComboBox.FormattingEnabled = true;
			this.DateFormatComboBox.Location = new System.Drawing.Point(175, 6);
			this.DateFormatComboBox.Name = "DateFormatComboBox";
			this.DateFormatComboBox.Size = new System.Drawing.Size(215, 21);
			this.DateFormatComboBox.TabIndex = 0;
			this.DateFormatComboBox.SelectedValueChanged += new System.EventHandler(this.DateFormatChanged);
			//
			// DateFormatLabel
			//
			this.DateFormatLabel.AutoSize = true;
			this.DateFormatLabel.Location = new System.Drawing.Point(6, 9);
			this.DateFormatLabel.Name = "DateFormatLabel";
			this.DateFormatLabel.Size = new System.Drawing.Size(62, 13);
			this.DateFormatLabel.TabIndex = 33;
			this.DateFormatLabel.Text = "Date format";
			//
			// SpecimensDropDown
			//
			this.SpecimensDropDown.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.SpecimensDropDown.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.SpecimensDropDown.BackColor = System.Drawing.SystemColors.Window;
			this.SpecimensDropDown.Cursor = System.Windows.Forms.Cursors.Default;
			this.SpecimensDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.SpecimensDropDown.Font = this.Font;
			this.SpecimensDropDown.ForeColor = System.Drawing.SystemColors.WindowText;
			this.SpecimensDropDown.Location = new System.Drawing.Point(181, 36);
			this.SpecimensDropDown.Name = "SpecimensDropDown";
			this.SpecimensDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.SpecimensDropDown.Size = new System.Drawing.Size(215, 21);
			this.SpecimensDropDown.TabIndex = 1;
			this.SpecimensDropDown.SelectedValueChanged += new System.EventHandler(this.LanguageOptionChanged);
			//
			// SpecimensLangTranslation
			//
			this.SpecimensLangTranslation.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.SpecimensLangTranslation.BackColor = System.Drawing.SystemColors.Window;
			this.SpecimensLangTranslation.Cursor = System.Windows.Forms.Cursors.Default;
			this.SpecimensLangTranslation.Font = this.Font;
			this.SpecimensLangTranslation.ForeColor = System.Drawing.SystemColors.ControlText;
			this.SpecimensLangTranslation.Location = new System.Drawing.Point(413, 39);
			this.SpecimensLangTranslation.Name = "SpecimensLangTranslation";
			this.SpecimensLangTranslation.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.SpecimensLangTranslation.Size = new System.Drawing.Size(138, 16);
			this.SpecimensLangTranslation.TabIndex = 31;
			this.SpecimensLangTranslation.Text = "Specimens lang";
			//
			// SpecimensLabel
			//
			this.SpecimensLabel.BackColor = System.Drawing.SystemColors.Window;
			this.SpecimensLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.SpecimensLabel.Font = this.Font;
			this.SpecimensLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.SpecimensLabel.Location = new System.Drawing.Point(6, 39);
			this.SpecimensLabel.Name = "SpecimensLabel";
			this.SpecimensLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.SpecimensLabel.Size = new System.Drawing.Size(169, 16);
			this.SpecimensLabel.TabIndex = 29;
			this.SpecimensLabel.Text = "Specimen type";
			//
			// OrganismsDropDown
			//
			this.OrganismsDropDown.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.OrganismsDropDown.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.OrganismsDropDown.BackColor = System.Drawing.SystemColors.Window;
			this.OrganismsDropDown.Cursor = System.Windows.Forms.Cursors.Default;
			this.OrganismsDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.OrganismsDropDown.Font = this.Font;
			this.OrganismsDropDown.ForeColor = System.Drawing.SystemColors.WindowText;
			this.OrganismsDropDown.Location = new System.Drawing.Point(181, 171);
			this.OrganismsDropDown.Name = "OrganismsDropDown";
			this.OrganismsDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.OrganismsDropDown.Size = new System.Drawing.Size(215, 21);
			this.OrganismsDropDown.TabIndex = 6;
			this.OrganismsDropDown.SelectedValueChanged += new System.EventHandler(this.LanguageOptionChanged);
			//
			// OrganismsLangTranslated
			//
			this.OrganismsLangTranslated.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.OrganismsLangTranslated.BackColor = System.Drawing.SystemColors.Window;
			this.OrganismsLangTranslated.Cursor = System.Windows.Forms.Cursors.Default;
			this.OrganismsLangTranslated.Font = this.Font;
			this.OrganismsLangTranslated.ForeColor = System.Drawing.SystemColors.ControlText;
			this.OrganismsLangTranslated.Location = new System.Drawing.Point(413, 174);
			this.OrganismsLangTranslated.Name = "OrganismsLangTranslated";
			this.OrganismsLangTranslated.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.OrganismsLangTranslated.Size = new System.Drawing.Size(138, 16);
			this.OrganismsLangTranslated.TabIndex = 28;
			this.OrganismsLangTranslated.Text = "Organisms lang";
			//
			// OrganismsLabel
			//
			this.OrganismsLabel.BackColor = System.Drawing.SystemColors.Window;
			this.OrganismsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.OrganismsLabel.Font = this.Font;
			this.OrganismsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.OrganismsLabel.Location = new System.Drawing.Point(6, 174);
			this.OrganismsLabel.Name = "OrganismsLabel";
			this.OrganismsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.OrganismsLabel.Size = new System.Drawing.Size(169, 16);
			this.OrganismsLabel.TabIndex = 26;
			this.OrganismsLabel.Text = "Organisms";
			//
			// ExpertRulesDropDown
			//
			this.ExpertRulesDropDown.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.ExpertRulesDropDown.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.ExpertRulesDropDown.BackColor = System.Drawing.SystemColors.Window;
			this.ExpertRulesDropDown.Cursor = System.Windows.Forms.Cursors.Default;
			this.ExpertRulesDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ExpertRulesDropDown.Font = this.Font;
			this.ExpertRulesDropDown.ForeColor = System.Drawing.SystemColors.WindowText;
			this.ExpertRulesDropDown.Location = new System.Drawing.Point(181, 144);
			this.ExpertRulesDropDown.Name = "ExpertRulesDropDown";
			this.ExpertRulesDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ExpertRulesDropDown.Size = new System.Drawing.Size(215, 21);
			this.ExpertRulesDropDown.TabIndex = 5;
			this.ExpertRulesDropDown.SelectedValueChanged += new System.EventHandler(this.LanguageOptionChanged);
			//
			// ExpertRulesLangTranslated
			//
			this.ExpertRulesLangTranslated.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.ExpertRulesLangTranslated.BackColor = System.Drawing.SystemColors.Window;
			this.ExpertRulesLangTranslated.Cursor = System.Windows.Forms.Cursors.Default;
			this.ExpertRulesLangTranslated.Font = this.Font;
			this.ExpertRulesLangTranslated.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ExpertRulesLangTranslated.Location = new System.Drawing.Point(413, 147);
			this.ExpertRulesLangTranslated.Name = "ExpertRulesLangTranslated";
			this.ExpertRulesLangTranslated.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ExpertRulesLangTranslated.Size = new System.Drawing.Size(138, 16);
			this.ExpertRulesLangTranslated.TabIndex = 25;
			this.ExpertRulesLangTranslated.Text = "Expert rules lang";
			//
			// AlertsLabel
			//
			this.AlertsLabel.BackColor = System.Drawing.SystemColors.Window;
			this.AlertsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.AlertsLabel.Font = this.Font;
			this.AlertsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.AlertsLabel.Location = new System.Drawing.Point(6, 147);
			this.AlertsLabel.Name = "AlertsLabel";
			this.AlertsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.AlertsLabel.Size = new System.Drawing.Size(169, 16);
			this.AlertsLabel.TabIndex = 23;
			this.AlertsLabel.Text = "Alerts";
			//
			// CountriesDropDown
			//
			this.CountriesDropDown.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.CountriesDropDown.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.CountriesDropDown.BackColor = System.Drawing.SystemColors.Window;
			this.CountriesDropDown.Cursor = System.Windows.Forms.Cursors.Default;
			this.CountriesDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.CountriesDropDown.Font = this.Font;
			this.CountriesDropDown.ForeColor = System.Drawing.SystemColors.WindowText;
			this.CountriesDropDown.Location = new System.Drawing.Point(181, 117);
			this.CountriesDropDown.Name = "CountriesDropDown";
			this.CountriesDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.CountriesDropDown.Size = new System.Drawing.Size(215, 21);
			this.CountriesDropDown.TabIndex = 4;
			this.CountriesDropDown.SelectedValueChanged += new System.EventHandler(this.LanguageOptionChanged);
			//
			// CountriesLangTranslated
			//
			this.CountriesLangTranslated.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.CountriesLangTranslated.BackColor = System.Drawing.SystemColors.Window;
			this.CountriesLangTranslated.Cursor = System.Windows.Forms.Cursors.Default;
			this.CountriesLangTranslated.Font = this.Font;
			this.CountriesLangTranslated.ForeColor = System.Drawing.SystemColors.ControlText;
			this.CountriesLangTranslated.Location = new System.Drawing.Point(413, 120);
			this.CountriesLangTranslated.Name = "CountriesLangTranslated";
			this.CountriesLangTranslated.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.CountriesLangTranslated.Size = new System.Drawing.Size(138, 16);
			this.CountriesLangTranslated.TabIndex = 22;
			this.CountriesLangTranslated.Text = "Countries lang";
			//
			// CountriesLabel
			//
			this.CountriesLabel.BackColor = System.Drawing.SystemColors.Window;
			this.CountriesLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.CountriesLabel.Font = this.Font;
			this.CountriesLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.CountriesLabel.Location = new System.Drawing.Point(6, 120);
			this.CountriesLabel.Name = "CountriesLabel";
			this.CountriesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.CountriesLabel.Size = new System.Drawing.Size(169, 16);
			this.CountriesLabel.TabIndex = 20;
			this.CountriesLabel.Text = "Countries";
			//
			// AntibioticsDropDown
			//
			this.AntibioticsDropDown.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.AntibioticsDropDown.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.AntibioticsDropDown.BackColor = System.Drawing.SystemColors.Window;
			this.AntibioticsDropDown.Cursor = System.Windows.Forms.Cursors.Default;
			this.AntibioticsDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.AntibioticsDropDown.Font = this.Font;
			this.AntibioticsDropDown.ForeColor = System.Drawing.SystemColors.WindowText;
			this.AntibioticsDropDown.Location = new System.Drawing.Point(181, 90);
			this.AntibioticsDropDown.Name = "AntibioticsDropDown";
			this.AntibioticsDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.AntibioticsDropDown.Size = new System.Drawing.Size(215, 21);
			this.AntibioticsDropDown.TabIndex = 3;
			this.AntibioticsDropDown.SelectedValueChanged += new System.EventHandler(this.LanguageOptionChanged);
			//
			// AntibioticsLangTranslated
			//
			this.AntibioticsLangTranslated.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.AntibioticsLangTranslated.BackColor = System.Drawing.SystemColors.Window;
			this.AntibioticsLangTranslated.Cursor = System.Windows.Forms.Cursors.Default;
			this.AntibioticsLangTranslated.Font = this.Font;
			this.AntibioticsLangTranslated.ForeColor = System.Drawing.SystemColors.ControlText;
			this.AntibioticsLangTranslated.Location = new System.Drawing.Point(413, 93);
			this.AntibioticsLangTranslated.Name = "AntibioticsLangTranslated";
			this.AntibioticsLangTranslated.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.AntibioticsLangTranslated.Size = new System.Drawing.Size(138, 16);
			this.AntibioticsLangTranslated.TabIndex = 19;
			this.AntibioticsLangTranslated.Text = "Abx lang";
			//
			// AntibioticsLabel
			//
			this.AntibioticsLabel.BackColor = System.Drawing.SystemColors.Window;
			this.AntibioticsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.AntibioticsLabel.Font = this.Font;
			this.AntibioticsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.AntibioticsLabel.Location = new System.Drawing.Point(6, 93);
			this.AntibioticsLabel.Name = "AntibioticsLabel";
			this.AntibioticsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.AntibioticsLabel.Size = new System.Drawing.Size(169, 16);
			this.AntibioticsLabel.TabIndex = 17;
			this.AntibioticsLabel.Text = "Antibiotics";
			//
			// DataFieldsDropDown
			//
			this.DataFieldsDropDown.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.DataFieldsDropDown.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.DataFieldsDropDown.BackColor = System.Drawing.SystemColors.Window;
			this.DataFieldsDropDown.Cursor = System.Windows.Forms.Cursors.Default;
			this.DataFieldsDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.DataFieldsDropDown.Font = this.Font;
			this.DataFieldsDropDown.ForeColor = System.Drawing.SystemColors.WindowText;
			this.DataFieldsDropDown.Location = new System.Drawing.Point(181, 63);
			this.DataFieldsDropDown.Name = "DataFieldsDropDown";
			this.DataFieldsDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.DataFieldsDropDown.Size = new System.Drawing.Size(215, 21);
			this.DataFieldsDropDown.TabIndex = 2;
			this.DataFieldsDropDown.SelectedValueChanged += new System.EventHandler(this.LanguageOptionChanged);
			//
			// DataFieldsLangTranslated
			//
			this.DataFieldsLangTranslated.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.DataFieldsLangTranslated.BackColor = System.Drawing.SystemColors.Window;
			this.DataFieldsLangTranslated.Cursor = System.Windows.Forms.Cursors.Default;
			this.DataFieldsLangTranslated.Font = this.Font;
			this.DataFieldsLangTranslated.ForeColor = System.Drawing.SystemColors.ControlText;
			this.DataFieldsLangTranslated.Location = new System.Drawing.Point(413, 66);
			this.DataFieldsLangTranslated.Name = "DataFieldsLangTranslated";
			this.DataFieldsLangTranslated.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.DataFieldsLangTranslated.Size = new System.Drawing.Size(138, 16);
			this.DataFieldsLangTranslated.TabIndex = 16;
			this.DataFieldsLangTranslated.Text = "Data fields lang";
			//
			// DataFieldsLabel
			//
			this.DataFieldsLabel.BackColor = System.Drawing.SystemColors.Window;
			this.DataFieldsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.DataFieldsLabel.Font = this.Font;
			this.DataFieldsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.DataFieldsLabel.Location = new System.Drawing.Point(6, 66);
			this.DataFieldsLabel.Name = "DataFieldsLabel";
			this.DataFieldsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.DataFieldsLabel.Size = new System.Drawing.Size(169, 16);
			this.DataFieldsLabel.TabIndex = 14;
			this.DataFieldsLabel.Text = "Data fields";
			//
			// MessagesDropDown
			//
			this.MessagesDropDown.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.MessagesDropDown.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.MessagesDropDown.BackColor = System.Drawing.SystemColors.Window;
			this.MessagesDropDown.Cursor = System.Windows.Forms.Cursors.Default;
			this.MessagesDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.MessagesDropDown.Font = this.Font;
			this.MessagesDropDown.ForeColor = System.Drawing.SystemColors.WindowText;
			this.MessagesDropDown.Location = new System.Drawing.Point(181, 9);
			this.MessagesDropDown.Name = "MessagesDropDown";
			this.MessagesDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.MessagesDropDown.Size = new System.Drawing.Size(215, 21);
			this.MessagesDropDown.TabIndex = 0;
			this.MessagesDropDown.SelectedValueChanged += new System.EventHandler(this.LanguageOptionChanged);
			//
			// MessagesLangTranslated
			//
			this.MessagesLangTranslated.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.MessagesLangTranslated.BackColor = System.Drawing.SystemColors.Window;
			this.MessagesLangTranslated.Cursor = System.Windows.Forms.Cursors.Default;
			this.MessagesLangTranslated.Font = this.Font;
			this.MessagesLangTranslated.ForeColor = System.Drawing.SystemColors.ControlText;
			this.MessagesLangTranslated.Location = new System.Drawing.Point(413, 12);
			this.MessagesLangTranslated.Name = "MessagesLangTranslated";
			this.MessagesLangTranslated.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.MessagesLangTranslated.Size = new System.Drawing.Size(138, 16);
			this.MessagesLangTranslated.TabIndex = 13;
			this.MessagesLangTranslated.Text = "Msg lang";
			//
			// MessagesLabel
			//
			this.MessagesLabel.BackColor = System.Drawing.SystemColors.Window;
			this.MessagesLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.MessagesLabel.Font = this.Font;
			this.MessagesLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.MessagesLabel.Location = new System.Drawing.Point(6, 12);
			this.MessagesLabel.Name = "MessagesLabel";
			this.MessagesLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.MessagesLabel.Size = new System.Drawing.Size(169, 16);
			this.MessagesLabel.TabIndex = 1;
			this.MessagesLabel.Text = "Messages";
			//
			// CultureSettingsTabContainer
			//
			this.CultureSettingsTabContainer.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
			this.CultureSettingsTabContainer.Controls.Add(this.LanguageSettingsTab);
			this.CultureSettingsTabContainer.Controls.Add(this.DateSettingsTab);
			this.CultureSettingsTabContainer.Location = new System.Drawing.Point(12, 12);
			this.CultureSettingsTabContainer.Name = "CultureSettingsTabContainer";
			this.CultureSettingsTabContainer.SelectedIndex = 0;
			this.CultureSettingsTabContainer.Size = new System.Drawing.Size(565, 282);
			this.CultureSettingsTabContainer.TabIndex = 0;
			//
			// LanguageSettingsTab
			//
			this.LanguageSettingsTab.Controls.Add(this.ReportsDropDown);
			this.LanguageSettingsTab.Controls.Add(this.ReportsLangTranslated);
			this.LanguageSettingsTab.Controls.Add(this.ReportsLabel);
			this.LanguageSettingsTab.Controls.Add(this.CodeListsDropDown);
			this.LanguageSettingsTab.Controls.Add(this.CodeListsLangTranslated);
			this.LanguageSettingsTab.Controls.Add(this.CodeListsLabel);
			this.LanguageSettingsTab.Controls.Add(this.SpecimensDropDown);
			this.LanguageSettingsTab.Controls.Add(this.MessagesDropDown);
			this.LanguageSettingsTab.Controls.Add(this.SpecimensLangTranslation);
			this.LanguageSettingsTab.Controls.Add(this.MessagesLabel);
			this.LanguageSettingsTab.Controls.Add(this.SpecimensLabel);
			this.LanguageSettingsTab.Controls.Add(this.MessagesLangTranslated);
			this.LanguageSettingsTab.Controls.Add(this.OrganismsDropDown);
			this.LanguageSettingsTab.Controls.Add(this.DataFieldsLabel);
			this.LanguageSettingsTab.Controls.Add(this.OrganismsLangTranslated);
			this.LanguageSettingsTab.Controls.Add(this.DataFieldsLangTranslated);
			this.LanguageSettingsTab.Controls.Add(this.OrganismsLabel);
			this.LanguageSettingsTab.Controls.Add(this.DataFieldsDropDown);
			this.LanguageSettingsTab.Controls.Add(this.ExpertRulesDropDown);
			this.LanguageSettingsTab.Controls.Add(this.AntibioticsLabel);
			this.LanguageSettingsTab.Controls.Add(this.ExpertRulesLangTranslated);
			this.LanguageSettingsTab.Controls.Add(this.AntibioticsLangTranslated);
			this.LanguageSettingsTab.Controls.Add(this.AlertsLabel);
			this.LanguageSettingsTab.Controls.Add(this.AntibioticsDropDown);
			this.LanguageSettingsTab.Controls.Add(this.CountriesDropDown);
			this.LanguageSettingsTab.Controls.Add(this.CountriesLabel);
			this.LanguageSettingsTab.Controls.Add(this.CountriesLangTranslated);
			this.LanguageSettingsTab.Location = new System.Drawing.Point(4, 22);
			this.LanguageSettingsTab.Name = "LanguageSettingsTab";
			this.LanguageSettingsTab.Padding = new System.Windows.Forms.Padding(3);
			this.LanguageSettingsTab.Size = new System.Drawing.Size(557, 256);
			this.LanguageSettingsTab.TabIndex = 0;
			this.LanguageSettingsTab.Text = "Language";
			this.LanguageSettingsTab.UseVisualStyleBackColor = true;
			//
			// CodeListsDropDown
			//
			this.CodeListsDropDown.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.CodeListsDropDown.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.CodeListsDropDown.BackColor = System.Drawing.SystemColors.Window;
			this.CodeListsDropDown.Cursor = System.Windows.Forms.Cursors.Default;
			this.CodeListsDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.CodeListsDropDown.Font = this.Font;
			this.CodeListsDropDown.ForeColor = System.Drawing.SystemColors.WindowText;
			this.CodeListsDropDown.Location = new System.Drawing.Point(181, 198);
			this.CodeListsDropDown.Name = "CodeListsDropDown";
			this.CodeListsDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.CodeListsDropDown.Size = new System.Drawing.Size(215, 21);
			this.CodeListsDropDown.TabIndex = 32;
			this.CodeListsDropDown.SelectedValueChanged += new System.EventHandler(this.LanguageOptionChanged);
			//
			// CodeListsLangTranslated
			//
			this.CodeListsLangTranslated.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.CodeListsLangTranslated.BackColor = System.Drawing.SystemColors.Window;
			this.CodeListsLangTranslated.Cursor = System.Windows.Forms.Cursors.Default;
			this.CodeListsLangTranslated.Font = this.Font;
			this.CodeListsLangTranslated.ForeColor = System.Drawing.SystemColors.ControlText;
			this.CodeListsLangTranslated.Location = new System.Drawing.Point(413, 201);
			this.CodeListsLangTranslated.Name = "CodeListsLangTranslated";
			this.CodeListsLangTranslated.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.CodeListsLangTranslated.Size = new System.Drawing.Size(138, 16);
			this.CodeListsLangTranslated.TabIndex = 34;
			this.CodeListsLangTranslated.Text = "Code list lang";
			//
			// CodeListsLabel
			//
			this.CodeListsLabel.BackColor = System.Drawing.SystemColors.Window;
			this.CodeListsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.CodeListsLabel.Font = this.Font;
			this.CodeListsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.CodeListsLabel.Location = new System.Drawing.Point(6, 201);
			this.CodeListsLabel.Name = "CodeListsLabel";
			this.CodeListsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.CodeListsLabel.Size = new System.Drawing.Size(169, 16);
			this.CodeListsLabel.TabIndex = 33;
			this.CodeListsLabel.Text = "Code lists";
			//
			// DateSettingsTab
			//
			this.DateSettingsTab.Controls.Add(this.UseFourDigitYearCheckBox);
			this.DateSettingsTab.Controls.Add(this.DateFormatExampleLabel);
			this.DateSettingsTab.Controls.Add(this.DateFormatComboBox);
			this.DateSettingsTab.Controls.Add(this.DateFormatLabel);
			this.DateSettingsTab.Location = new System.Drawing.Point(4, 22);
			this.DateSettingsTab.Name = "DateSettingsTab";
			this.DateSettingsTab.Padding = new System.Windows.Forms.Padding(3);
			this.DateSettingsTab.Size = new System.Drawing.Size(557, 230);
			this.DateSettingsTab.TabIndex = 1;
			this.DateSettingsTab.Text = "Dates";
			this.DateSettingsTab.UseVisualStyleBackColor = true;
			//
			// UseFourDigitYearCheckBox
			//
			this.UseFourDigitYearCheckBox.AutoSize = true;
			this.UseFourDigitYearCheckBox.Checked = true;
			this.UseFourDigitYearCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
			this.UseFourDigitYearCheckBox.Location = new System.Drawing.Point(175, 33);
			this.UseFourDigitYearCheckBox.Name = "UseFourDigitYearCheckBox";
			this.UseFourDigitYearCheckBox.Size = new System.Drawing.Size(111, 17);
			this.UseFourDigitYearCheckBox.TabIndex = 36;
			this.UseFourDigitYearCheckBox.Text = "Use four-digit year";
			this.UseFourDigitYearCheckBox.UseVisualStyleBackColor = true;
			this.UseFourDigitYearCheckBox.CheckedChanged += new System.EventHandler(this.DateFormatChanged);
			//
			// ReportsDropDown
			//
			this.ReportsDropDown.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
			this.ReportsDropDown.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
			this.ReportsDropDown.BackColor = System.Drawing.SystemColors.Window;
			this.ReportsDropDown.Cursor = System.Windows.Forms.Cursors.Default;
			this.ReportsDropDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.ReportsDropDown.Font = this.Font;
			this.ReportsDropDown.ForeColor = System.Drawing.SystemColors.WindowText;
			this.ReportsDropDown.Location = new System.Drawing.Point(181, 225);
			this.ReportsDropDown.Name = "ReportsDropDown";
			this.ReportsDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ReportsDropDown.Size = new System.Drawing.Size(215, 21);
			this.ReportsDropDown.TabIndex = 35;
			this.ReportsDropDown.SelectedValueChanged += new System.EventHandler(this.LanguageOptionChanged);
			//
			// ReportsLangTranslated
			//
			this.ReportsLangTranslated.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.ReportsLangTranslated.BackColor = System.Drawing.SystemColors.Window;
			this.ReportsLangTranslated.Cursor = System.Windows.Forms.Cursors.Default;
			this.ReportsLangTranslated.Font = this.Font;
			this.ReportsLangTranslated.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ReportsLangTranslated.Location = new System.Drawing.Point(413, 228);
			this.ReportsLangTranslated.Name = "ReportsLangTranslated";
			this.ReportsLangTranslated.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ReportsLangTranslated.Size = new System.Drawing.Size(138, 16);
			this.ReportsLangTranslated.TabIndex = 37;
			this.ReportsLangTranslated.Text = "Reports lang";
			//
			// ReportsLabel
			//
			this.ReportsLabel.BackColor = System.Drawing.SystemColors.Window;
			this.ReportsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			this.ReportsLabel.Font = this.Font;
			this.ReportsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ReportsLabel.Location = new System.Drawing.Point(6, 228);
			this.ReportsLabel.Name = "ReportsLabel";
			this.ReportsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			this.ReportsLabel.Size = new System.Drawing.Size(169, 16);
			this.ReportsLabel.TabIndex = 36;
			this.ReportsLabel.Text = "Reports";
			//
			// LanguageAndDates
			//
			this.AcceptButton = this.OkButton;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.CancelButton = this.Cancel_Button;
			this.ClientSize = new System.Drawing.Size(584, 328);
			this.Controls.Add(this.CultureSettingsTabContainer);
			this.Controls.Add(this.Cancel_Button);
			this.Controls.Add(this.OkButton);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.Font = this.Font;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.Location = new System.Drawing.Point(11, 30);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(600, 367);
			this.Name = "LanguageAndDates";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Language and dates";
			this.CultureSettingsTabContainer.ResumeLayout(false);
			this.LanguageSettingsTab.ResumeLayout(false);
			this.DateSettingsTab.ResumeLayout(false);
			this.DateSettingsTab.PerformLayout();
			this.Load += new System.EventHandler(this.SelectInitialValues);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// InitializeComponent must run first because every later step binds data to controls it
		/// creates.
		/// </summary>
		public LanguageAndDates() : base()
		{
			InitializeComponent();

			// The Messages list offers only installed languages, sorted by key. Each item is (key,
			// culture code).
			Tuple<string, string>[] messagesLanguages =
				InstalledLanguages
				.OrderBy(k => k.Key)
				.Select(k => new Tuple<string, string>(k.Key, k.Value.Item1))
				.ToArray();

			// Reading InstalledLanguages here triggers the one-time folder scan that filters the
			// supported list.
			InitializeLanguageDropDown(MessagesDropDown, MessagesLangTranslated, messagesLanguages);

			// The content areas may use any supported language, even one without static
			// translations installed.
			Tuple<string, string>[] allLanguages =
				SupportedLanguages.GenerateLanguageInfo()
				.OrderBy(k => k.Key)
				.Select(k => new Tuple<string, string>(k.Key, k.Value.Item1))
				.ToArray();

			// The same array is passed to all eight areas, and InitializeLanguageDropDown clones
			// it per combo.
			InitializeLanguageDropDown(SpecimensDropDown, SpecimensLangTranslation, allLanguages);
			InitializeLanguageDropDown(DataFieldsDropDown, DataFieldsLangTranslated, allLanguages);
			InitializeLanguageDropDown(AntibioticsDropDown, AntibioticsLangTranslated, allLanguages);
			InitializeLanguageDropDown(CountriesDropDown, CountriesLangTranslated, allLanguages);
			InitializeLanguageDropDown(ExpertRulesDropDown, ExpertRulesLangTranslated, allLanguages);
			InitializeLanguageDropDown(OrganismsDropDown, OrganismsLangTranslated, allLanguages);
			InitializeLanguageDropDown(CodeListsDropDown, CodeListsLangTranslated, allLanguages);
			InitializeLanguageDropDown(ReportsDropDown, ReportsLangTranslated, allLanguages);

			// Binding raises selection events on this combo, and DateFormatChanged ignores them
			// while Loaded is false.
			DateFormatComboBox.DataSource = DateFormatStrings.CALNEVIO_AvailableDateFormats();
			DateFormatComboBox.DisplayMember = DateFormatStrings.DisplayColumnName;
			DateFormatComboBox.ValueMember = DateFormatStrings.ValueColumnName;
		}

		/// <summary>
		/// This runs on the form's Load event, after the constructor has bound every list, so
		/// SelectedValue can find the saved codes among the bound items.
		/// </summary>
		private void SelectInitialValues(System.Object eventSender, System.EventArgs eventArgs)
		{
			MessagesDropDown.SelectedValue = CALNEVIO.Properties.Settings.Default.MessagesCultureCode;
			SpecimensDropDown.SelectedValue = CALNEVIO.Properties.Settings.Default.SpecimensCultureCode;
			DataFieldsDropDown.SelectedValue = CALNEVIO.Properties.Settings.Default.DataFieldsCultureCode;
			AntibioticsDropDown.SelectedValue = CALNEVIO.Properties.Settings.Default.AntibioticsCultureCode;
			CountriesDropDown.SelectedValue = CALNEVIO.Properties.Settings.Default.CountriesCultureCode;
			ExpertRulesDropDown.SelectedValue = CALNEVIO.Properties.Settings.Default.ExpertRulesCultureCode;
			OrganismsDropDown.SelectedValue = CALNEVIO.Properties.Settings.Default.OrganismsCultureCode;
			CodeListsDropDown.SelectedValue = CALNEVIO.Properties.Settings.Default.CodeListsCultureCode;
			ReportsDropDown.SelectedValue = CALNEVIO.Properties.Settings.Default.ReportsCultureCode;

			DateFormatComboBox.SelectedValue = CALNEVIO.Properties.Settings.Default.DefaultDateFormat;
			// Setting Checked may raise CheckedChanged, which is ignored at this point for the
			// same reason as the combo assignments above.
			UseFourDigitYearCheckBox.Checked = CALNEVIO.Properties.Settings.Default.DateFormatFourDigitYear;

			// Loaded is set only after every saved value is assigned. Set earlier, the Messages
			// assignment would cascade and overwrite each area's saved language.
			Loaded = true;
			// The date sample is drawn here explicitly because DateFormatChanged ignored every
			// change made before Loaded was set.
			DateFormatChanged(DateFormatComboBox, eventArgs);
		}

		/// <summary>
		/// Translates form under current language.
		/// </summary>
		override protected void ApplyTranslations()
		{
			// Only fixed captions are set from resources here. The per-area language labels are
			// filled by LanguageOptionChanged instead, and ChangeLanguage calls this method after
			// switching culture.
			Text = TorroTec_Resources.Resources.LanguageAndDates;
			Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
			OkButton.Text = TorroTec_Resources.Resources.OK1;
			MessagesLabel.Text = TorroTec_Resources.Resources.Messages;
			SpecimensLabel.Text = TorroTec_Resources.Resources.SpecimenType;
			DataFieldsLabel.Text = TorroTec_Resources.Resources.DataFields;
			AntibioticsLabel.Text = TorroTec_Resources.Resources.Antibiotics;
			// The "&" is removed because the label would otherwise treat it as an access-key
			// marker.
			CountriesLabel.Text = TorroTec_Resources.Resources.Countries1.Replace("&", string.Empty);  //Remove "&"
			AlertsLabel.Text = TorroTec_Resources.Resources.Alerts;
			OrganismsLabel.Text = TorroTec_Resources.Resources.Organisms;
			CodeListsLabel.Text = TorroTec_Resources.Resources.CodeList1.Replace("&", string.Empty);  //Remove "&"
			ReportsLabel.Text = TorroTec_Resources.Resources.Reports;
			DateFormatLabel.Text = TorroTec_Resources.Resources.DateFormat;
			LanguageSettingsTab.Text = TorroTec_Resources.Resources.Language;
			DateSettingsTab.Text = TorroTec_Resources.Resources.Dates;

			// Before loading, the designer placeholder texts are cleared. LanguageOptionChanged
			// fills them once a value is selected.
			if (!Loaded)
			{
				MessagesLangTranslated.Text = string.Empty;
				SpecimensLangTranslation.Text = string.Empty;
				DataFieldsLangTranslated.Text = string.Empty;
				AntibioticsLangTranslated.Text = string.Empty;
				CountriesLangTranslated.Text = string.Empty;
				ExpertRulesLangTranslated.Text = string.Empty;
				OrganismsLangTranslated.Text = string.Empty;
				CodeListsLangTranslated.Text = string.Empty;
				ReportsLangTranslated.Text = string.Empty;
			}
		}

		/// <summary>
		/// Loaded stays false through construction and the first Load assignments, and becomes true
		/// only at the end of SelectInitialValues. It gates the Messages cascade, the date sample,
		/// and the clearing of language labels in ApplyTranslations.
		/// </summary>
		private bool Loaded { get; set; }
		/// <summary>
		/// This is read once at construction so that SaveChanges can detect a change in direction.
		/// </summary>
		private RightToLeft InitialRightToLeftState { get; set; } = FormTemplate.Global_RightToLeft;
		/// <summary>
		/// This field is null until InstalledLanguages is first read.
		/// </summary>
		private Dictionary<string, Tuple<string, string>> _installedLanguagedDict;
		/// <summary>
		/// This is the full list used to look up a translated language name from a culture code.
		/// </summary>
		private Dictionary<string, Tuple<string, string>> AllLanguages { get; set; } = SupportedLanguages.GenerateLanguageInfo();
		/// <summary>
		/// In each entry the key is the display name shown in the combos, Item1 is the culture
		/// code, and Item2 is the translated language name.
		/// </summary>
		private Dictionary<string, Tuple<string, string>> InstalledLanguages
		{
			get
			{
				// The list is built lazily, on first use, and then cached for the life of the
				// form.
				if (_installedLanguagedDict == null)
				{
					DetermineInstalledLanguages();
				}

				return _installedLanguagedDict;
			}
		}

		private void DetermineInstalledLanguages()
		{
			// A fresh dictionary is generated so that removals here do not touch AllLanguages.
			_installedLanguagedDict = SupportedLanguages.GenerateLanguageInfo();

			//Remove languages without a static translations folder created (Neutral excluded from directory collection)
			foreach (KeyValuePair<string, Tuple<string, string>> language in _installedLanguagedDict.ToArray())
			{
				// The default culture is always kept, even without a folder.
				if ((language.Value.Item1 ?? "") != (StaticTranslations.DefaultCultureCode ?? "") &&
				!Directory.Exists(Globals.s_applicationLanguagePath + @"Static translations\" + language.Value.Item1))
				{
					// Removing inside the loop works because the loop walks a ToArray snapshot;
					// removing while enumerating the dictionary itself would throw.
					_installedLanguagedDict.Remove(language.Key);
				}
			}
		}

		/// <summary>
		/// This binds a language list to one combo and links the combo to the label that shows the
		/// chosen language's translated name.
		/// </summary>
		private void InitializeLanguageDropDown(ComboBox dropDown, Label translationLabel, Tuple<string, string>[] languages)
		{
			//Allows actions to find the corresponding label for the language dropdown
			dropDown.Tag = translationLabel;

			// Each combo gets its own copy of the array because combos bound to the same list
			// instance share one selection position, so changing one would move all the others.
			dropDown.DataSource = languages.Clone();
			// Item1 is the dictionary key, which the user sees. Item2 is the culture code, which
			// SelectedValue returns and which the settings store.
			dropDown.DisplayMember = nameof(Tuple<string, string>.Item1);
			dropDown.ValueMember = nameof(Tuple<string, string>.Item2);
		}

		/// <summary>
		/// updateThisForm is false when the form is about to close, so that it is not retranslated
		/// needlessly.
		/// </summary>
		private void ChangeLanguage(string cultureCode, string shortDateFormat, bool useFourDigitYear, bool updateThisForm = true)
		{
			// The base date format and the flag are passed separately, so the culture call
			// receives the unexpanded pattern.
			CALNEVIO_Main.SetApplicationCulture(cultureCode, shortDateFormat, useFourDigitYear);

			if (updateThisForm)
			{
				ApplyTranslations();
			}
		}

		/// <summary>
		/// Correct the date format to either end in "yy" or "yyyy" depending on if the user wants 4-digit year dates or not.
		/// </summary>
		/// <param name="basePattern">The original pattern like x/MM/yy</param>
		/// <param name="fourDigitYear">True to use 4-digit years (yyyy), False to leave as-is (yy)</param>
		public static string GenerateDateDisplayFormat(string basePattern, bool fourDigitYear)
		{
			// Every "yy" in the pattern is replaced. For example, "dd/MM/yy" with true gives
			// "dd/MM/yyyy", and with false it is returned unchanged.
			if (fourDigitYear)
			{
				// Example: "MM/dd/yy" becomes "MM/dd/yyyy".
				return basePattern.Replace("yy", "yyyy");
			}

			return basePattern;
		}

		/// <summary>
		/// All nine language combos raise this handler, so it uses sender and the Tag set in
		/// InitializeLanguageDropDown rather than naming a specific label.
		/// </summary>
		private void LanguageOptionChanged(Object sender, EventArgs e)
		{
			var sendingCombo = (ComboBox)sender;
			// The selected item is one element of the cloned tuple array, holding (display name,
			// culture code).
			var chosenLanguage = (Tuple<string, string>)sendingCombo.SelectedItem;

			// The combo item holds (name, code), while AllLanguages values hold (code, translated
			// name). If no entry has a matching code, the label keeps its previous text.
			if (AllLanguages.Any(k => (k.Value.Item1 ?? "") == (chosenLanguage.Item2 ?? "")))
			{
				((Label)sendingCombo.Tag).Text = AllLanguages.First(k => (k.Value.Item1 ?? "") == (chosenLanguage.Item2 ?? "")).Value.Item2;

				// Only a user change to Messages after loading cascades. The other lists hold
				// every supported language, a superset of the installed ones, so the chosen code
				// exists in each of them.
				if (Loaded && sender == MessagesDropDown)
				{
					//Changed to Messages dropdown, make all others follow
					SpecimensDropDown.SelectedValue = sendingCombo.SelectedValue;
					// Each assignment raises that combo's SelectedValueChanged, which runs this
					// handler again to update its label. The sender is no longer MessagesDropDown,
					// so the cascade does not repeat.
					DataFieldsDropDown.SelectedValue = sendingCombo.SelectedValue;
					AntibioticsDropDown.SelectedValue = sendingCombo.SelectedValue;
					CountriesDropDown.SelectedValue = sendingCombo.SelectedValue;
					ExpertRulesDropDown.SelectedValue = sendingCombo.SelectedValue;
					OrganismsDropDown.SelectedValue = sendingCombo.SelectedValue;
					CodeListsDropDown.SelectedValue = sendingCombo.SelectedValue;
					ReportsDropDown.SelectedValue = sendingCombo.SelectedValue;
				}
			}
		}

		/// <summary>
		/// This is shared by the date combo and the four-digit checkbox, so toggling either one
		/// redraws the sample with both current values.
		/// </summary>
		private void DateFormatChanged(object s, EventArgs e)
		{
			// Selection events also fire while the data source is bound in the constructor, when
			// no saved format is selected yet. This guard skips those events.
			if (Loaded)
			{
				// Generate the example date
				DateTime ex = new DateTime(2019, 12, 31);
				// SelectedValue is the value column of the table from DateFormatStrings. It is the
				// base pattern, before any year expansion.
				string baseDisplayFormat = DateFormatComboBox.SelectedValue.ToString();
				bool fourdigityear = UseFourDigitYearCheckBox.Checked;
				string fullDisplayFormat = GenerateDateDisplayFormat(baseDisplayFormat, fourdigityear);
				// Example: base "dd/MM/yy" with the box checked gives "dd/MM/yyyy", so the label
				// shows "31/12/2019". Because the day is 31, which exceeds 12, the sample shows
				// which field is the day.
				DateFormatExampleLabel.Text = ex.ToString(fullDisplayFormat);
			}
		}

		/// <summary>
		/// This is wired to the Cancel button, which is also the form's CancelButton, so Escape
		/// runs it too. Closing from the title bar does not run this handler.
		/// </summary>
		private void DiscardChanges(System.Object eventSender, System.EventArgs eventArgs)
		{
			// This re-applies the saved culture and date format. false skips retranslating this
			// form because it closes immediately.
			ChangeLanguage(CALNEVIO.Properties.Settings.Default.MessagesCultureCode, CALNEVIO.Properties.Settings.Default.DefaultDateFormat, CALNEVIO.Properties.Settings.Default.DateFormatFourDigitYear, false);
			// Nothing in the settings has been written at this point, so the stored values stay as
			// they were when the form opened.
			Close();
		}

		/// <summary>
		/// This is wired to the OK button, which is also the AcceptButton, so Enter runs it. The
		/// order matters: settings are saved first, then the culture is applied, then the globals
		/// and the configuration are refreshed from the new state.
		/// </summary>
		private void SaveChanges(System.Object eventSender, System.EventArgs eventArgs)
		{
			// Store language choice
			string messagesCultureCode = MessagesDropDown.SelectedValue?.ToString() ?? CALNEVIO.Properties.Settings.Default.MessagesCultureCode;
			// An empty code leaves the stored setting unchanged. The same rule applies to each
			// area and to the date format below.
			if (!string.IsNullOrEmpty(messagesCultureCode))
			{
				// Only Messages falls back to the stored code when nothing is selected. The areas
				// below call ToString on SelectedValue directly.
				CALNEVIO.Properties.Settings.Default.MessagesCultureCode = messagesCultureCode;
			}

			string specimensCultureCode = SpecimensDropDown.SelectedValue.ToString();
			if (!string.IsNullOrEmpty(specimensCultureCode))
			{
				CALNEVIO.Properties.Settings.Default.SpecimensCultureCode = specimensCultureCode;
			}

			string datafieldsCultureCode = DataFieldsDropDown.SelectedValue.ToString();
			if (!string.IsNullOrEmpty(datafieldsCultureCode))
			{
				CALNEVIO.Properties.Settings.Default.DataFieldsCultureCode = datafieldsCultureCode;
			}

			string antibioticsCultureCode = AntibioticsDropDown.SelectedValue.ToString();
			if (!string.IsNullOrEmpty(antibioticsCultureCode))
			{
				CALNEVIO.Properties.Settings.Default.AntibioticsCultureCode = antibioticsCultureCode;
			}

			string countriesCultureCode = CountriesDropDown.SelectedValue.ToString();
			if (!string.IsNullOrEmpty(countriesCultureCode))
			{
				CALNEVIO.Properties.Settings.Default.CountriesCultureCode = countriesCultureCode;
			}

			string expertRulesCultureCode = ExpertRulesDropDown.SelectedValue.ToString();
			if (!string.IsNullOrEmpty(expertRulesCultureCode))
			{
				CALNEVIO.Properties.Settings.Default.ExpertRulesCultureCode = expertRulesCultureCode;
			}

			string organismsCultureCode = OrganismsDropDown.SelectedValue.ToString();
			if (!string.IsNullOrEmpty(organismsCultureCode))
			{
				CALNEVIO.Properties.Settings.Default.OrganismsCultureCode = organismsCultureCode;
			}

			string codeListsCultureCode = CodeListsDropDown.SelectedValue.ToString();
			if (!string.IsNullOrEmpty(codeListsCultureCode))
			{
				CALNEVIO.Properties.Settings.Default.CodeListsCultureCode = codeListsCultureCode;
			}

			string reportsCultureCode = ReportsDropDown.SelectedValue.ToString();
			if (!string.IsNullOrEmpty(reportsCultureCode))
			{
				CALNEVIO.Properties.Settings.Default.ReportsCultureCode = reportsCultureCode;
			}

			// Store date choice
			string dateFormat = DateFormatComboBox.SelectedValue.ToString();
			// This is the base pattern, without any year expansion. The four-digit choice is
			// stored separately below.
			if (!string.IsNullOrEmpty(dateFormat))
			{
				CALNEVIO.Properties.Settings.Default.DefaultDateFormat = dateFormat;
			}

			// Store checkbox
			bool fourDigitYear = UseFourDigitYearCheckBox.Checked;
			// The checkbox value is stored on every save, with no empty check, because it is a
			// plain bool.
			CALNEVIO.Properties.Settings.Default.DateFormatFourDigitYear = fourDigitYear;
            
			// Save to file
			CALNEVIO.Properties.Settings.Default.Save();
            
        // Propagate to the configuration
        // Preserve the rest of the shortdate format, which should be a valid universal format already

        // But correct it to either end in "yy" or "yyyy"
			string finalFormat = GenerateDateDisplayFormat(dateFormat, fourDigitYear);

			// The current culture is compared against the expanded pattern, but the base format
			// and flag are passed on, so SetApplicationCulture does its own expansion. The culture
			// is applied only when the name or the short date pattern differs.
			if ((Application.CurrentCulture.Name ?? "") != (messagesCultureCode ?? "") || (Application.CurrentCulture.DateTimeFormat.ShortDatePattern ?? "") != (finalFormat ?? ""))
			{
				// false skips retranslating this form, which closes right after.
				ChangeLanguage(messagesCultureCode, dateFormat, fourDigitYear, false);
			}

			// Set global variables
			modConfigurationRoutines.SetGlobalVariablesWithLanguage();
			// The laboratory configuration is re-read only when a file is named and that file
			// exists under the configuration path.
			if (!string.IsNullOrEmpty(Globals.Laboratory.ConfigurationFile))
            {
				// The configuration path and the file name are joined by plain concatenation, so
				// the path value must already end with its separator.
				if(File.Exists(Globals.s_applicationConfigPath + Globals.Laboratory.ConfigurationFile))
                {
					modConfigurationRoutines.ReadConfigurationFile(false, false);
				}
            }

			// Alert to restart if user decides to use or discard the right-to-left option
			if (InitialRightToLeftState != FormTemplate.Global_RightToLeft)
			{
				// The RightToLeft value captured when the form was created is compared with the
				// current global value. A change is not applied to open forms, so the user is told
				// to restart instead.
				MessageBox.Show(TorroTec_Resources.Resources.YouMustRestartCALNEVIOForYourChangesToBeApplied);
			}

			// The form closes only after the settings are saved and every refresh step above has
			// run.
			Close();
		}
	}
}
