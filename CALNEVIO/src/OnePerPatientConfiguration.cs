/*
 * Shows a modal dialog that chooses how repeated results are reduced for each species: by isolate,
 * by patient with one of six per-patient rules, or by time interval and/or resistance phenotype.
 * InitializeComponent builds the controls and hooks every handler, then the constructor stores the
 * options. The Load handler copies those options into the controls, and each Checked change it
 * makes fires the same handlers a user click would, enabling frames and writing values back. After
 * that each control edit lands in the stored options at once, OK validates and copies the two day
 * counts, and the caller reads the result through RetrieveResults.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
namespace CALNEVIO
{
	/// <summary>
	/// Edits the options in _localAnalysisOptions. Control handlers write into that field as soon
	/// as a control changes, and the OK button only validates and copies the two day counts.
	/// RetrieveResults hands the result back.
	/// </summary>
	internal class OnePerPatientConfiguration : FormTemplate
	{
		/// <summary>
		/// Owns the tooltip so that Dispose can release it along with the form.
		/// </summary>
		private IContainer components;
		public ToolTip ToolTip1;
		public Button Cancel_Button;
		public Button Phenotype_Abx_BrowseButton;
		public Panel Phenotype_AnibioticsFrame;
		public Panel Phenotype_MajorMinorDifferencesFrame;
		public CheckBox Phenotype_ConsiderResistancePhenotypeCheckbox;
		public GroupBox ConsiderResistancePhenotypeFrame;
		public CheckBox TimeInterval_ConsiderTimeIntervalCheckbox;
		public GroupBox ConsiderTimeIntervalFrame;
		public Label lblOnePerPatientRIS;
		public GroupBox ByPatientFrame;
		public GroupBox TopLevelFrame;
		public Button OkButton;
		/// <summary>
		/// These three share TopLevelFrame, so WinForms keeps exactly one of them checked, and
		/// MainRadioButtons_CheckedChanged acts on whichever becomes checked.
		/// </summary>
		internal RadioButton ByTimeIntervalOrResistancePhenotypeRadioButton;
		internal RadioButton ByPatientRadioButton;
		internal RadioButton ByIsolateRadioButton;
		/// <summary>
		/// These two share TimeInterval_Subpanel and are mutually exclusive. Only the
		/// previous-isolation radio has a handler, which stores the choice for both.
		/// </summary>
		internal RadioButton TimeInterval_FirstIsolationRadioButton;
		internal RadioButton TimeInterval_PreviousIsolationRadioButton;
		/// <summary>
		/// These two share Phenotype_MajorMinorDifferencesFrame. Only the major-differences radio
		/// carries a handler.
		/// </summary>
		internal RadioButton Phenotype_MajorMinor_MajorAndMinorRadioButton;
		internal RadioButton Phenotype_MajorMinor_MajorDifferencesRadioButton;
		/// <summary>
		/// The six per-patient radios share ByPatientFrame with lblOnePerPatientRIS, and all of
		/// them route to ByPatient_Events.
		/// </summary>
		internal RadioButton ByPatient_FirstIsolateOnlyRadioButton;
		internal RadioButton ByPatient_FirstIsolateWithAbxRadioButton;
		internal RadioButton ByPatient_MostSusceptibleResultRadioButton;
		internal RadioButton ByPatient_MostResistantResultRadioButton;
		internal RadioButton ByPatient_AverageResistanceRadioButton;
		internal RadioButton ByPatient_OneResultRadioButton;
		/// <summary>
		/// These two share Phenotype_AnibioticsFrame with the Browse button, which follows the
		/// "consider all" radio.
		/// </summary>
		internal RadioButton Phenotype_Abx_ConsiderAllRadioButton;
		internal RadioButton Phenotype_Abx_SelectAbxRadioButton;
		internal Panel TimeInterval_Subpanel;
		/// <summary>
		/// Both day counts accept 1 to 1000 and start at 30 until LoadInitialOptions overwrites
		/// them.
		/// </summary>
		internal NumericUpDown TimeInterval_FirstIsolationNumericUpDown;
		internal NumericUpDown TimeInterval_PreviousIsolationNumericUpDown;

		/// <summary>
		/// The options being edited. It is set in the constructor, read by LoadInitialOptions, and
		/// written by every handler and by OkButton_Click.
		/// </summary>
		private AnalysisOptions _localAnalysisOptions;

		[System.Diagnostics.DebuggerNonUserCode]
		protected override void Dispose(bool Disposing)
		{
			// Components are released only on an explicit Dispose, not when called from a
			// finalizer.
			if (Disposing && components != null)
				components.Dispose();
			base.Dispose(Disposing);
		}

		/// <summary>
		/// Handlers are subscribed right after each control is created, before any property is set.
		/// Load is hooked last, so LoadInitialOptions runs only once the form is about to be shown.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			components = new Container();
			ToolTip1 = new ToolTip(components);
			Cancel_Button = new Button();
			Cancel_Button.Click += Cancel_Button_Click;
			ConsiderResistancePhenotypeFrame = new GroupBox();
			Phenotype_AnibioticsFrame = new Panel();
			Phenotype_Abx_SelectAbxRadioButton = new RadioButton();
			Phenotype_Abx_ConsiderAllRadioButton = new RadioButton();
			Phenotype_Abx_ConsiderAllRadioButton.CheckedChanged += Phenotype_Abx_ConsiderAllRadioButton_CheckedChanged;
			Phenotype_Abx_BrowseButton = new Button();
			Phenotype_Abx_BrowseButton.Click += Phenotype_Abx_BrowseButton_Click;
			Phenotype_MajorMinorDifferencesFrame = new Panel();
			Phenotype_MajorMinor_MajorAndMinorRadioButton = new RadioButton();
			Phenotype_MajorMinor_MajorDifferencesRadioButton = new RadioButton();
			Phenotype_MajorMinor_MajorDifferencesRadioButton.CheckedChanged += Phenotype_MajorMinor_MajorDifferencesRadioButton_CheckedChanged;
			Phenotype_ConsiderResistancePhenotypeCheckbox = new CheckBox();
			Phenotype_ConsiderResistancePhenotypeCheckbox.CheckStateChanged += Phenotype_ConsiderResistancePhenotypeCheckbox_CheckStateChanged;
			ConsiderTimeIntervalFrame = new GroupBox();
			TimeInterval_Subpanel = new Panel();
			TimeInterval_FirstIsolationNumericUpDown = new NumericUpDown();
			TimeInterval_PreviousIsolationNumericUpDown = new NumericUpDown();
			TimeInterval_PreviousIsolationRadioButton = new RadioButton();
			TimeInterval_PreviousIsolationRadioButton.CheckedChanged += TimeInterval_PreviousIsolationRadioButton_CheckedChanged;
			TimeInterval_FirstIsolationRadioButton = new RadioButton();
			TimeInterval_ConsiderTimeIntervalCheckbox = new CheckBox();
			TimeInterval_ConsiderTimeIntervalCheckbox.CheckStateChanged += TimeInterval_ConsiderTimeIntervalCheckbox_CheckStateChanged;
			ByPatientFrame = new GroupBox();
			ByPatient_OneResultRadioButton = new RadioButton();
			ByPatient_OneResultRadioButton.CheckedChanged += ByPatient_Events;
			ByPatient_MostSusceptibleResultRadioButton = new RadioButton();
			ByPatient_MostSusceptibleResultRadioButton.CheckedChanged += ByPatient_Events;
			ByPatient_MostResistantResultRadioButton = new RadioButton();
			ByPatient_MostResistantResultRadioButton.CheckedChanged += ByPatient_Events;
			ByPatient_AverageResistanceRadioButton = new RadioButton();
			ByPatient_AverageResistanceRadioButton.CheckedChanged += ByPatient_Events;
			ByPatient_FirstIsolateWithAbxRadioButton = new RadioButton();
			ByPatient_FirstIsolateWithAbxRadioButton.CheckedChanged += ByPatient_Events;
			ByPatient_FirstIsolateOnlyRadioButton = new RadioButton();
			ByPatient_FirstIsolateOnlyRadioButton.CheckedChanged += ByPatient_Events;
			lblOnePerPatientRIS = new Label();
			TopLevelFrame = new GroupBox();
			ByTimeIntervalOrResistancePhenotypeRadioButton = new RadioButton();
			ByTimeIntervalOrResistancePhenotypeRadioButton.CheckedChanged += MainRadioButtons_CheckedChanged;
			ByPatientRadioButton = new RadioButton();
			ByPatientRadioButton.CheckedChanged += MainRadioButtons_CheckedChanged;
			ByIsolateRadioButton = new RadioButton();
			ByIsolateRadioButton.CheckedChanged += MainRadioButtons_CheckedChanged;
			OkButton = new Button();
			OkButton.Click += OkButton_Click;

			ConsiderResistancePhenotypeFrame.SuspendLayout();
			Phenotype_AnibioticsFrame.SuspendLayout();
			Phenotype_MajorMinorDifferencesFrame.SuspendLayout();
			ConsiderTimeIntervalFrame.SuspendLayout();
			TimeInterval_Subpanel.SuspendLayout();
			((ISupportInitialize) TimeInterval_FirstIsolationNumericUpDown).BeginInit();
			((ISupportInitialize) TimeInterval_PreviousIsolationNumericUpDown).BeginInit();
			ByPatientFrame.SuspendLayout();
			TopLevelFrame.SuspendLayout();
			SuspendLayout();

			// Cancel_Button
			Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			Cancel_Button.BackColor = SystemColors.Control;
			Cancel_Button.Cursor = Cursors.Default;
			Cancel_Button.DialogResult = DialogResult.Cancel;
			Cancel_Button.Font = Font;
			Cancel_Button.ForeColor = SystemColors.ControlText;
			Cancel_Button.Location = new Point(837, 443);
			Cancel_Button.Name = "Cancel_Button";
			Cancel_Button.RightToLeft = RightToLeft.No;
			Cancel_Button.Size = new Size(98, 25);
			Cancel_Button.TabIndex = 5;
			Cancel_Button.Text = "&Cancel";
			Cancel_Button.UseVisualStyleBackColor = true;

			// ConsiderResistancePhenotypeFrame
			ConsiderResistancePhenotypeFrame.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			ConsiderResistancePhenotypeFrame.BackColor = SystemColors.Control;
			ConsiderResistancePhenotypeFrame.Controls.Add(Phenotype_AnibioticsFrame);
			ConsiderResistancePhenotypeFrame.Controls.Add(Phenotype_MajorMinorDifferencesFrame);
			ConsiderResistancePhenotypeFrame.Controls.Add(Phenotype_ConsiderResistancePhenotypeCheckbox);
			ConsiderResistancePhenotypeFrame.Enabled = false;
			ConsiderResistancePhenotypeFrame.Font = Font;
			ConsiderResistancePhenotypeFrame.ForeColor = SystemColors.ControlText;
			ConsiderResistancePhenotypeFrame.Location = new Point(479, 286);
			ConsiderResistancePhenotypeFrame.Name = "ConsiderResistancePhenotypeFrame";
			ConsiderResistancePhenotypeFrame.Padding = new Padding(0);
			ConsiderResistancePhenotypeFrame.RightToLeft = RightToLeft.No;
			ConsiderResistancePhenotypeFrame.Size = new Size(456, 152);
			ConsiderResistancePhenotypeFrame.TabIndex = 3;
			ConsiderResistancePhenotypeFrame.TabStop = false;

			// Phenotype_AnibioticsFrame
			Phenotype_AnibioticsFrame.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			Phenotype_AnibioticsFrame.BackColor = SystemColors.Control;
			Phenotype_AnibioticsFrame.Controls.Add(Phenotype_Abx_SelectAbxRadioButton);
			Phenotype_AnibioticsFrame.Controls.Add(Phenotype_Abx_ConsiderAllRadioButton);
			Phenotype_AnibioticsFrame.Controls.Add(Phenotype_Abx_BrowseButton);
			Phenotype_AnibioticsFrame.Cursor = Cursors.Default;
			Phenotype_AnibioticsFrame.Font = Font;
			Phenotype_AnibioticsFrame.ForeColor = SystemColors.ControlText;
			Phenotype_AnibioticsFrame.Location = new Point(24, 90);
			Phenotype_AnibioticsFrame.Name = "Phenotype_AnibioticsFrame";
			Phenotype_AnibioticsFrame.RightToLeft = RightToLeft.No;
			Phenotype_AnibioticsFrame.Size = new Size(429, 56);
			Phenotype_AnibioticsFrame.TabIndex = 2;

			// Phenotype_Abx_SelectAbxRadioButton
			Phenotype_Abx_SelectAbxRadioButton.AutoSize = true;
			Phenotype_Abx_SelectAbxRadioButton.Location = new Point(16, 26);
			Phenotype_Abx_SelectAbxRadioButton.Name = "Phenotype_Abx_SelectAbxRadioButton";
			Phenotype_Abx_SelectAbxRadioButton.Size = new Size(105, 17);
			Phenotype_Abx_SelectAbxRadioButton.TabIndex = 1;
			Phenotype_Abx_SelectAbxRadioButton.TabStop = true;
			Phenotype_Abx_SelectAbxRadioButton.Text = "Select antibiotics";
			Phenotype_Abx_SelectAbxRadioButton.UseVisualStyleBackColor = true;

			// Phenotype_Abx_ConsiderAllRadioButton
			Phenotype_Abx_ConsiderAllRadioButton.AutoSize = true;
			Phenotype_Abx_ConsiderAllRadioButton.Location = new Point(16, 3);
			Phenotype_Abx_ConsiderAllRadioButton.Name = "Phenotype_Abx_ConsiderAllRadioButton";
			Phenotype_Abx_ConsiderAllRadioButton.Size = new Size(129, 17);
			Phenotype_Abx_ConsiderAllRadioButton.TabIndex = 0;
			Phenotype_Abx_ConsiderAllRadioButton.TabStop = true;
			Phenotype_Abx_ConsiderAllRadioButton.Text = "Consider all antibiotics";
			Phenotype_Abx_ConsiderAllRadioButton.UseVisualStyleBackColor = true;

			// Phenotype_Abx_BrowseButton
			Phenotype_Abx_BrowseButton.BackColor = SystemColors.Control;
			Phenotype_Abx_BrowseButton.Cursor = Cursors.Default;
			Phenotype_Abx_BrowseButton.Font = Font;
			Phenotype_Abx_BrowseButton.ForeColor = SystemColors.ControlText;
			Phenotype_Abx_BrowseButton.Location = new Point(304, 22);
			Phenotype_Abx_BrowseButton.Name = "Phenotype_Abx_BrowseButton";
			Phenotype_Abx_BrowseButton.RightToLeft = RightToLeft.No;
			Phenotype_Abx_BrowseButton.Size = new Size(122, 25);
			Phenotype_Abx_BrowseButton.TabIndex = 2;
			Phenotype_Abx_BrowseButton.Text = "&Browse";
			Phenotype_Abx_BrowseButton.UseVisualStyleBackColor = true;

			// Phenotype_MajorMinorDifferencesFrame
			Phenotype_MajorMinorDifferencesFrame.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			Phenotype_MajorMinorDifferencesFrame.BackColor = SystemColors.Control;
			Phenotype_MajorMinorDifferencesFrame.Controls.Add(Phenotype_MajorMinor_MajorAndMinorRadioButton);
			Phenotype_MajorMinorDifferencesFrame.Controls.Add(Phenotype_MajorMinor_MajorDifferencesRadioButton);
			Phenotype_MajorMinorDifferencesFrame.Cursor = Cursors.Default;
			Phenotype_MajorMinorDifferencesFrame.Font = Font;
			Phenotype_MajorMinorDifferencesFrame.ForeColor = SystemColors.ControlText;
			Phenotype_MajorMinorDifferencesFrame.Location = new Point(24, 33);
			Phenotype_MajorMinorDifferencesFrame.Name = "Phenotype_MajorMinorDifferencesFrame";
			Phenotype_MajorMinorDifferencesFrame.RightToLeft = RightToLeft.No;
			Phenotype_MajorMinorDifferencesFrame.Size = new Size(429, 51);
			Phenotype_MajorMinorDifferencesFrame.TabIndex = 1;

			// Phenotype_MajorMinor_MajorAndMinorRadioButton
			Phenotype_MajorMinor_MajorAndMinorRadioButton.AutoSize = true;
			Phenotype_MajorMinor_MajorAndMinorRadioButton.Location = new Point(16, 26);
			Phenotype_MajorMinor_MajorAndMinorRadioButton.Name = "Phenotype_MajorMinor_MajorAndMinorRadioButton";
			Phenotype_MajorMinor_MajorAndMinorRadioButton.Size = new Size(336, 17);
			Phenotype_MajorMinor_MajorAndMinorRadioButton.TabIndex = 1;
			Phenotype_MajorMinor_MajorAndMinorRadioButton.TabStop = true;
			Phenotype_MajorMinor_MajorAndMinorRadioButton.Text = "Consider both major and minor differences in interpretation (R, I, S)";
			Phenotype_MajorMinor_MajorAndMinorRadioButton.UseVisualStyleBackColor = true;

			// Phenotype_MajorMinor_MajorDifferencesRadioButton
			Phenotype_MajorMinor_MajorDifferencesRadioButton.AutoSize = true;
			Phenotype_MajorMinor_MajorDifferencesRadioButton.Location = new Point(16, 3);
			Phenotype_MajorMinor_MajorDifferencesRadioButton.Name = "Phenotype_MajorMinor_MajorDifferencesRadioButton";
			Phenotype_MajorMinor_MajorDifferencesRadioButton.Size = new Size(276, 17);
			Phenotype_MajorMinor_MajorDifferencesRadioButton.TabIndex = 0;
			Phenotype_MajorMinor_MajorDifferencesRadioButton.TabStop = true;
			Phenotype_MajorMinor_MajorDifferencesRadioButton.Text = "Consider only major differences in interpretation (R, S)";
			Phenotype_MajorMinor_MajorDifferencesRadioButton.UseVisualStyleBackColor = true;

			// Phenotype_ConsiderResistancePhenotypeCheckbox
			Phenotype_ConsiderResistancePhenotypeCheckbox.AutoSize = true;
			Phenotype_ConsiderResistancePhenotypeCheckbox.BackColor = SystemColors.Control;
			Phenotype_ConsiderResistancePhenotypeCheckbox.Checked = true;
			Phenotype_ConsiderResistancePhenotypeCheckbox.CheckState = CheckState.Checked;
			Phenotype_ConsiderResistancePhenotypeCheckbox.Cursor = Cursors.Default;
			Phenotype_ConsiderResistancePhenotypeCheckbox.Font = Font;
			Phenotype_ConsiderResistancePhenotypeCheckbox.ForeColor = SystemColors.ControlText;
			Phenotype_ConsiderResistancePhenotypeCheckbox.Location = new Point(3, 10);
			Phenotype_ConsiderResistancePhenotypeCheckbox.Name = "Phenotype_ConsiderResistancePhenotypeCheckbox";
			Phenotype_ConsiderResistancePhenotypeCheckbox.RightToLeft = RightToLeft.No;
			Phenotype_ConsiderResistancePhenotypeCheckbox.Size = new Size(171, 17);
			Phenotype_ConsiderResistancePhenotypeCheckbox.TabIndex = 0;
			Phenotype_ConsiderResistancePhenotypeCheckbox.Text = "Consider resistance phenotype";
			Phenotype_ConsiderResistancePhenotypeCheckbox.UseVisualStyleBackColor = true;

			// ConsiderTimeIntervalFrame
			ConsiderTimeIntervalFrame.BackColor = SystemColors.Control;
			ConsiderTimeIntervalFrame.Controls.Add(TimeInterval_Subpanel);
			ConsiderTimeIntervalFrame.Controls.Add(TimeInterval_ConsiderTimeIntervalCheckbox);
			ConsiderTimeIntervalFrame.Enabled = false;
			ConsiderTimeIntervalFrame.Font = Font;
			ConsiderTimeIntervalFrame.ForeColor = SystemColors.ControlText;
			ConsiderTimeIntervalFrame.Location = new Point(12, 286);
			ConsiderTimeIntervalFrame.Name = "ConsiderTimeIntervalFrame";
			ConsiderTimeIntervalFrame.Padding = new Padding(0);
			ConsiderTimeIntervalFrame.RightToLeft = RightToLeft.No;
			ConsiderTimeIntervalFrame.Size = new Size(461, 91);
			ConsiderTimeIntervalFrame.TabIndex = 2;
			ConsiderTimeIntervalFrame.TabStop = false;

			// TimeInterval_Subpanel
			TimeInterval_Subpanel.Controls.Add(TimeInterval_FirstIsolationNumericUpDown);
			TimeInterval_Subpanel.Controls.Add(TimeInterval_PreviousIsolationNumericUpDown);
			TimeInterval_Subpanel.Controls.Add(TimeInterval_PreviousIsolationRadioButton);
			TimeInterval_Subpanel.Controls.Add(TimeInterval_FirstIsolationRadioButton);
			TimeInterval_Subpanel.Location = new Point(24, 33);
			TimeInterval_Subpanel.Name = "TimeInterval_Subpanel";
			TimeInterval_Subpanel.Size = new Size(431, 55);
			TimeInterval_Subpanel.TabIndex = 1;

			// TimeInterval_FirstIsolationNumericUpDown
			TimeInterval_FirstIsolationNumericUpDown.Location = new Point(385, 30);
			TimeInterval_FirstIsolationNumericUpDown.Maximum = 1000;
			TimeInterval_FirstIsolationNumericUpDown.Minimum = 1;
			TimeInterval_FirstIsolationNumericUpDown.Name = "TimeInterval_FirstIsolationNumericUpDown";
			TimeInterval_FirstIsolationNumericUpDown.Size = new Size(43, 20);
			TimeInterval_FirstIsolationNumericUpDown.TabIndex = 3;
			TimeInterval_FirstIsolationNumericUpDown.Value = 30;

			// TimeInterval_PreviousIsolationNumericUpDown
			TimeInterval_PreviousIsolationNumericUpDown.Location = new Point(385, 4);
			TimeInterval_PreviousIsolationNumericUpDown.Maximum = 1000;
			TimeInterval_PreviousIsolationNumericUpDown.Minimum = 1;
			TimeInterval_PreviousIsolationNumericUpDown.Name = "TimeInterval_PreviousIsolationNumericUpDown";
			TimeInterval_PreviousIsolationNumericUpDown.Size = new Size(43, 20);
			TimeInterval_PreviousIsolationNumericUpDown.TabIndex = 1;
			TimeInterval_PreviousIsolationNumericUpDown.Value = 30;

			// TimeInterval_PreviousIsolationRadioButton
			TimeInterval_PreviousIsolationRadioButton.AutoSize = true;
			TimeInterval_PreviousIsolationRadioButton.Location = new Point(16, 4);
			TimeInterval_PreviousIsolationRadioButton.Name = "TimeInterval_PreviousIsolationRadioButton";
			TimeInterval_PreviousIsolationRadioButton.Size = new Size(211, 17);
			TimeInterval_PreviousIsolationRadioButton.TabIndex = 0;
			TimeInterval_PreviousIsolationRadioButton.Text = "Number of days since previous isolation";
			TimeInterval_PreviousIsolationRadioButton.UseVisualStyleBackColor = true;

			// TimeInterval_FirstIsolationRadioButton
			TimeInterval_FirstIsolationRadioButton.AutoSize = true;
			TimeInterval_FirstIsolationRadioButton.Location = new Point(16, 30);
			TimeInterval_FirstIsolationRadioButton.Name = "TimeInterval_FirstIsolationRadioButton";
			TimeInterval_FirstIsolationRadioButton.Size = new Size(187, 17);
			TimeInterval_FirstIsolationRadioButton.TabIndex = 2;
			TimeInterval_FirstIsolationRadioButton.Text = "Number of days since first isolation";
			TimeInterval_FirstIsolationRadioButton.UseVisualStyleBackColor = true;

			// TimeInterval_ConsiderTimeIntervalCheckbox
			TimeInterval_ConsiderTimeIntervalCheckbox.AutoSize = true;
			TimeInterval_ConsiderTimeIntervalCheckbox.BackColor = SystemColors.Control;
			TimeInterval_ConsiderTimeIntervalCheckbox.Checked = true;
			TimeInterval_ConsiderTimeIntervalCheckbox.CheckState = CheckState.Checked;
			TimeInterval_ConsiderTimeIntervalCheckbox.Cursor = Cursors.Default;
			TimeInterval_ConsiderTimeIntervalCheckbox.Font = Font;
			TimeInterval_ConsiderTimeIntervalCheckbox.ForeColor = SystemColors.ControlText;
			TimeInterval_ConsiderTimeIntervalCheckbox.Location = new Point(3, 10);
			TimeInterval_ConsiderTimeIntervalCheckbox.Name = "TimeInterval_ConsiderTimeIntervalCheckbox";
			TimeInterval_ConsiderTimeIntervalCheckbox.RightToLeft = RightToLeft.No;
			TimeInterval_ConsiderTimeIntervalCheckbox.Size = new Size(126, 17);
			TimeInterval_ConsiderTimeIntervalCheckbox.TabIndex = 0;
			TimeInterval_ConsiderTimeIntervalCheckbox.Text = "Consider time interval";
			TimeInterval_ConsiderTimeIntervalCheckbox.UseVisualStyleBackColor = true;

			// ByPatientFrame
			ByPatientFrame.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			ByPatientFrame.BackColor = SystemColors.Control;
			ByPatientFrame.Controls.Add(ByPatient_OneResultRadioButton);
			ByPatientFrame.Controls.Add(ByPatient_MostSusceptibleResultRadioButton);
			ByPatientFrame.Controls.Add(ByPatient_MostResistantResultRadioButton);
			ByPatientFrame.Controls.Add(ByPatient_AverageResistanceRadioButton);
			ByPatientFrame.Controls.Add(ByPatient_FirstIsolateWithAbxRadioButton);
			ByPatientFrame.Controls.Add(ByPatient_FirstIsolateOnlyRadioButton);
			ByPatientFrame.Controls.Add(lblOnePerPatientRIS);
			ByPatientFrame.Enabled = false;
			ByPatientFrame.Font = Font;
			ByPatientFrame.ForeColor = SystemColors.ControlText;
			ByPatientFrame.Location = new Point(12, 104);
			ByPatientFrame.Name = "ByPatientFrame";
			ByPatientFrame.Padding = new Padding(0);
			ByPatientFrame.RightToLeft = RightToLeft.No;
			ByPatientFrame.Size = new Size(923, 176);
			ByPatientFrame.TabIndex = 1;
			ByPatientFrame.TabStop = false;

			// ByPatient_OneResultRadioButton
			ByPatient_OneResultRadioButton.AutoSize = true;
			ByPatient_OneResultRadioButton.Location = new Point(3, 153);
			ByPatient_OneResultRadioButton.Name = "ByPatient_OneResultRadioButton";
			ByPatient_OneResultRadioButton.Size = new Size(224, 17);
			ByPatient_OneResultRadioButton.TabIndex = 5;
			ByPatient_OneResultRadioButton.Text = "One result for each antibiotic interpretation";
			ByPatient_OneResultRadioButton.UseVisualStyleBackColor = true;

			// ByPatient_MostSusceptibleResultRadioButton
			ByPatient_MostSusceptibleResultRadioButton.AutoSize = true;
			ByPatient_MostSusceptibleResultRadioButton.Location = new Point(3, 130);
			ByPatient_MostSusceptibleResultRadioButton.Name = "ByPatient_MostSusceptibleResultRadioButton";
			ByPatient_MostSusceptibleResultRadioButton.Size = new Size(219, 17);
			ByPatient_MostSusceptibleResultRadioButton.TabIndex = 4;
			ByPatient_MostSusceptibleResultRadioButton.Text = "Most susceptible result for each antibiotic";
			ByPatient_MostSusceptibleResultRadioButton.UseVisualStyleBackColor = true;

			// ByPatient_MostResistantResultRadioButton
			ByPatient_MostResistantResultRadioButton.AutoSize = true;
			ByPatient_MostResistantResultRadioButton.Location = new Point(3, 107);
			ByPatient_MostResistantResultRadioButton.Name = "ByPatient_MostResistantResultRadioButton";
			ByPatient_MostResistantResultRadioButton.Size = new Size(205, 17);
			ByPatient_MostResistantResultRadioButton.TabIndex = 3;
			ByPatient_MostResistantResultRadioButton.Text = "Most resistant result for each antibiotic";
			ByPatient_MostResistantResultRadioButton.UseVisualStyleBackColor = true;

			// ByPatient_AverageResistanceRadioButton
			ByPatient_AverageResistanceRadioButton.AutoSize = true;
			ByPatient_AverageResistanceRadioButton.Location = new Point(3, 84);
			ByPatient_AverageResistanceRadioButton.Name = "ByPatient_AverageResistanceRadioButton";
			ByPatient_AverageResistanceRadioButton.Size = new Size(231, 17);
			ByPatient_AverageResistanceRadioButton.TabIndex = 2;
			ByPatient_AverageResistanceRadioButton.Text = "Average resistance result for each antibiotic";
			ByPatient_AverageResistanceRadioButton.UseVisualStyleBackColor = true;

			// ByPatient_FirstIsolateWithAbxRadioButton
			ByPatient_FirstIsolateWithAbxRadioButton.AutoSize = true;
			ByPatient_FirstIsolateWithAbxRadioButton.Location = new Point(3, 39);
			ByPatient_FirstIsolateWithAbxRadioButton.Name = "ByPatient_FirstIsolateWithAbxRadioButton";
			ByPatient_FirstIsolateWithAbxRadioButton.Size = new Size(177, 17);
			ByPatient_FirstIsolateWithAbxRadioButton.TabIndex = 1;
			ByPatient_FirstIsolateWithAbxRadioButton.Text = "First isolate with antibiotic results";
			ByPatient_FirstIsolateWithAbxRadioButton.UseVisualStyleBackColor = true;

			// ByPatient_FirstIsolateOnlyRadioButton
			ByPatient_FirstIsolateOnlyRadioButton.AutoSize = true;
			ByPatient_FirstIsolateOnlyRadioButton.Location = new Point(3, 16);
			ByPatient_FirstIsolateOnlyRadioButton.Name = "ByPatient_FirstIsolateOnlyRadioButton";
			ByPatient_FirstIsolateOnlyRadioButton.Size = new Size(99, 17);
			ByPatient_FirstIsolateOnlyRadioButton.TabIndex = 0;
			ByPatient_FirstIsolateOnlyRadioButton.Text = "First isolate only";
			ByPatient_FirstIsolateOnlyRadioButton.UseVisualStyleBackColor = true;

			// lblOnePerPatientRIS
			lblOnePerPatientRIS.AutoSize = true;
			lblOnePerPatientRIS.BackColor = SystemColors.Control;
			lblOnePerPatientRIS.Cursor = Cursors.Default;
			lblOnePerPatientRIS.Font = Font;
			lblOnePerPatientRIS.ForeColor = SystemColors.ControlText;
			lblOnePerPatientRIS.Location = new Point(3, 68);
			lblOnePerPatientRIS.Name = "lblOnePerPatientRIS";
			lblOnePerPatientRIS.RightToLeft = RightToLeft.No;
			lblOnePerPatientRIS.Size = new Size(298, 13);
			lblOnePerPatientRIS.TabIndex = 29;
			lblOnePerPatientRIS.Text = "The following options are only available for %RIS calculations.";

			// TopLevelFrame
			TopLevelFrame.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			TopLevelFrame.BackColor = SystemColors.Control;
			TopLevelFrame.Controls.Add(ByTimeIntervalOrResistancePhenotypeRadioButton);
			TopLevelFrame.Controls.Add(ByPatientRadioButton);
			TopLevelFrame.Controls.Add(ByIsolateRadioButton);
			TopLevelFrame.Font = Font;
			TopLevelFrame.ForeColor = SystemColors.ControlText;
			TopLevelFrame.Location = new Point(12, 12);
			TopLevelFrame.Name = "TopLevelFrame";
			TopLevelFrame.Padding = new Padding(0);
			TopLevelFrame.RightToLeft = RightToLeft.No;
			TopLevelFrame.Size = new Size(923, 86);
			TopLevelFrame.TabIndex = 0;
			TopLevelFrame.TabStop = false;
			TopLevelFrame.Text = "Include which results in the analysis of each species?";

			// ByTimeIntervalOrResistancePhenotypeRadioButton
			ByTimeIntervalOrResistancePhenotypeRadioButton.AutoSize = true;
			ByTimeIntervalOrResistancePhenotypeRadioButton.Location = new Point(3, 62);
			ByTimeIntervalOrResistancePhenotypeRadioButton.Name = "ByTimeIntervalOrResistancePhenotypeRadioButton";
			ByTimeIntervalOrResistancePhenotypeRadioButton.Size = new Size(212, 17);
			ByTimeIntervalOrResistancePhenotypeRadioButton.TabIndex = 2;
			ByTimeIntervalOrResistancePhenotypeRadioButton.Text = "By &time interval or resistance phenotype";
			ByTimeIntervalOrResistancePhenotypeRadioButton.UseVisualStyleBackColor = true;

			// ByPatientRadioButton
			ByPatientRadioButton.AutoSize = true;
			ByPatientRadioButton.Location = new Point(3, 39);
			ByPatientRadioButton.Name = "ByPatientRadioButton";
			ByPatientRadioButton.Size = new Size(72, 17);
			ByPatientRadioButton.TabIndex = 1;
			ByPatientRadioButton.Text = "By &patient";
			ByPatientRadioButton.UseVisualStyleBackColor = true;

			// ByIsolateRadioButton
			ByIsolateRadioButton.AutoSize = true;
			ByIsolateRadioButton.Checked = true;
			ByIsolateRadioButton.Location = new Point(3, 16);
			ByIsolateRadioButton.Name = "ByIsolateRadioButton";
			ByIsolateRadioButton.Size = new Size(70, 17);
			ByIsolateRadioButton.TabIndex = 0;
			ByIsolateRadioButton.TabStop = true;
			ByIsolateRadioButton.Text = "By &isolate";
			ByIsolateRadioButton.UseVisualStyleBackColor = true;

			// OkButton
			OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			OkButton.BackColor = SystemColors.Control;
			OkButton.Cursor = Cursors.Default;
			OkButton.Font = Font;
			OkButton.ForeColor = SystemColors.ControlText;
			OkButton.Location = new Point(733, 443);
			OkButton.Name = "OkButton";
			OkButton.RightToLeft = RightToLeft.No;
			OkButton.Size = new Size(98, 25);
			OkButton.TabIndex = 4;
			OkButton.Text = "&OK";
			OkButton.UseVisualStyleBackColor = true;

			// OnePerPatientConfiguration
			AutoScaleDimensions = new SizeF(6f, 13f);
			AutoScaleMode = AutoScaleMode.Font;
			BackColor = SystemColors.Control;
			CancelButton = Cancel_Button;
			ClientSize = new Size(947, 480);
			Controls.Add(Cancel_Button);
			Controls.Add(ConsiderResistancePhenotypeFrame);
			Controls.Add(ConsiderTimeIntervalFrame);
			Controls.Add(ByPatientFrame);
			Controls.Add(TopLevelFrame);
			Controls.Add(OkButton);
			Cursor = Cursors.Default;
			FormBorderStyle = FormBorderStyle.Sizable;
			Location = new Point(76, 118);
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "OnePerPatientConfiguration";
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterScreen;
			Text = "One isolate of species by patient";

			ConsiderResistancePhenotypeFrame.ResumeLayout(false);
			ConsiderResistancePhenotypeFrame.PerformLayout();
			Phenotype_AnibioticsFrame.ResumeLayout(false);
			Phenotype_AnibioticsFrame.PerformLayout();
			Phenotype_MajorMinorDifferencesFrame.ResumeLayout(false);
			Phenotype_MajorMinorDifferencesFrame.PerformLayout();
			ConsiderTimeIntervalFrame.ResumeLayout(false);
			ConsiderTimeIntervalFrame.PerformLayout();
			TimeInterval_Subpanel.ResumeLayout(false);
			TimeInterval_Subpanel.PerformLayout();
			((ISupportInitialize) TimeInterval_FirstIsolationNumericUpDown).EndInit();
			((ISupportInitialize) TimeInterval_PreviousIsolationNumericUpDown).EndInit();
			ByPatientFrame.ResumeLayout(false);
			ByPatientFrame.PerformLayout();
			TopLevelFrame.ResumeLayout(false);
			TopLevelFrame.PerformLayout();
			Load += LoadInitialOptions;
			ResumeLayout(false);
		}

		/// <summary>
		/// The caller must pass the options here because LoadInitialOptions reads them on Load.
		/// There is no other setter.
		/// </summary>
		public OnePerPatientConfiguration(AnalysisOptions startupOptions)
		{
			InitializeComponent();
			// Assigned after InitializeComponent, so the handlers only see these options once the
			// form is loading or a user is acting.
			_localAnalysisOptions = startupOptions;
		}

		/// <summary>
		/// Replaces the English texts set in InitializeComponent with resource strings, one for
		/// every control that shows text.
		/// </summary>
		protected override void ApplyTranslations()
		{
			Text = TorroTec.TorroTec_Resources.Resources.OneIsolateOfSpeciesByPatient;
			Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
			Phenotype_Abx_BrowseButton.Text = TorroTec.TorroTec_Resources.Resources.Browse1;
			Phenotype_Abx_ConsiderAllRadioButton.Text = TorroTec.TorroTec_Resources.Resources.ConsiderAllAntibiotics;
			Phenotype_Abx_SelectAbxRadioButton.Text = TorroTec.TorroTec_Resources.Resources.SelectAntibiotics;
			Phenotype_MajorMinor_MajorDifferencesRadioButton.Text = TorroTec.TorroTec_Resources.Resources.ConsiderOnlyMajorDifferencesInInterpretationRS;
			Phenotype_MajorMinor_MajorAndMinorRadioButton.Text = TorroTec.TorroTec_Resources.Resources.ConsiderBothMajorAndMinorDifferencesInInterpretation;
			Phenotype_ConsiderResistancePhenotypeCheckbox.Text = TorroTec.TorroTec_Resources.Resources.ConsiderResistancePhenotype;
			TimeInterval_FirstIsolationRadioButton.Text = TorroTec.TorroTec_Resources.Resources.NumberOfDaysSinceFirstIsolation;
			TimeInterval_PreviousIsolationRadioButton.Text = TorroTec.TorroTec_Resources.Resources.NumberOfDaysSincePreviousIsolation;
			TimeInterval_ConsiderTimeIntervalCheckbox.Text = TorroTec.TorroTec_Resources.Resources.ConsiderTimeInterval;
			ByPatient_FirstIsolateWithAbxRadioButton.Text = TorroTec.TorroTec_Resources.Resources.FirstIsolateWithAntibioticResults;
			ByPatient_FirstIsolateOnlyRadioButton.Text = TorroTec.TorroTec_Resources.Resources.FirstIsolateOnly;
			ByPatient_MostResistantResultRadioButton.Text = TorroTec.TorroTec_Resources.Resources.MostResistantResultForEachAntibiotic;
			ByPatient_MostSusceptibleResultRadioButton.Text = TorroTec.TorroTec_Resources.Resources.MostSusceptibleResultForEachAntibiotic;
			ByPatient_OneResultRadioButton.Text = TorroTec.TorroTec_Resources.Resources.OneResultForEachAntibioticInterpretation;
			ByPatient_AverageResistanceRadioButton.Text = TorroTec.TorroTec_Resources.Resources.AverageResistanceResultEachAntibiotic;
			lblOnePerPatientRIS.Text = TorroTec.TorroTec_Resources.Resources.TheFollowingOptionsAreOnlyAvailableForPercentRisCalculations;
			TopLevelFrame.Text = TorroTec.TorroTec_Resources.Resources.IncludeWhichResultsInTheAnalysisOfEachSpecies;
			ByTimeIntervalOrResistancePhenotypeRadioButton.Text = TorroTec.TorroTec_Resources.Resources.ByTimeIntervalOrResistancePhenotype1;
			ByPatientRadioButton.Text = TorroTec.TorroTec_Resources.Resources.ByPatient1;
			OkButton.Text = TorroTec.TorroTec_Resources.Resources.OK1;
			ByIsolateRadioButton.Text = TorroTec.TorroTec_Resources.Resources.ByIsolate1;
		}

		/// <summary>
		/// Runs on Load, after the constructor has stored the options. Each Checked set below also
		/// fires that control's handler, which writes the same value back.
		/// </summary>
		private void LoadInitialOptions(System.Object eventSender, System.EventArgs eventArgs)
		{
			// load the initial options into the form
			switch (_localAnalysisOptions.AnalysisDuplicateUnit)
			{
				// Checking a radio here runs MainRadioButtons_CheckedChanged, which enables the
				// matching frames. By isolate is already checked by the designer, so for it no
				// event fires and the frames stay disabled as designed.
				case AnalysisOptions.AnalysisDuplicateUnitModes.ByIsolate:
					// A mode outside these three cases checks nothing here, so the designer's by
					// isolate choice stays shown.
					ByIsolateRadioButton.Checked = true;
					break;
				case AnalysisOptions.AnalysisDuplicateUnitModes.ByPatient:
					ByPatientRadioButton.Checked = true;
					break;
				case AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype:
					ByTimeIntervalOrResistancePhenotypeRadioButton.Checked = true;
					break;
			}

			{
				// Writes through withBlock go straight into _localAnalysisOptions, including the
				// default of 7 below.
				ref AnalysisOptions withBlock = ref _localAnalysisOptions;
				// A value outside these cases checks no per-patient radio and leaves the stored
				// OnePerPatientOption as it was.
				switch (_localAnalysisOptions.OnePerPatientOption)
				{
					// by patient
					case AnalysisOptions.OnePerPatientOptions.NotSet:
					// NotSet shows as first isolate only. Checking that radio runs
					// ByPatient_Events, so from here on OnePerPatientOption is stored as
					// FirstIsolate.
					case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
						ByPatient_FirstIsolateOnlyRadioButton.Checked = true;
						break;
					case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
						ByPatient_FirstIsolateWithAbxRadioButton.Checked = true;
						break;
					case AnalysisOptions.OnePerPatientOptions.AverageResultByAbx:
						ByPatient_AverageResistanceRadioButton.Checked = true;
						break;
					case AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx:
						ByPatient_MostResistantResultRadioButton.Checked = true;
						break;
					case AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx:
						ByPatient_MostSusceptibleResultRadioButton.Checked = true;
						break;
					case AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
						ByPatient_OneResultRadioButton.Checked = true;
						break;
				}
				// by time epsisode interval
				TimeInterval_ConsiderTimeIntervalCheckbox.Checked = withBlock.EpisodeIntervalUse;
				// The two radios share TimeInterval_Subpanel, so checking one unchecks the other.
				// Setting both keeps them consistent whatever they held before.
				TimeInterval_PreviousIsolationRadioButton.Checked = withBlock.EpisodeIntervalPreviousUse;
				TimeInterval_FirstIsolationRadioButton.Checked = !withBlock.EpisodeIntervalPreviousUse;
				// NumericUpDown.Value throws unless the value lies between Minimum and Maximum,
				// which are 1 and 1000 here. A stored interval below 1 is therefore replaced by 7
				// before it is shown, and that 7 stays in the options.
				if (withBlock.EpisodeIntervalPrevious < 1)
					withBlock.EpisodeIntervalPrevious = 7;
				if (withBlock.EpisodeIntervalFirst < 1)
					withBlock.EpisodeIntervalFirst = 7;
				TimeInterval_PreviousIsolationNumericUpDown.Value = (decimal) withBlock.EpisodeIntervalPrevious;
				TimeInterval_FirstIsolationNumericUpDown.Value = (decimal) withBlock.EpisodeIntervalFirst;
				// resistance phenotype
				Phenotype_ConsiderResistancePhenotypeCheckbox.Checked = withBlock.PhenotypeDefinitionUse;
				Phenotype_MajorMinor_MajorDifferencesRadioButton.Checked = withBlock.PhenotypeDifferencesMajorUse;
				Phenotype_MajorMinor_MajorAndMinorRadioButton.Checked = !withBlock.PhenotypeDifferencesMajorUse;
				// Browse starts enabled. With AllUse false the "consider all" radio stays
				// unchecked and fires nothing, so Browse stays usable. With true, its handler runs
				// and disables Browse.
				Phenotype_Abx_ConsiderAllRadioButton.Checked = withBlock.PhenotypeAntibioticsAllUse;
				Phenotype_Abx_SelectAbxRadioButton.Checked = !withBlock.PhenotypeAntibioticsAllUse;
			}
		}

		/// <summary>
		/// Only the combined time interval or phenotype mode is validated. By isolate clears the
		/// per-patient choice, while by patient and the combined mode keep it.
		/// </summary>
		private void OkButton_Click(System.Object sender, System.EventArgs e)
		{
			// validate the input
			if (ByTimeIntervalOrResistancePhenotypeRadioButton.Checked)
			{
				// at least one should be checked
				if (!TimeInterval_ConsiderTimeIntervalCheckbox.Checked && !Phenotype_ConsiderResistancePhenotypeCheckbox.Checked)
				{
					// Reached only in the combined mode with both checkboxes off, for example time
					// interval off and phenotype off.
					MessageBox.Show(TorroTec.TorroTec_Resources.Resources.YouMustSelectAtLeastOneOfTheTwoOptionsBelowTimeIntervalOrResistancePhenotype);
					// Returning leaves DialogResult unset, so the dialog stays open for
					// correction.
					return;
				}
			}
			else if (!ByPatientRadioButton.Checked)
			{
				// if by one by isolate
				_localAnalysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.NotSet;
			}

			// these two fields do not have validation, capturing them here
			_localAnalysisOptions.EpisodeIntervalPrevious = (int) Math.Round(TimeInterval_PreviousIsolationNumericUpDown.Value);
			// The day counts have no ValueChanged handler, so they reach the options only here and
			// never on Cancel. Both lie in 1 to 1000, so the int cast cannot overflow.
			_localAnalysisOptions.EpisodeIntervalFirst = (int) Math.Round(TimeInterval_FirstIsolationNumericUpDown.Value);

			// if we've made it this far, set DialogResult to OK and close the window
			DialogResult = DialogResult.OK;
			// OkButton has no DialogResult set in the designer, so it is set here before closing.
			Close();
		}

		/// <summary>
		/// Handlers write as the user clicks, so the returned options can hold edits even after
		/// Cancel. Check DialogResult before using them.
		/// </summary>
		public AnalysisOptions RetrieveResults()
		{
			// The field itself is handed back, with every handler edit and, after OK, the two day
			// counts.
			return _localAnalysisOptions;
		}

		private void Cancel_Button_Click(System.Object sender, System.EventArgs e)
		{
			// The button also carries DialogResult.Cancel and is the form's CancelButton, so Esc
			// ends here as well.
			DialogResult = DialogResult.Cancel;
			Close();
		}

		/// <summary>
		/// Shared by the three mode radios. Each switch raises the event twice, once for the radio
		/// turning off and once for the one turning on, and only the checked one acts. The
		/// per-patient frame also stays enabled in the combined mode.
		/// </summary>
		private void MainRadioButtons_CheckedChanged(object s, System.EventArgs e)
		{
			RadioButton rdo;
			// The cast holds because only the three mode radios subscribe this handler.
			rdo = (RadioButton) s;
			if (rdo.Checked)
			{
				if (rdo == ByIsolateRadioButton)
				{
					// by isolate (no one per patient)
					_localAnalysisOptions.AnalysisDuplicateUnit = AnalysisOptions.AnalysisDuplicateUnitModes.ByIsolate;
					// Each branch sets all three frames, so the enabled state depends only on the
					// current mode. Disabled frames keep their children's checked values.
					ByPatientFrame.Enabled = false;
					ConsiderTimeIntervalFrame.Enabled = false;
					ConsiderResistancePhenotypeFrame.Enabled = false;
				}
				else if (rdo == ByPatientRadioButton)
				{
					_localAnalysisOptions.AnalysisDuplicateUnit = AnalysisOptions.AnalysisDuplicateUnitModes.ByPatient;
					// by patient
					ByPatientFrame.Enabled = true;
					ConsiderTimeIntervalFrame.Enabled = false;
					ConsiderResistancePhenotypeFrame.Enabled = false;
				}
				else if (rdo == ByTimeIntervalOrResistancePhenotypeRadioButton)
				{
					_localAnalysisOptions.AnalysisDuplicateUnit = AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype;
					// The combined mode opens all three frames, including the per-patient one.
					ByPatientFrame.Enabled = true;
					ConsiderTimeIntervalFrame.Enabled = true;
					ConsiderResistancePhenotypeFrame.Enabled = true;
				}
			}
		}

		/// <summary>
		/// As with the mode radios, only the newly checked button sets OnePerPatientOption.
		/// </summary>
		private void ByPatient_Events(object s, System.EventArgs e)
		{
			RadioButton rdo;
			// Only the six per-patient radios subscribe here, so the cast holds.
			rdo = (RadioButton) s;
			if (rdo.Checked)
			{
				if (rdo == ByPatient_FirstIsolateOnlyRadioButton)
					_localAnalysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.FirstIsolate;
				else if (rdo == ByPatient_FirstIsolateWithAbxRadioButton)
					_localAnalysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults;
				else if (rdo == ByPatient_AverageResistanceRadioButton)
					_localAnalysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.AverageResultByAbx;
				else if (rdo == ByPatient_MostResistantResultRadioButton)
					_localAnalysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx;
				else if (rdo == ByPatient_MostSusceptibleResultRadioButton)
					_localAnalysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx;
				else if (rdo == ByPatient_OneResultRadioButton)
					_localAnalysisOptions.OnePerPatientOption = AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx;
			}
		}

		/// <summary>
		/// Turning the interval off disables the sub-panel but leaves its radios and day counts as
		/// they were.
		/// </summary>
		private void TimeInterval_ConsiderTimeIntervalCheckbox_CheckStateChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			// The sender is the time-interval checkbox, even though the variable is named rdo.
			CheckBox rdo = (CheckBox) eventSender;
			_localAnalysisOptions.EpisodeIntervalUse = rdo.Checked;
			// Enabled follows the stored flag, so the sub-panel always matches EpisodeIntervalUse.
			TimeInterval_Subpanel.Enabled = _localAnalysisOptions.EpisodeIntervalUse;
		}

		/// <summary>
		/// The first-isolation radio's change shows up here because checking it unchecks this one.
		/// The day count for the inactive choice is disabled.
		/// </summary>
		private void TimeInterval_PreviousIsolationRadioButton_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			// Only the previous-isolation radio is subscribed. This handler also covers the
			// first-isolation radio, because checking that one unchecks this one.
			RadioButton rdo = (RadioButton) eventSender;
			// we have two radios here but we just need to track one of the underlying options (as they are mutually exclusive)
			_localAnalysisOptions.EpisodeIntervalPreviousUse = rdo.Checked;
			// Exactly one day count is enabled at a time. With previous isolation on, the previous
			// count is editable and the first count is locked.
			TimeInterval_PreviousIsolationNumericUpDown.Enabled = _localAnalysisOptions.EpisodeIntervalPreviousUse;
			TimeInterval_FirstIsolationNumericUpDown.Enabled = !_localAnalysisOptions.EpisodeIntervalPreviousUse;
		}

		/// <summary>
		/// The two sub-panels keep their selections while disabled.
		/// </summary>
		private void Phenotype_ConsiderResistancePhenotypeCheckbox_CheckStateChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			// The sender is the phenotype checkbox, despite the variable name.
			CheckBox rdo = (CheckBox) eventSender;
			_localAnalysisOptions.PhenotypeDefinitionUse = rdo.Checked;
			// disable the rest of the controls in this form if this checkbox is off
			Phenotype_MajorMinorDifferencesFrame.Enabled = rdo.Checked;
			// Browse sits inside this frame, so it is also locked while the phenotype is off,
			// whatever the "consider all" radio holds.
			Phenotype_AnibioticsFrame.Enabled = rdo.Checked;
		}

		/// <summary>
		/// The chosen antibiotics are read from Globals.s_analysisOptions after the picker is
		/// disposed. ToArray gives these options their own array rather than sharing the global
		/// one.
		/// </summary>
		private void Phenotype_Abx_BrowseButton_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			// The using block disposes the picker only after all three calls below have run.
			using (frmBrowseAntibiotics frmBA = new frmBrowseAntibiotics())
			{
				frmBA.p_BrowseAntibioticsReason = "ANALYSIS: ONE-PER-PATIENT BY PHENOTYPE";
				// The list is loaded before the picker is shown, and the result is taken after it
				// closes.
				frmBA.GetAntibiotics();
				// Shown modally with this form as its owner, so the call returns only when the
				// picker closes.
				FormHelper.ShowModalChild(this, frmBA, false, FormStartPosition.CenterParent);
				frmBA.RetrieveFormOptions();
			}
			// not quite sure why this is necessary to reset into the session here
			_localAnalysisOptions.ByPhenotypeAntibiotics = Globals.s_analysisOptions.ByPhenotypeAntibiotics.ToArray();
		}

		/// <summary>
		/// Browse can be used only while "Select antibiotics" is the choice.
		/// </summary>
		private void Phenotype_Abx_ConsiderAllRadioButton_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			// Only the "consider all" radio has a handler. Checking "select antibiotics" unchecks
			// it, which stores false and re-enables Browse.
			RadioButton rdo = (RadioButton) eventSender;
			_localAnalysisOptions.PhenotypeAntibioticsAllUse = rdo.Checked;
			Phenotype_Abx_BrowseButton.Enabled = !rdo.Checked;
		}

		/// <summary>
		/// The major-and-minor radio has no handler. Checking it unchecks this one, which stores
		/// false.
		/// </summary>
		private void Phenotype_MajorMinor_MajorDifferencesRadioButton_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			RadioButton rdo = (RadioButton) eventSender;
			// Storing the checked state of this radio alone covers both choices, since the pair is
			// mutually exclusive.
			_localAnalysisOptions.PhenotypeDifferencesMajorUse = rdo.Checked;
		}
	}
}
