/*
 * Lets the user edit the program-wide alert settings held in Globals.s_analysisAlerts. On Load,
 * each checkbox and the three percentage boxes are filled from that global. OK writes every
 * control back into the same storage through a ref local and closes the form. Cancel closes the
 * form without writing anything. Two master checkboxes enable or disable the controls that depend
 * on them, and ApplyTranslations swaps the designer's English captions for resource strings.
 */
using System;
using System.Windows.Forms;
using TorroTec;

namespace CALNEVIO
{
	internal class AlertConfigurationForm : FormTemplate
	{


        /// <summary>
        /// Enables the threshold panel only while the box is ticked. The designer starts the box
        /// ticked, so a stored false in Load changes the state, fires this handler and greys out
        /// the panel; a stored true changes nothing and the panel stays enabled.
        /// </summary>
        private void ShowLowFrequencyResultsCheckbox_CheckStateChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            CheckBox checkBox = (CheckBox)eventSender;
            LowFrequencyAlertsPanel.Enabled = checkBox.Checked;
        }

        /// <summary>
        /// Toggles the priority and alert-type groups together. The master checkbox sits directly
        /// in MicrobiologicalAlertsGroupBox, outside both groups, so it stays clickable while they
        /// are disabled.
        /// </summary>
        private void ShowMicrobiologicalAlertsCheckbox_CheckStateChanged(System.Object eventSender, System.EventArgs eventArgs)
        {
            var checkBox = (CheckBox)eventSender;
            PriorityGroupBox.Enabled = checkBox.Checked;
            AlertTypeGroupBox.Enabled = checkBox.Checked;
        }

        private void OkButton_Click(System.Object s, System.EventArgs e)
        {
            // Set the alert configuration global values
	        ref AnalysisAlerts l = ref Globals.s_analysisAlerts;
            l.ShowMicrobiologicalAlerts = ShowMicrobiologicalAlertsCheckbox.Checked;
            l.ShowLowFrequencyAlerts = ShowLowFrequencyResultsCheckbox.Checked;
            l.ShowInvalidData = ShowRecordsWithInvalidDataCheckbox.Checked;
            l.HighPriority = HighPriorityCheckbox.Checked;
            l.MediumPriority = MediumPriorityCheckbox.Checked;
            l.LowPriority = LowPriorityCheckbox.Checked;
            l.QualityControl = QualityControlAlertCheckbox.Checked;
            l.ImportantSpecies = ImportantSpeciesCheckbox.Checked;
            l.ImportantResistance = ImportantAbxResistanceCheckbox.Checked;
            l.SaveIsolate = SaveTheIsolateCheckbox.Checked;
            l.SendToReferenceLaboratory = SendToReferenceLabCheckbox.Checked;
            l.InfectionControl = InfectionControlCheckbox.Checked;
            l.TherapyComment = TherapyCommentCheckbox.Checked;
            l.OtherAlert = OtherAlertCheckbox.Checked;
            // A threshold is replaced only when its text parses as an int. For example, "12"
            // stores 12, while "" or "abc" leave the earlier value in place. Values such as "-3"
            // or "250" are stored as typed, since no range is applied. Index 1 is the
            // infrequently-tested box, 2 the non-susceptible box and 3 the susceptible box,
            // matching the order Load uses.
            if (int.TryParse(InfrequentlyTestedAntibioticTextBox.Text, out var perT)) l.BacTrackUncommonPerct[1] = perT;
            if (int.TryParse(NonSusceptibleInfrequent.Text, out var perXD)) l.BacTrackUncommonPerct[2] = perXD;
            if (int.TryParse(SusceptibleInfrequent.Text, out var perS)) l.BacTrackUncommonPerct[3] = perS;
            // The form closes without setting a DialogResult. Callers see the new settings only
            // through the global.
            Close();
        }

        /// <summary>
        /// Edits are discarded because nothing is written. The next Load refills the controls from
        /// the unchanged global.
        /// </summary>
        private void Cancel_Button_Click(System.Object s, System.EventArgs e)
        {
            Close();
        }

        private void AlertConfigurationForm_Load(System.Object eventSender, System.EventArgs eventArgs)
        {
	        // Reads through a ref to the same global that OkButton_Click writes, so the form
	        // always opens showing the current stored state.
	        ref AnalysisAlerts l = ref Globals.s_analysisAlerts;
            // Initialize the gui to show the global alert configuration values
            ShowMicrobiologicalAlertsCheckbox.Checked = l.ShowMicrobiologicalAlerts;
            ShowLowFrequencyResultsCheckbox.Checked = l.ShowLowFrequencyAlerts;
            ShowRecordsWithInvalidDataCheckbox.Checked = l.ShowInvalidData;
            HighPriorityCheckbox.Checked = l.HighPriority;
            MediumPriorityCheckbox.Checked = l.MediumPriority;
            LowPriorityCheckbox.Checked = l.LowPriority;
            QualityControlAlertCheckbox.Checked = l.QualityControl;
            ImportantSpeciesCheckbox.Checked = l.ImportantSpecies;
            ImportantAbxResistanceCheckbox.Checked = l.ImportantResistance;
            SaveTheIsolateCheckbox.Checked = l.SaveIsolate;
            SendToReferenceLabCheckbox.Checked = l.SendToReferenceLaboratory;
            InfectionControlCheckbox.Checked = l.InfectionControl;
            TherapyCommentCheckbox.Checked = l.TherapyComment;
            OtherAlertCheckbox.Checked = l.OtherAlert;
            // Only entries 1 to 3 of BacTrackUncommonPerct are shown or edited here. Each replaces
            // the designer's default text of "5".
            InfrequentlyTestedAntibioticTextBox.Text = l.BacTrackUncommonPerct[1].ToString();
            NonSusceptibleInfrequent.Text = l.BacTrackUncommonPerct[2].ToString();
            SusceptibleInfrequent.Text = l.BacTrackUncommonPerct[3].ToString();
        }

        /// <summary>
        /// Shared by all three percentage boxes. Selecting the whole text on focus means typing a
        /// new number replaces the old one instead of appending to it.
        /// </summary>
        private void txtBacTrackPerct_Enter(System.Object eventSender, System.EventArgs eventArgs)
        {
            var textBox = (TextBox)eventSender;
            textBox.SelectionStart = 0;
            textBox.SelectionLength = textBox.TextLength;
        }

        /// <summary>
        /// InitializeComponent builds the controls and wires every event handler, including Load.
        /// It must run before any handler can fire.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode()]
		public AlertConfigurationForm() : base()
		{
			//This call is required by the Windows Form Designer.
			InitializeComponent();
		}

		//Form overrides dispose to clean up the component list.
		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool Disposing)
		{
			// The components container is released only on an explicit dispose, not during
			// finalization. Base disposal runs in both cases.
			if (Disposing)
			{
				if ((components != null))
				{
					components.Dispose();
				}
			}
			base.Dispose(Disposing);
		}
		/// <summary>
		/// Container that owns ToolTip1, so the tooltip is released along with it in Dispose.
		/// </summary>
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// AlertTypeGroupBox and PriorityGroupBox are enabled or disabled as a pair by
		/// ShowMicrobiologicalAlertsCheckbox.
		/// </summary>
		internal System.Windows.Forms.GroupBox AlertTypeGroupBox;
		internal System.Windows.Forms.GroupBox PriorityGroupBox;
		public System.Windows.Forms.ToolTip ToolTip1;
		public System.Windows.Forms.Button Cancel_Button;
		public System.Windows.Forms.CheckBox ShowMicrobiologicalAlertsCheckbox;
		public System.Windows.Forms.CheckBox OtherAlertCheckbox;
		public System.Windows.Forms.CheckBox HighPriorityCheckbox;
		public System.Windows.Forms.CheckBox LowPriorityCheckbox;
		public System.Windows.Forms.CheckBox MediumPriorityCheckbox;
		public System.Windows.Forms.CheckBox TherapyCommentCheckbox;
		public System.Windows.Forms.CheckBox QualityControlAlertCheckbox;
		public System.Windows.Forms.CheckBox SendToReferenceLabCheckbox;
		public System.Windows.Forms.CheckBox InfectionControlCheckbox;
		public System.Windows.Forms.CheckBox ImportantAbxResistanceCheckbox;
		public System.Windows.Forms.CheckBox ImportantSpeciesCheckbox;
		public System.Windows.Forms.CheckBox SaveTheIsolateCheckbox;
		public System.Windows.Forms.GroupBox MicrobiologicalAlertsGroupBox;
		public System.Windows.Forms.CheckBox ShowRecordsWithInvalidDataCheckbox;
		public System.Windows.Forms.GroupBox InvalidDataGroupBox;
		/// <summary>
		/// Holds the three percentage boxes and their labels. Disabling the panel disables all of
		/// its children at once.
		/// </summary>
		internal System.Windows.Forms.Panel LowFrequencyAlertsPanel;
		public System.Windows.Forms.CheckBox ShowLowFrequencyResultsCheckbox;
		/// <summary>
		/// The three text boxes carry the thresholds stored in BacTrackUncommonPerct at indices 1,
		/// 2 and 3 respectively.
		/// </summary>
		public System.Windows.Forms.TextBox InfrequentlyTestedAntibioticTextBox;
		public System.Windows.Forms.TextBox NonSusceptibleInfrequent;
		public System.Windows.Forms.TextBox SusceptibleInfrequent;
		public System.Windows.Forms.Label ToUseThisFeatureLabel;
		public System.Windows.Forms.Label FrequencyAlertsLabel;
		public System.Windows.Forms.Label PercentLabel_1;
		public System.Windows.Forms.Label InfrequentlyTestedAbxLabel;
		public System.Windows.Forms.Label NonSusceptibleInfrequentLabel;
		public System.Windows.Forms.Label SusceptibleInfrequentLabel;
		public System.Windows.Forms.Label LessThanLabel_0;
		public System.Windows.Forms.Label LessThanLabel_1;
		public System.Windows.Forms.Label LessThanLabel_2;
		public System.Windows.Forms.Label PercentLabel_0;
		public System.Windows.Forms.Label PercentLabel_2;
		public System.Windows.Forms.GroupBox FrequencyAlertsGroupBox;
		public System.Windows.Forms.Button OkButton;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AlertConfigurationForm));
			ToolTip1 = new ToolTip(components);
			Cancel_Button = new System.Windows.Forms.Button();
			Cancel_Button.Click += new System.EventHandler(Cancel_Button_Click);
			MicrobiologicalAlertsGroupBox = new System.Windows.Forms.GroupBox();
			PriorityGroupBox = new System.Windows.Forms.GroupBox();
			HighPriorityCheckbox = new System.Windows.Forms.CheckBox();
			MediumPriorityCheckbox = new System.Windows.Forms.CheckBox();
			LowPriorityCheckbox = new System.Windows.Forms.CheckBox();
			AlertTypeGroupBox = new System.Windows.Forms.GroupBox();
			QualityControlAlertCheckbox = new System.Windows.Forms.CheckBox();
			SaveTheIsolateCheckbox = new System.Windows.Forms.CheckBox();
			OtherAlertCheckbox = new System.Windows.Forms.CheckBox();
			ImportantSpeciesCheckbox = new System.Windows.Forms.CheckBox();
			ImportantAbxResistanceCheckbox = new System.Windows.Forms.CheckBox();
			InfectionControlCheckbox = new System.Windows.Forms.CheckBox();
			SendToReferenceLabCheckbox = new System.Windows.Forms.CheckBox();
			TherapyCommentCheckbox = new System.Windows.Forms.CheckBox();
			ShowMicrobiologicalAlertsCheckbox = new System.Windows.Forms.CheckBox();
			ShowMicrobiologicalAlertsCheckbox.CheckStateChanged += new System.EventHandler(ShowMicrobiologicalAlertsCheckbox_CheckStateChanged);
			InvalidDataGroupBox = new System.Windows.Forms.GroupBox();
			ShowRecordsWithInvalidDataCheckbox = new System.Windows.Forms.CheckBox();
			FrequencyAlertsGroupBox = new System.Windows.Forms.GroupBox();
			LowFrequencyAlertsPanel = new System.Windows.Forms.Panel();
			InfrequentlyTestedAbxLabel = new System.Windows.Forms.Label();
			InfrequentlyTestedAntibioticTextBox = new System.Windows.Forms.TextBox();
			InfrequentlyTestedAntibioticTextBox.Enter += new System.EventHandler(txtBacTrackPerct_Enter);
			SusceptibleInfrequent = new System.Windows.Forms.TextBox();
			SusceptibleInfrequent.Enter += new System.EventHandler(txtBacTrackPerct_Enter);
			NonSusceptibleInfrequent = new System.Windows.Forms.TextBox();
			NonSusceptibleInfrequent.Enter += new System.EventHandler(txtBacTrackPerct_Enter);
			SusceptibleInfrequentLabel = new System.Windows.Forms.Label();
			PercentLabel_0 = new System.Windows.Forms.Label();
			LessThanLabel_2 = new System.Windows.Forms.Label();
			LessThanLabel_0 = new System.Windows.Forms.Label();
			PercentLabel_2 = new System.Windows.Forms.Label();
			NonSusceptibleInfrequentLabel = new System.Windows.Forms.Label();
			LessThanLabel_1 = new System.Windows.Forms.Label();
			PercentLabel_1 = new System.Windows.Forms.Label();
			ShowLowFrequencyResultsCheckbox = new System.Windows.Forms.CheckBox();
			ShowLowFrequencyResultsCheckbox.CheckStateChanged += new System.EventHandler(ShowLowFrequencyResultsCheckbox_CheckStateChanged);
			ToUseThisFeatureLabel = new System.Windows.Forms.Label();
			FrequencyAlertsLabel = new System.Windows.Forms.Label();
			OkButton = new System.Windows.Forms.Button();
			OkButton.Click += new System.EventHandler(OkButton_Click);
			MicrobiologicalAlertsGroupBox.SuspendLayout();
			PriorityGroupBox.SuspendLayout();
			AlertTypeGroupBox.SuspendLayout();
			InvalidDataGroupBox.SuspendLayout();
			FrequencyAlertsGroupBox.SuspendLayout();
			LowFrequencyAlertsPanel.SuspendLayout();
			SuspendLayout();
			//
			//Cancel_Button
			//
			Cancel_Button.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			Cancel_Button.BackColor = System.Drawing.SystemColors.Control;
			Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default;
			Cancel_Button.Font = Font;
			Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText;
			Cancel_Button.Location = new System.Drawing.Point(576, 41);
			Cancel_Button.Name = "Cancel_Button";
			Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No;
			Cancel_Button.Size = new System.Drawing.Size(113, 23);
			Cancel_Button.TabIndex = 32;
			Cancel_Button.Text = "&Cancel";
			Cancel_Button.UseVisualStyleBackColor = true;
			//
			//MicrobiologicalAlertsGroupBox
			//
			MicrobiologicalAlertsGroupBox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			MicrobiologicalAlertsGroupBox.BackColor = System.Drawing.SystemColors.Control;
			MicrobiologicalAlertsGroupBox.Controls.Add(PriorityGroupBox);
			MicrobiologicalAlertsGroupBox.Controls.Add(AlertTypeGroupBox);
			MicrobiologicalAlertsGroupBox.Controls.Add(ShowMicrobiologicalAlertsCheckbox);
			MicrobiologicalAlertsGroupBox.Font = Font;
			MicrobiologicalAlertsGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
			MicrobiologicalAlertsGroupBox.Location = new System.Drawing.Point(12, 12);
			MicrobiologicalAlertsGroupBox.Name = "MicrobiologicalAlertsGroupBox";
			MicrobiologicalAlertsGroupBox.Padding = new System.Windows.Forms.Padding(0);
			MicrobiologicalAlertsGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			MicrobiologicalAlertsGroupBox.Size = new System.Drawing.Size(558, 247);
			MicrobiologicalAlertsGroupBox.TabIndex = 0;
			MicrobiologicalAlertsGroupBox.TabStop = false;
			MicrobiologicalAlertsGroupBox.Text = "Microbiological alerts";
			//
			//PriorityGroupBox
			//
			PriorityGroupBox.Controls.Add(HighPriorityCheckbox);
			PriorityGroupBox.Controls.Add(MediumPriorityCheckbox);
			PriorityGroupBox.Controls.Add(LowPriorityCheckbox);
			PriorityGroupBox.Location = new System.Drawing.Point(15, 38);
			PriorityGroupBox.Name = "PriorityGroupBox";
			PriorityGroupBox.Size = new System.Drawing.Size(227, 95);
			PriorityGroupBox.TabIndex = 36;
			PriorityGroupBox.TabStop = false;
			PriorityGroupBox.Text = "Priority";
			//
			//HighPriorityCheckbox
			//
			HighPriorityCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			HighPriorityCheckbox.BackColor = System.Drawing.SystemColors.Control;
			HighPriorityCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			HighPriorityCheckbox.Font = Font;
			HighPriorityCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			HighPriorityCheckbox.Location = new System.Drawing.Point(6, 19);
			HighPriorityCheckbox.Name = "HighPriorityCheckbox";
			HighPriorityCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			HighPriorityCheckbox.Size = new System.Drawing.Size(215, 19);
			HighPriorityCheckbox.TabIndex = 10;
			HighPriorityCheckbox.Text = "High priority";
			HighPriorityCheckbox.UseVisualStyleBackColor = true;
			//
			//MediumPriorityCheckbox
			//
			MediumPriorityCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			MediumPriorityCheckbox.BackColor = System.Drawing.SystemColors.Control;
			MediumPriorityCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			MediumPriorityCheckbox.Font = Font;
			MediumPriorityCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			MediumPriorityCheckbox.Location = new System.Drawing.Point(6, 43);
			MediumPriorityCheckbox.Name = "MediumPriorityCheckbox";
			MediumPriorityCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			MediumPriorityCheckbox.Size = new System.Drawing.Size(215, 19);
			MediumPriorityCheckbox.TabIndex = 11;
			MediumPriorityCheckbox.Text = "Medium priority";
			MediumPriorityCheckbox.UseVisualStyleBackColor = true;
			//
			//LowPriorityCheckbox
			//
			LowPriorityCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			LowPriorityCheckbox.BackColor = System.Drawing.SystemColors.Control;
			LowPriorityCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			LowPriorityCheckbox.Font = Font;
			LowPriorityCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			LowPriorityCheckbox.Location = new System.Drawing.Point(6, 67);
			LowPriorityCheckbox.Name = "LowPriorityCheckbox";
			LowPriorityCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			LowPriorityCheckbox.Size = new System.Drawing.Size(215, 19);
			LowPriorityCheckbox.TabIndex = 12;
			LowPriorityCheckbox.Text = "Low priority";
			LowPriorityCheckbox.UseVisualStyleBackColor = true;
			//
			//AlertTypeGroupBox
			//
			AlertTypeGroupBox.Anchor = ((AnchorStyles)(((((int)AnchorStyles.Top | (int)AnchorStyles.Bottom) | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			AlertTypeGroupBox.Controls.Add(QualityControlAlertCheckbox);
			AlertTypeGroupBox.Controls.Add(SaveTheIsolateCheckbox);
			AlertTypeGroupBox.Controls.Add(OtherAlertCheckbox);
			AlertTypeGroupBox.Controls.Add(ImportantSpeciesCheckbox);
			AlertTypeGroupBox.Controls.Add(ImportantAbxResistanceCheckbox);
			AlertTypeGroupBox.Controls.Add(InfectionControlCheckbox);
			AlertTypeGroupBox.Controls.Add(SendToReferenceLabCheckbox);
			AlertTypeGroupBox.Controls.Add(TherapyCommentCheckbox);
			AlertTypeGroupBox.Location = new System.Drawing.Point(248, 38);
			AlertTypeGroupBox.Name = "AlertTypeGroupBox";
			AlertTypeGroupBox.Size = new System.Drawing.Size(307, 206);
			AlertTypeGroupBox.TabIndex = 35;
			AlertTypeGroupBox.TabStop = false;
			AlertTypeGroupBox.Text = "Alert type";
			//
			//QualityControlAlertCheckbox
			//
			QualityControlAlertCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			QualityControlAlertCheckbox.BackColor = System.Drawing.SystemColors.Control;
			QualityControlAlertCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			QualityControlAlertCheckbox.Font = Font;
			QualityControlAlertCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			QualityControlAlertCheckbox.Location = new System.Drawing.Point(6, 14);
			QualityControlAlertCheckbox.Name = "QualityControlAlertCheckbox";
			QualityControlAlertCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			QualityControlAlertCheckbox.Size = new System.Drawing.Size(295, 19);
			QualityControlAlertCheckbox.TabIndex = 2;
			QualityControlAlertCheckbox.Text = "Quality control alert";
			QualityControlAlertCheckbox.UseVisualStyleBackColor = true;
			//
			//SaveTheIsolateCheckbox
			//
			SaveTheIsolateCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			SaveTheIsolateCheckbox.BackColor = System.Drawing.SystemColors.Control;
			SaveTheIsolateCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			SaveTheIsolateCheckbox.Font = Font;
			SaveTheIsolateCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			SaveTheIsolateCheckbox.Location = new System.Drawing.Point(6, 84);
			SaveTheIsolateCheckbox.Name = "SaveTheIsolateCheckbox";
			SaveTheIsolateCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			SaveTheIsolateCheckbox.Size = new System.Drawing.Size(295, 19);
			SaveTheIsolateCheckbox.TabIndex = 5;
			SaveTheIsolateCheckbox.Text = "Save the isolate";
			SaveTheIsolateCheckbox.UseVisualStyleBackColor = true;
			//
			//OtherAlertCheckbox
			//
			OtherAlertCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			OtherAlertCheckbox.BackColor = System.Drawing.SystemColors.Control;
			OtherAlertCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			OtherAlertCheckbox.Font = Font;
			OtherAlertCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			OtherAlertCheckbox.Location = new System.Drawing.Point(6, 184);
			OtherAlertCheckbox.Name = "OtherAlertCheckbox";
			OtherAlertCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			OtherAlertCheckbox.Size = new System.Drawing.Size(295, 19);
			OtherAlertCheckbox.TabIndex = 9;
			OtherAlertCheckbox.Text = "Other alert";
			OtherAlertCheckbox.UseVisualStyleBackColor = true;
			//
			//ImportantSpeciesCheckbox
			//
			ImportantSpeciesCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			ImportantSpeciesCheckbox.BackColor = System.Drawing.SystemColors.Control;
			ImportantSpeciesCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			ImportantSpeciesCheckbox.Font = Font;
			ImportantSpeciesCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			ImportantSpeciesCheckbox.Location = new System.Drawing.Point(6, 36);
			ImportantSpeciesCheckbox.Name = "ImportantSpeciesCheckbox";
			ImportantSpeciesCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			ImportantSpeciesCheckbox.Size = new System.Drawing.Size(295, 19);
			ImportantSpeciesCheckbox.TabIndex = 3;
			ImportantSpeciesCheckbox.Text = "Important species";
			ImportantSpeciesCheckbox.UseVisualStyleBackColor = true;
			//
			//ImportantAbxResistanceCheckbox
			//
			ImportantAbxResistanceCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			ImportantAbxResistanceCheckbox.BackColor = System.Drawing.SystemColors.Control;
			ImportantAbxResistanceCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			ImportantAbxResistanceCheckbox.Font = Font;
			ImportantAbxResistanceCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			ImportantAbxResistanceCheckbox.Location = new System.Drawing.Point(6, 60);
			ImportantAbxResistanceCheckbox.Name = "ImportantAbxResistanceCheckbox";
			ImportantAbxResistanceCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			ImportantAbxResistanceCheckbox.Size = new System.Drawing.Size(295, 19);
			ImportantAbxResistanceCheckbox.TabIndex = 4;
			ImportantAbxResistanceCheckbox.Text = "Important antibiotic resistance";
			ImportantAbxResistanceCheckbox.UseVisualStyleBackColor = true;
			//
			//InfectionControlCheckbox
			//
			InfectionControlCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			InfectionControlCheckbox.BackColor = System.Drawing.SystemColors.Control;
			InfectionControlCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			InfectionControlCheckbox.Font = Font;
			InfectionControlCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			InfectionControlCheckbox.Location = new System.Drawing.Point(6, 134);
			InfectionControlCheckbox.Name = "InfectionControlCheckbox";
			InfectionControlCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			InfectionControlCheckbox.Size = new System.Drawing.Size(295, 19);
			InfectionControlCheckbox.TabIndex = 7;
			InfectionControlCheckbox.Text = "Infection control";
			InfectionControlCheckbox.UseVisualStyleBackColor = true;
			//
			//SendToReferenceLabCheckbox
			//
			SendToReferenceLabCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			SendToReferenceLabCheckbox.BackColor = System.Drawing.SystemColors.Control;
			SendToReferenceLabCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			SendToReferenceLabCheckbox.Font = Font;
			SendToReferenceLabCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			SendToReferenceLabCheckbox.Location = new System.Drawing.Point(6, 109);
			SendToReferenceLabCheckbox.Name = "SendToReferenceLabCheckbox";
			SendToReferenceLabCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			SendToReferenceLabCheckbox.Size = new System.Drawing.Size(295, 19);
			SendToReferenceLabCheckbox.TabIndex = 6;
			SendToReferenceLabCheckbox.Text = "Send to a reference laboratory";
			SendToReferenceLabCheckbox.UseVisualStyleBackColor = true;
			//
			//TherapyCommentCheckbox
			//
			TherapyCommentCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			TherapyCommentCheckbox.BackColor = System.Drawing.SystemColors.Control;
			TherapyCommentCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			TherapyCommentCheckbox.Font = Font;
			TherapyCommentCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			TherapyCommentCheckbox.Location = new System.Drawing.Point(6, 159);
			TherapyCommentCheckbox.Name = "TherapyCommentCheckbox";
			TherapyCommentCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			TherapyCommentCheckbox.Size = new System.Drawing.Size(295, 19);
			TherapyCommentCheckbox.TabIndex = 8;
			TherapyCommentCheckbox.Text = "Therapy comment";
			TherapyCommentCheckbox.UseVisualStyleBackColor = true;
			//
			//ShowMicrobiologicalAlertsCheckbox
			//
			ShowMicrobiologicalAlertsCheckbox.BackColor = System.Drawing.SystemColors.Control;
			ShowMicrobiologicalAlertsCheckbox.Checked = true;
			ShowMicrobiologicalAlertsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
			ShowMicrobiologicalAlertsCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			ShowMicrobiologicalAlertsCheckbox.Font = Font;
			ShowMicrobiologicalAlertsCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			ShowMicrobiologicalAlertsCheckbox.Location = new System.Drawing.Point(15, 15);
			ShowMicrobiologicalAlertsCheckbox.Name = "ShowMicrobiologicalAlertsCheckbox";
			ShowMicrobiologicalAlertsCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			ShowMicrobiologicalAlertsCheckbox.Size = new System.Drawing.Size(226, 17);
			ShowMicrobiologicalAlertsCheckbox.TabIndex = 1;
			ShowMicrobiologicalAlertsCheckbox.Text = "Show microbiological alerts";
			ShowMicrobiologicalAlertsCheckbox.UseVisualStyleBackColor = true;
			//
			//InvalidDataGroupBox
			//
			InvalidDataGroupBox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			InvalidDataGroupBox.BackColor = System.Drawing.SystemColors.Control;
			InvalidDataGroupBox.Controls.Add(ShowRecordsWithInvalidDataCheckbox);
			InvalidDataGroupBox.Font = Font;
			InvalidDataGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
			InvalidDataGroupBox.Location = new System.Drawing.Point(12, 455);
			InvalidDataGroupBox.Name = "InvalidDataGroupBox";
			InvalidDataGroupBox.Padding = new System.Windows.Forms.Padding(0);
			InvalidDataGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			InvalidDataGroupBox.Size = new System.Drawing.Size(558, 46);
			InvalidDataGroupBox.TabIndex = 29;
			InvalidDataGroupBox.TabStop = false;
			InvalidDataGroupBox.Text = "Invalid data";
			//
			//ShowRecordsWithInvalidDataCheckbox
			//
			ShowRecordsWithInvalidDataCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			ShowRecordsWithInvalidDataCheckbox.BackColor = System.Drawing.SystemColors.Control;
			ShowRecordsWithInvalidDataCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			ShowRecordsWithInvalidDataCheckbox.Font = Font;
			ShowRecordsWithInvalidDataCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			ShowRecordsWithInvalidDataCheckbox.Location = new System.Drawing.Point(15, 16);
			ShowRecordsWithInvalidDataCheckbox.Name = "ShowRecordsWithInvalidDataCheckbox";
			ShowRecordsWithInvalidDataCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			ShowRecordsWithInvalidDataCheckbox.Size = new System.Drawing.Size(540, 18);
			ShowRecordsWithInvalidDataCheckbox.TabIndex = 30;
			ShowRecordsWithInvalidDataCheckbox.Text = "Show records with invalid data";
			ShowRecordsWithInvalidDataCheckbox.UseVisualStyleBackColor = true;
			//
			//FrequencyAlertsGroupBox
			//
			FrequencyAlertsGroupBox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			FrequencyAlertsGroupBox.BackColor = System.Drawing.SystemColors.Control;
			FrequencyAlertsGroupBox.Controls.Add(LowFrequencyAlertsPanel);
			FrequencyAlertsGroupBox.Controls.Add(ShowLowFrequencyResultsCheckbox);
			FrequencyAlertsGroupBox.Controls.Add(ToUseThisFeatureLabel);
			FrequencyAlertsGroupBox.Controls.Add(FrequencyAlertsLabel);
			FrequencyAlertsGroupBox.Font = Font;
			FrequencyAlertsGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
			FrequencyAlertsGroupBox.Location = new System.Drawing.Point(12, 265);
			FrequencyAlertsGroupBox.Name = "FrequencyAlertsGroupBox";
			FrequencyAlertsGroupBox.Padding = new System.Windows.Forms.Padding(0);
			FrequencyAlertsGroupBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			FrequencyAlertsGroupBox.Size = new System.Drawing.Size(558, 184);
			FrequencyAlertsGroupBox.TabIndex = 13;
			FrequencyAlertsGroupBox.TabStop = false;
			FrequencyAlertsGroupBox.Text = "Frequency alerts";
			//
			//LowFrequencyAlertsPanel
			//
			LowFrequencyAlertsPanel.BorderStyle = BorderStyle.FixedSingle;
			LowFrequencyAlertsPanel.Controls.Add(InfrequentlyTestedAbxLabel);
			LowFrequencyAlertsPanel.Controls.Add(InfrequentlyTestedAntibioticTextBox);
			LowFrequencyAlertsPanel.Controls.Add(SusceptibleInfrequent);
			LowFrequencyAlertsPanel.Controls.Add(NonSusceptibleInfrequent);
			LowFrequencyAlertsPanel.Controls.Add(SusceptibleInfrequentLabel);
			LowFrequencyAlertsPanel.Controls.Add(PercentLabel_0);
			LowFrequencyAlertsPanel.Controls.Add(LessThanLabel_2);
			LowFrequencyAlertsPanel.Controls.Add(LessThanLabel_0);
			LowFrequencyAlertsPanel.Controls.Add(PercentLabel_2);
			LowFrequencyAlertsPanel.Controls.Add(NonSusceptibleInfrequentLabel);
			LowFrequencyAlertsPanel.Controls.Add(LessThanLabel_1);
			LowFrequencyAlertsPanel.Controls.Add(PercentLabel_1);
			LowFrequencyAlertsPanel.Location = new System.Drawing.Point(21, 40);
			LowFrequencyAlertsPanel.Name = "LowFrequencyAlertsPanel";
			LowFrequencyAlertsPanel.Size = new System.Drawing.Size(347, 82);
			LowFrequencyAlertsPanel.TabIndex = 29;
			//
			//InfrequentlyTestedAbxLabel
			//
			InfrequentlyTestedAbxLabel.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			InfrequentlyTestedAbxLabel.BackColor = System.Drawing.SystemColors.Control;
			InfrequentlyTestedAbxLabel.Cursor = System.Windows.Forms.Cursors.Default;
			InfrequentlyTestedAbxLabel.Font = Font;
			InfrequentlyTestedAbxLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			InfrequentlyTestedAbxLabel.Location = new System.Drawing.Point(3, 5);
			InfrequentlyTestedAbxLabel.Name = "InfrequentlyTestedAbxLabel";
			InfrequentlyTestedAbxLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			InfrequentlyTestedAbxLabel.Size = new System.Drawing.Size(267, 16);
			InfrequentlyTestedAbxLabel.TabIndex = 15;
			InfrequentlyTestedAbxLabel.Text = "Infrequently tested antibiotic";
			//
			//InfrequentlyTestedAntibioticTextBox
			//
			InfrequentlyTestedAntibioticTextBox.AcceptsReturn = true;
			InfrequentlyTestedAntibioticTextBox.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			InfrequentlyTestedAntibioticTextBox.BackColor = System.Drawing.SystemColors.Window;
			InfrequentlyTestedAntibioticTextBox.Cursor = System.Windows.Forms.Cursors.IBeam;
			InfrequentlyTestedAntibioticTextBox.Font = Font;
			InfrequentlyTestedAntibioticTextBox.ForeColor = System.Drawing.SystemColors.WindowText;
			InfrequentlyTestedAntibioticTextBox.Location = new System.Drawing.Point(291, 2);
			InfrequentlyTestedAntibioticTextBox.MaxLength = 0;
			InfrequentlyTestedAntibioticTextBox.Name = "InfrequentlyTestedAntibioticTextBox";
			InfrequentlyTestedAntibioticTextBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			InfrequentlyTestedAntibioticTextBox.Size = new System.Drawing.Size(25, 20);
			InfrequentlyTestedAntibioticTextBox.TabIndex = 17;
			InfrequentlyTestedAntibioticTextBox.Text = "5";
			//
			//SusceptibleInfrequent
			//
			SusceptibleInfrequent.AcceptsReturn = true;
			SusceptibleInfrequent.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			SusceptibleInfrequent.BackColor = System.Drawing.SystemColors.Window;
			SusceptibleInfrequent.Cursor = System.Windows.Forms.Cursors.IBeam;
			SusceptibleInfrequent.Font = Font;
			SusceptibleInfrequent.ForeColor = System.Drawing.SystemColors.WindowText;
			SusceptibleInfrequent.Location = new System.Drawing.Point(291, 55);
			SusceptibleInfrequent.MaxLength = 0;
			SusceptibleInfrequent.Name = "SusceptibleInfrequent";
			SusceptibleInfrequent.RightToLeft = System.Windows.Forms.RightToLeft.No;
			SusceptibleInfrequent.Size = new System.Drawing.Size(25, 20);
			SusceptibleInfrequent.TabIndex = 25;
			SusceptibleInfrequent.Text = "5";
			//
			//NonSusceptibleInfrequent
			//
			NonSusceptibleInfrequent.AcceptsReturn = true;
			NonSusceptibleInfrequent.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			NonSusceptibleInfrequent.BackColor = System.Drawing.SystemColors.Window;
			NonSusceptibleInfrequent.Cursor = System.Windows.Forms.Cursors.IBeam;
			NonSusceptibleInfrequent.Font = Font;
			NonSusceptibleInfrequent.ForeColor = System.Drawing.SystemColors.WindowText;
			NonSusceptibleInfrequent.Location = new System.Drawing.Point(291, 28);
			NonSusceptibleInfrequent.MaxLength = 0;
			NonSusceptibleInfrequent.Name = "NonSusceptibleInfrequent";
			NonSusceptibleInfrequent.RightToLeft = System.Windows.Forms.RightToLeft.No;
			NonSusceptibleInfrequent.Size = new System.Drawing.Size(25, 20);
			NonSusceptibleInfrequent.TabIndex = 21;
			NonSusceptibleInfrequent.Text = "5";
			//
			//SusceptibleInfrequentLabel
			//
			SusceptibleInfrequentLabel.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			SusceptibleInfrequentLabel.BackColor = System.Drawing.SystemColors.Control;
			SusceptibleInfrequentLabel.Cursor = System.Windows.Forms.Cursors.Default;
			SusceptibleInfrequentLabel.Font = Font;
			SusceptibleInfrequentLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			SusceptibleInfrequentLabel.Location = new System.Drawing.Point(3, 58);
			SusceptibleInfrequentLabel.Name = "SusceptibleInfrequentLabel";
			SusceptibleInfrequentLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			SusceptibleInfrequentLabel.Size = new System.Drawing.Size(267, 16);
			SusceptibleInfrequentLabel.TabIndex = 23;
			SusceptibleInfrequentLabel.Text = "Susceptible infrequent";
			//
			//PercentLabel_0
			//
			PercentLabel_0.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			PercentLabel_0.BackColor = System.Drawing.SystemColors.Control;
			PercentLabel_0.Cursor = System.Windows.Forms.Cursors.Default;
			PercentLabel_0.Font = Font;
			PercentLabel_0.ForeColor = System.Drawing.SystemColors.ControlText;
			PercentLabel_0.Location = new System.Drawing.Point(322, 5);
			PercentLabel_0.Name = "PercentLabel_0";
			PercentLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
			PercentLabel_0.Size = new System.Drawing.Size(20, 16);
			PercentLabel_0.TabIndex = 18;
			PercentLabel_0.Text = "%";
			//
			//LessThanLabel_2
			//
			LessThanLabel_2.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			LessThanLabel_2.BackColor = System.Drawing.SystemColors.Control;
			LessThanLabel_2.Cursor = System.Windows.Forms.Cursors.Default;
			LessThanLabel_2.Font = Font;
			LessThanLabel_2.ForeColor = System.Drawing.SystemColors.ControlText;
			LessThanLabel_2.Location = new System.Drawing.Point(276, 58);
			LessThanLabel_2.Name = "LessThanLabel_2";
			LessThanLabel_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
			LessThanLabel_2.Size = new System.Drawing.Size(9, 16);
			LessThanLabel_2.TabIndex = 24;
			LessThanLabel_2.Text = "<";
			//
			//LessThanLabel_0
			//
			LessThanLabel_0.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			LessThanLabel_0.BackColor = System.Drawing.SystemColors.Control;
			LessThanLabel_0.Cursor = System.Windows.Forms.Cursors.Default;
			LessThanLabel_0.Font = Font;
			LessThanLabel_0.ForeColor = System.Drawing.SystemColors.ControlText;
			LessThanLabel_0.Location = new System.Drawing.Point(276, 5);
			LessThanLabel_0.Name = "LessThanLabel_0";
			LessThanLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
			LessThanLabel_0.Size = new System.Drawing.Size(9, 16);
			LessThanLabel_0.TabIndex = 16;
			LessThanLabel_0.Text = "<";
			//
			//PercentLabel_2
			//
			PercentLabel_2.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			PercentLabel_2.BackColor = System.Drawing.SystemColors.Control;
			PercentLabel_2.Cursor = System.Windows.Forms.Cursors.Default;
			PercentLabel_2.Font = Font;
			PercentLabel_2.ForeColor = System.Drawing.SystemColors.ControlText;
			PercentLabel_2.Location = new System.Drawing.Point(322, 57);
			PercentLabel_2.Name = "PercentLabel_2";
			PercentLabel_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
			PercentLabel_2.Size = new System.Drawing.Size(19, 16);
			PercentLabel_2.TabIndex = 26;
			PercentLabel_2.Text = "%";
			//
			//NonSusceptibleInfrequentLabel
			//
			NonSusceptibleInfrequentLabel.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			NonSusceptibleInfrequentLabel.BackColor = System.Drawing.SystemColors.Control;
			NonSusceptibleInfrequentLabel.Cursor = System.Windows.Forms.Cursors.Default;
			NonSusceptibleInfrequentLabel.Font = Font;
			NonSusceptibleInfrequentLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			NonSusceptibleInfrequentLabel.Location = new System.Drawing.Point(3, 31);
			NonSusceptibleInfrequentLabel.Name = "NonSusceptibleInfrequentLabel";
			NonSusceptibleInfrequentLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			NonSusceptibleInfrequentLabel.Size = new System.Drawing.Size(267, 17);
			NonSusceptibleInfrequentLabel.TabIndex = 19;
			NonSusceptibleInfrequentLabel.Text = "Non-susceptible infrequent";
			//
			//LessThanLabel_1
			//
			LessThanLabel_1.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			LessThanLabel_1.BackColor = System.Drawing.SystemColors.Control;
			LessThanLabel_1.Cursor = System.Windows.Forms.Cursors.Default;
			LessThanLabel_1.Font = Font;
			LessThanLabel_1.ForeColor = System.Drawing.SystemColors.ControlText;
			LessThanLabel_1.Location = new System.Drawing.Point(276, 31);
			LessThanLabel_1.Name = "LessThanLabel_1";
			LessThanLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			LessThanLabel_1.Size = new System.Drawing.Size(9, 16);
			LessThanLabel_1.TabIndex = 20;
			LessThanLabel_1.Text = "<";
			//
			//PercentLabel_1
			//
			PercentLabel_1.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			PercentLabel_1.BackColor = System.Drawing.SystemColors.Control;
			PercentLabel_1.Cursor = System.Windows.Forms.Cursors.Default;
			PercentLabel_1.Font = Font;
			PercentLabel_1.ForeColor = System.Drawing.SystemColors.ControlText;
			PercentLabel_1.Location = new System.Drawing.Point(322, 31);
			PercentLabel_1.Name = "PercentLabel_1";
			PercentLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
			PercentLabel_1.Size = new System.Drawing.Size(19, 16);
			PercentLabel_1.TabIndex = 22;
			PercentLabel_1.Text = "%";
			//
			//ShowLowFrequencyResultsCheckbox
			//
			ShowLowFrequencyResultsCheckbox.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			ShowLowFrequencyResultsCheckbox.BackColor = System.Drawing.SystemColors.Control;
			ShowLowFrequencyResultsCheckbox.Checked = true;
			ShowLowFrequencyResultsCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
			ShowLowFrequencyResultsCheckbox.Cursor = System.Windows.Forms.Cursors.Default;
			ShowLowFrequencyResultsCheckbox.Font = Font;
			ShowLowFrequencyResultsCheckbox.ForeColor = System.Drawing.SystemColors.ControlText;
			ShowLowFrequencyResultsCheckbox.Location = new System.Drawing.Point(15, 20);
			ShowLowFrequencyResultsCheckbox.Name = "ShowLowFrequencyResultsCheckbox";
			ShowLowFrequencyResultsCheckbox.RightToLeft = System.Windows.Forms.RightToLeft.No;
			ShowLowFrequencyResultsCheckbox.Size = new System.Drawing.Size(540, 17);
			ShowLowFrequencyResultsCheckbox.TabIndex = 14;
			ShowLowFrequencyResultsCheckbox.Text = "Show low frequency results";
			ShowLowFrequencyResultsCheckbox.UseVisualStyleBackColor = true;
			//
			//ToUseThisFeatureLabel
			//
			ToUseThisFeatureLabel.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			ToUseThisFeatureLabel.BackColor = System.Drawing.SystemColors.Control;
			ToUseThisFeatureLabel.Cursor = System.Windows.Forms.Cursors.Default;
			ToUseThisFeatureLabel.Font = Font;
			ToUseThisFeatureLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			ToUseThisFeatureLabel.Location = new System.Drawing.Point(3, 160);
			ToUseThisFeatureLabel.Name = "ToUseThisFeatureLabel";
			ToUseThisFeatureLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			ToUseThisFeatureLabel.Size = new System.Drawing.Size(552, 15);
			ToUseThisFeatureLabel.TabIndex = 28;
			ToUseThisFeatureLabel.Text = "To use this feature, select BacTrack and Build Dictionary.";
			//
			//FrequencyAlertsLabel
			//
			FrequencyAlertsLabel.Anchor = ((AnchorStyles)((((int)AnchorStyles.Top | (int)AnchorStyles.Left) | (int)AnchorStyles.Right)));
			FrequencyAlertsLabel.BackColor = System.Drawing.SystemColors.Control;
			FrequencyAlertsLabel.Cursor = System.Windows.Forms.Cursors.Default;
			FrequencyAlertsLabel.Font = Font;
			FrequencyAlertsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
			FrequencyAlertsLabel.Location = new System.Drawing.Point(3, 135);
			FrequencyAlertsLabel.Name = "FrequencyAlertsLabel";
			FrequencyAlertsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
			FrequencyAlertsLabel.Size = new System.Drawing.Size(552, 15);
			FrequencyAlertsLabel.TabIndex = 27;
			FrequencyAlertsLabel.Text = "Frequency alerts are based on historic data from your laboratory.";
			//
			//OkButton
			//
			OkButton.Anchor = ((AnchorStyles)((int)AnchorStyles.Top | (int)AnchorStyles.Right));
			OkButton.BackColor = System.Drawing.SystemColors.Control;
			OkButton.Cursor = System.Windows.Forms.Cursors.Default;
			OkButton.Font = Font;
			OkButton.ForeColor = System.Drawing.SystemColors.ControlText;
			OkButton.Location = new System.Drawing.Point(576, 12);
			OkButton.Name = "OkButton";
			OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
			OkButton.Size = new System.Drawing.Size(113, 23);
			OkButton.TabIndex = 31;
			OkButton.Text = "&OK";
			OkButton.UseVisualStyleBackColor = true;
			//
			//AlertConfigurationForm
			//
			AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			BackColor = System.Drawing.SystemColors.Control;
			ClientSize = new System.Drawing.Size(701, 514);
			Controls.Add(Cancel_Button);
			Controls.Add(MicrobiologicalAlertsGroupBox);
			Controls.Add(InvalidDataGroupBox);
			Controls.Add(FrequencyAlertsGroupBox);
			Controls.Add(OkButton);
			Cursor = System.Windows.Forms.Cursors.Default;
			Font = Font;
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
			Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			Location = new System.Drawing.Point(35, 68);
			MaximizeBox = false;
			MinimizeBox = false;
			MinimumSize = new System.Drawing.Size(717, 553);
			Name = "AlertConfigurationForm";
			RightToLeft = System.Windows.Forms.RightToLeft.No;
			ShowInTaskbar = false;
			StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			Text = "Alerts";
			MicrobiologicalAlertsGroupBox.ResumeLayout(false);
			PriorityGroupBox.ResumeLayout(false);
			AlertTypeGroupBox.ResumeLayout(false);
			InvalidDataGroupBox.ResumeLayout(false);
			FrequencyAlertsGroupBox.ResumeLayout(false);
			LowFrequencyAlertsPanel.ResumeLayout(false);
			LowFrequencyAlertsPanel.PerformLayout();
			Load += new System.EventHandler(AlertConfigurationForm_Load);
			ResumeLayout(false);
		}
		/// <summary>
		/// Replaces the captions set in InitializeComponent with resource strings. The "&lt;" and
		/// "%" labels and the percentage values are left untouched.
		/// </summary>
		protected override void ApplyTranslations()
		{
			Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
			// Unlike every other caption here, this one is reassigned the same literal text the
			// designer gave it, not a resource string.
			MicrobiologicalAlertsGroupBox.Text = "Microbiological alerts";
			ShowMicrobiologicalAlertsCheckbox.Text = TorroTec.TorroTec_Resources.Resources.MicrobiologicalAlerts;
			OtherAlertCheckbox.Text = TorroTec.TorroTec_Resources.Resources.OtherAlert;
			HighPriorityCheckbox.Text = TorroTec.TorroTec_Resources.Resources.HighPriority;
			LowPriorityCheckbox.Text = TorroTec.TorroTec_Resources.Resources.LowPriority;
			MediumPriorityCheckbox.Text = TorroTec.TorroTec_Resources.Resources.MediumPriority;
			TherapyCommentCheckbox.Text = TorroTec.TorroTec_Resources.Resources.TherapyComment;
			QualityControlAlertCheckbox.Text = TorroTec.TorroTec_Resources.Resources.QualityControlAlert;
			SendToReferenceLabCheckbox.Text = TorroTec.TorroTec_Resources.Resources.SendToAReferenceLaboratory;
			InfectionControlCheckbox.Text = TorroTec.TorroTec_Resources.Resources.InfectionControlAlert;
			ImportantAbxResistanceCheckbox.Text = TorroTec.TorroTec_Resources.Resources.ImportantAntibioticResistance;
			ImportantSpeciesCheckbox.Text = TorroTec.TorroTec_Resources.Resources.ImportantSpecies;
			SaveTheIsolateCheckbox.Text = TorroTec.TorroTec_Resources.Resources.SaveTheIsolate;
			AlertTypeGroupBox.Text = TorroTec.TorroTec_Resources.Resources.AlertType;
			PriorityGroupBox.Text = TorroTec.TorroTec_Resources.Resources.Priority;
			InvalidDataGroupBox.Text = TorroTec.TorroTec_Resources.Resources.InvalidData;
			ShowRecordsWithInvalidDataCheckbox.Text = TorroTec.TorroTec_Resources.Resources.ShowRecordsWithInvalidData;
			FrequencyAlertsGroupBox.Text = TorroTec.TorroTec_Resources.Resources.FrequencyAlerts;
			ShowLowFrequencyResultsCheckbox.Text = TorroTec.TorroTec_Resources.Resources.ShowLowFrequencyResults;
			ToUseThisFeatureLabel.Text = TorroTec.TorroTec_Resources.Resources.ToUseThisFeatureSelectBacTrackAndBuildDictionary;
			FrequencyAlertsLabel.Text = TorroTec.TorroTec_Resources.Resources.FrequencyAlertsAreBasedOnHistoricDataFromYourLaboratory;
			InfrequentlyTestedAbxLabel.Text = TorroTec.TorroTec_Resources.Resources.InfrequentlyTestedAntibiotic;
			NonSusceptibleInfrequentLabel.Text = TorroTec.TorroTec_Resources.Resources.NonSusceptibleInfrequent;
			SusceptibleInfrequentLabel.Text = TorroTec.TorroTec_Resources.Resources.SusceptibleInfrequent;
			OkButton.Text = TorroTec.TorroTec_Resources.Resources.OK1;
			Text = TorroTec.TorroTec_Resources.Resources.Alerts;
		}
	}
}
