/*
 * Shows a dialog that asks how to go on after saving an isolate and lists the alerts raised for
 * it. The caller passes the isolate origin, indices into the combined expert-rule table and alert
 * flags. On Load, LoadForm lists the rules that qualify, adjusts the choices to the origin and
 * sizes the window by whether any alert flag is set. After OK closes the form with
 * DialogResult.OK, the caller reads RetrieveFormOptions for the chosen DataEntryInitMode.
 */
#region

using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;
using TorroTec.TorroTec_Resources;

#endregion

namespace CALNEVIO
{
    class SaveIsolateOptions : FormTemplate
    {
        #region Component Designer generated code

        /// <summary>
        /// Builds the controls only; the isolate data that LoadForm reads is set only by the public
        /// constructor.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private SaveIsolateOptions()
        {
            InitializeComponent();
        }
        
        /// <summary>
        /// Every alert checkbox has AutoCheck off and starts disabled, so only code can tick it;
        /// all eight share UpdateAlertCheckboxColors, and Load is wired last so LoadForm runs when
        /// the form is shown.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            AlertsGroupBox = new GroupBox();
            AlertRulesListBox = new ListBox();
            QualityControlAlertCheckbox = new CheckBox();
            QualityControlAlertCheckbox.CheckedChanged += UpdateAlertCheckboxColors;
            OtherAlertCheckbox = new CheckBox();
            OtherAlertCheckbox.CheckedChanged += UpdateAlertCheckboxColors;
            TherapyCommentCheckbox = new CheckBox();
            TherapyCommentCheckbox.CheckedChanged += UpdateAlertCheckboxColors;
            ImportantResistanceCheckbox = new CheckBox();
            ImportantResistanceCheckbox.CheckedChanged += UpdateAlertCheckboxColors;
            InfectionControlAlertCheckbox = new CheckBox();
            InfectionControlAlertCheckbox.CheckedChanged += UpdateAlertCheckboxColors;
            SendToAReferenceLaboratoryCheckbox = new CheckBox();
            SendToAReferenceLaboratoryCheckbox.CheckedChanged += UpdateAlertCheckboxColors;
            SaveTheIsolateCheckbox = new CheckBox();
            SaveTheIsolateCheckbox.CheckedChanged += UpdateAlertCheckboxColors;
            ImportantSpeciesCheckbox = new CheckBox();
            ImportantSpeciesCheckbox.CheckedChanged += UpdateAlertCheckboxColors;
            SaveIsolateQuestionsGroupBox = new GroupBox();
            SaveAndContinueWithLocationRadioButton = new RadioButton();
            SaveAndContinueWithPatientRadioButton = new RadioButton();
            SaveAndContinueWithSpecimenRadioButton = new RadioButton();
            SaveOnlyRadioButton = new RadioButton();
            Cancel_Button = new Button();
            OkButton = new Button();
            OkButton.Click += OkButton_Click;
            AlertsGroupBox.SuspendLayout();
            SaveIsolateQuestionsGroupBox.SuspendLayout();
            SuspendLayout();
            // 
            // AlertsGroupBox
            // 
            AlertsGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            AlertsGroupBox.BackColor = SystemColors.Control;
            AlertsGroupBox.Controls.Add(AlertRulesListBox);
            AlertsGroupBox.Controls.Add(QualityControlAlertCheckbox);
            AlertsGroupBox.Controls.Add(OtherAlertCheckbox);
            AlertsGroupBox.Controls.Add(TherapyCommentCheckbox);
            AlertsGroupBox.Controls.Add(ImportantResistanceCheckbox);
            AlertsGroupBox.Controls.Add(InfectionControlAlertCheckbox);
            AlertsGroupBox.Controls.Add(SendToAReferenceLaboratoryCheckbox);
            AlertsGroupBox.Controls.Add(SaveTheIsolateCheckbox);
            AlertsGroupBox.Controls.Add(ImportantSpeciesCheckbox);
            AlertsGroupBox.Font = Font;
            AlertsGroupBox.ForeColor = SystemColors.ControlText;
            AlertsGroupBox.Location = new Point(12, 127);
            AlertsGroupBox.Margin = new Padding(3, 2, 3, 2);
            AlertsGroupBox.Name = "AlertsGroupBox";
            AlertsGroupBox.Padding = new Padding(0);
            AlertsGroupBox.RightToLeft = RightToLeft.No;
            AlertsGroupBox.Size = new Size(423, 174);
            AlertsGroupBox.TabIndex = 7;
            AlertsGroupBox.TabStop = false;
            AlertsGroupBox.Text = "Alerts";
            // 
            // AlertRulesListBox
            // 
            AlertRulesListBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            AlertRulesListBox.BackColor = SystemColors.Window;
            AlertRulesListBox.Cursor = Cursors.Default;
            AlertRulesListBox.Font = Font;
            AlertRulesListBox.ForeColor = SystemColors.WindowText;
            AlertRulesListBox.Location = new Point(7, 109);
            AlertRulesListBox.Margin = new Padding(3, 2, 3, 2);
            AlertRulesListBox.Name = "AlertRulesListBox";
            AlertRulesListBox.RightToLeft = RightToLeft.No;
            AlertRulesListBox.Size = new Size(413, 56);
            AlertRulesListBox.TabIndex = 24;
            // 
            // QualityControlAlertCheckbox
            // 
            QualityControlAlertCheckbox.AutoCheck = false;
            QualityControlAlertCheckbox.AutoSize = true;
            QualityControlAlertCheckbox.BackColor = SystemColors.Control;
            QualityControlAlertCheckbox.Cursor = Cursors.Default;
            QualityControlAlertCheckbox.Enabled = false;
            QualityControlAlertCheckbox.Font = Font;
            QualityControlAlertCheckbox.ForeColor = SystemColors.ControlText;
            QualityControlAlertCheckbox.Location = new Point(3, 15);
            QualityControlAlertCheckbox.Margin = new Padding(3, 2, 3, 2);
            QualityControlAlertCheckbox.Name = "QualityControlAlertCheckbox";
            QualityControlAlertCheckbox.RightToLeft = RightToLeft.No;
            QualityControlAlertCheckbox.Size = new Size(116, 17);
            QualityControlAlertCheckbox.TabIndex = 21;
            QualityControlAlertCheckbox.Text = "Quality control alert";
            QualityControlAlertCheckbox.UseVisualStyleBackColor = true;
            // 
            // OtherAlertCheckbox
            // 
            OtherAlertCheckbox.AutoCheck = false;
            OtherAlertCheckbox.AutoSize = true;
            OtherAlertCheckbox.BackColor = SystemColors.Control;
            OtherAlertCheckbox.Cursor = Cursors.Default;
            OtherAlertCheckbox.Enabled = false;
            OtherAlertCheckbox.Font = Font;
            OtherAlertCheckbox.ForeColor = SystemColors.ControlText;
            OtherAlertCheckbox.Location = new Point(198, 78);
            OtherAlertCheckbox.Margin = new Padding(3, 2, 3, 2);
            OtherAlertCheckbox.Name = "OtherAlertCheckbox";
            OtherAlertCheckbox.RightToLeft = RightToLeft.No;
            OtherAlertCheckbox.Size = new Size(75, 17);
            OtherAlertCheckbox.TabIndex = 20;
            OtherAlertCheckbox.Text = "Other alert";
            OtherAlertCheckbox.UseVisualStyleBackColor = true;
            // 
            // TherapyCommentCheckbox
            // 
            TherapyCommentCheckbox.AutoCheck = false;
            TherapyCommentCheckbox.AutoSize = true;
            TherapyCommentCheckbox.BackColor = SystemColors.Control;
            TherapyCommentCheckbox.Cursor = Cursors.Default;
            TherapyCommentCheckbox.Enabled = false;
            TherapyCommentCheckbox.Font = Font;
            TherapyCommentCheckbox.ForeColor = SystemColors.ControlText;
            TherapyCommentCheckbox.Location = new Point(198, 57);
            TherapyCommentCheckbox.Margin = new Padding(3, 2, 3, 2);
            TherapyCommentCheckbox.Name = "TherapyCommentCheckbox";
            TherapyCommentCheckbox.RightToLeft = RightToLeft.No;
            TherapyCommentCheckbox.Size = new Size(111, 17);
            TherapyCommentCheckbox.TabIndex = 19;
            TherapyCommentCheckbox.Text = "Therapy comment";
            TherapyCommentCheckbox.UseVisualStyleBackColor = true;
            // 
            // ImportantResistanceCheckbox
            // 
            ImportantResistanceCheckbox.AutoCheck = false;
            ImportantResistanceCheckbox.AutoSize = true;
            ImportantResistanceCheckbox.BackColor = SystemColors.Control;
            ImportantResistanceCheckbox.Cursor = Cursors.Default;
            ImportantResistanceCheckbox.Enabled = false;
            ImportantResistanceCheckbox.Font = Font;
            ImportantResistanceCheckbox.ForeColor = SystemColors.ControlText;
            ImportantResistanceCheckbox.Location = new Point(3, 57);
            ImportantResistanceCheckbox.Margin = new Padding(3, 2, 3, 2);
            ImportantResistanceCheckbox.Name = "ImportantResistanceCheckbox";
            ImportantResistanceCheckbox.RightToLeft = RightToLeft.No;
            ImportantResistanceCheckbox.Size = new Size(121, 17);
            ImportantResistanceCheckbox.TabIndex = 12;
            ImportantResistanceCheckbox.Text = "Important resistance";
            ImportantResistanceCheckbox.UseVisualStyleBackColor = true;
            // 
            // InfectionControlAlertCheckbox
            // 
            InfectionControlAlertCheckbox.AutoCheck = false;
            InfectionControlAlertCheckbox.AutoSize = true;
            InfectionControlAlertCheckbox.BackColor = SystemColors.Control;
            InfectionControlAlertCheckbox.Cursor = Cursors.Default;
            InfectionControlAlertCheckbox.Enabled = false;
            InfectionControlAlertCheckbox.Font = Font;
            InfectionControlAlertCheckbox.ForeColor = SystemColors.ControlText;
            InfectionControlAlertCheckbox.Location = new Point(198, 36);
            InfectionControlAlertCheckbox.Margin = new Padding(3, 2, 3, 2);
            InfectionControlAlertCheckbox.Name = "InfectionControlAlertCheckbox";
            InfectionControlAlertCheckbox.RightToLeft = RightToLeft.No;
            InfectionControlAlertCheckbox.Size = new Size(125, 17);
            InfectionControlAlertCheckbox.TabIndex = 11;
            InfectionControlAlertCheckbox.Text = "Infection control alert";
            InfectionControlAlertCheckbox.UseVisualStyleBackColor = true;
            // 
            // SendToAReferenceLaboratoryCheckbox
            // 
            SendToAReferenceLaboratoryCheckbox.AutoCheck = false;
            SendToAReferenceLaboratoryCheckbox.AutoSize = true;
            SendToAReferenceLaboratoryCheckbox.BackColor = SystemColors.Control;
            SendToAReferenceLaboratoryCheckbox.Cursor = Cursors.Default;
            SendToAReferenceLaboratoryCheckbox.Enabled = false;
            SendToAReferenceLaboratoryCheckbox.Font = Font;
            SendToAReferenceLaboratoryCheckbox.ForeColor = SystemColors.ControlText;
            SendToAReferenceLaboratoryCheckbox.Location = new Point(198, 15);
            SendToAReferenceLaboratoryCheckbox.Margin = new Padding(3, 2, 3, 2);
            SendToAReferenceLaboratoryCheckbox.Name = "SendToAReferenceLaboratoryCheckbox";
            SendToAReferenceLaboratoryCheckbox.RightToLeft = RightToLeft.No;
            SendToAReferenceLaboratoryCheckbox.Size = new Size(169, 17);
            SendToAReferenceLaboratoryCheckbox.TabIndex = 10;
            SendToAReferenceLaboratoryCheckbox.Text = "Send to a reference laboratory";
            SendToAReferenceLaboratoryCheckbox.UseVisualStyleBackColor = true;
            // 
            // SaveTheIsolateCheckbox
            // 
            SaveTheIsolateCheckbox.AutoCheck = false;
            SaveTheIsolateCheckbox.AutoSize = true;
            SaveTheIsolateCheckbox.BackColor = SystemColors.Control;
            SaveTheIsolateCheckbox.Cursor = Cursors.Default;
            SaveTheIsolateCheckbox.Enabled = false;
            SaveTheIsolateCheckbox.Font = Font;
            SaveTheIsolateCheckbox.ForeColor = SystemColors.ControlText;
            SaveTheIsolateCheckbox.Location = new Point(3, 78);
            SaveTheIsolateCheckbox.Margin = new Padding(3, 2, 3, 2);
            SaveTheIsolateCheckbox.Name = "SaveTheIsolateCheckbox";
            SaveTheIsolateCheckbox.RightToLeft = RightToLeft.No;
            SaveTheIsolateCheckbox.Size = new Size(102, 17);
            SaveTheIsolateCheckbox.TabIndex = 9;
            SaveTheIsolateCheckbox.Text = "Save the isolate";
            SaveTheIsolateCheckbox.UseVisualStyleBackColor = true;
            // 
            // ImportantSpeciesCheckbox
            // 
            ImportantSpeciesCheckbox.AutoCheck = false;
            ImportantSpeciesCheckbox.AutoSize = true;
            ImportantSpeciesCheckbox.BackColor = SystemColors.Control;
            ImportantSpeciesCheckbox.Cursor = Cursors.Default;
            ImportantSpeciesCheckbox.Enabled = false;
            ImportantSpeciesCheckbox.Font = Font;
            ImportantSpeciesCheckbox.ForeColor = SystemColors.ControlText;
            ImportantSpeciesCheckbox.Location = new Point(3, 36);
            ImportantSpeciesCheckbox.Margin = new Padding(3, 2, 3, 2);
            ImportantSpeciesCheckbox.Name = "ImportantSpeciesCheckbox";
            ImportantSpeciesCheckbox.RightToLeft = RightToLeft.No;
            ImportantSpeciesCheckbox.Size = new Size(109, 17);
            ImportantSpeciesCheckbox.TabIndex = 8;
            ImportantSpeciesCheckbox.Text = "Important species";
            ImportantSpeciesCheckbox.UseVisualStyleBackColor = true;
            // 
            // SaveIsolateQuestionsGroupBox
            // 
            SaveIsolateQuestionsGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            SaveIsolateQuestionsGroupBox.BackColor = SystemColors.Control;
            SaveIsolateQuestionsGroupBox.Controls.Add(SaveAndContinueWithLocationRadioButton);
            SaveIsolateQuestionsGroupBox.Controls.Add(SaveAndContinueWithPatientRadioButton);
            SaveIsolateQuestionsGroupBox.Controls.Add(SaveAndContinueWithSpecimenRadioButton);
            SaveIsolateQuestionsGroupBox.Controls.Add(SaveOnlyRadioButton);
            SaveIsolateQuestionsGroupBox.Font = Font;
            SaveIsolateQuestionsGroupBox.ForeColor = SystemColors.ControlText;
            SaveIsolateQuestionsGroupBox.Location = new Point(12, 11);
            SaveIsolateQuestionsGroupBox.Margin = new Padding(3, 2, 3, 2);
            SaveIsolateQuestionsGroupBox.Name = "SaveIsolateQuestionsGroupBox";
            SaveIsolateQuestionsGroupBox.Padding = new Padding(0);
            SaveIsolateQuestionsGroupBox.RightToLeft = RightToLeft.No;
            SaveIsolateQuestionsGroupBox.Size = new Size(423, 112);
            SaveIsolateQuestionsGroupBox.TabIndex = 2;
            SaveIsolateQuestionsGroupBox.TabStop = false;
            SaveIsolateQuestionsGroupBox.Text = "Do you want to save this isolate?";
            // 
            // SaveAndContinueWithLocationRadioButton
            // 
            SaveAndContinueWithLocationRadioButton.AutoSize = true;
            SaveAndContinueWithLocationRadioButton.Location = new Point(3, 85);
            SaveAndContinueWithLocationRadioButton.Name = "SaveAndContinueWithLocationRadioButton";
            SaveAndContinueWithLocationRadioButton.Size = new Size(274, 17);
            SaveAndContinueWithLocationRadioButton.TabIndex = 10;
            SaveAndContinueWithLocationRadioButton.Text = "Save the isolate and continue with the same location";
            SaveAndContinueWithLocationRadioButton.UseVisualStyleBackColor = true;
            // 
            // SaveAndContinueWithPatientRadioButton
            // 
            SaveAndContinueWithPatientRadioButton.AutoSize = true;
            SaveAndContinueWithPatientRadioButton.Location = new Point(3, 62);
            SaveAndContinueWithPatientRadioButton.Name = "SaveAndContinueWithPatientRadioButton";
            SaveAndContinueWithPatientRadioButton.Size = new Size(269, 17);
            SaveAndContinueWithPatientRadioButton.TabIndex = 9;
            SaveAndContinueWithPatientRadioButton.Text = "Save the isolate and continue with the same patient";
            SaveAndContinueWithPatientRadioButton.UseVisualStyleBackColor = true;
            // 
            // SaveAndContinueWithSpecimenRadioButton
            // 
            SaveAndContinueWithSpecimenRadioButton.AutoSize = true;
            SaveAndContinueWithSpecimenRadioButton.Location = new Point(3, 39);
            SaveAndContinueWithSpecimenRadioButton.Name = "SaveAndContinueWithSpecimenRadioButton";
            SaveAndContinueWithSpecimenRadioButton.Size = new Size(282, 17);
            SaveAndContinueWithSpecimenRadioButton.TabIndex = 8;
            SaveAndContinueWithSpecimenRadioButton.Text = "Save the isolate and continue with the same specimen";
            SaveAndContinueWithSpecimenRadioButton.UseVisualStyleBackColor = true;
            // 
            // SaveOnlyRadioButton
            // 
            SaveOnlyRadioButton.AutoSize = true;
            SaveOnlyRadioButton.Checked = true;
            SaveOnlyRadioButton.Location = new Point(3, 16);
            SaveOnlyRadioButton.Name = "SaveOnlyRadioButton";
            SaveOnlyRadioButton.Size = new Size(101, 17);
            SaveOnlyRadioButton.TabIndex = 7;
            SaveOnlyRadioButton.TabStop = true;
            SaveOnlyRadioButton.Text = "Save the isolate";
            SaveOnlyRadioButton.UseVisualStyleBackColor = true;
            // 
            // Cancel_Button
            // 
            Cancel_Button.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            Cancel_Button.BackColor = SystemColors.Control;
            Cancel_Button.Cursor = Cursors.Default;
            Cancel_Button.DialogResult = DialogResult.Cancel;
            Cancel_Button.Font = Font;
            Cancel_Button.ForeColor = SystemColors.ControlText;
            Cancel_Button.Location = new Point(441, 35);
            Cancel_Button.Margin = new Padding(3, 2, 3, 2);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.RightToLeft = RightToLeft.No;
            Cancel_Button.Size = new Size(90, 20);
            Cancel_Button.TabIndex = 1;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            // 
            // OkButton
            // 
            OkButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            OkButton.BackColor = SystemColors.Control;
            OkButton.Cursor = Cursors.Default;
            OkButton.Font = Font;
            OkButton.ForeColor = SystemColors.ControlText;
            OkButton.Location = new Point(441, 11);
            OkButton.Margin = new Padding(3, 2, 3, 2);
            OkButton.Name = "OkButton";
            OkButton.RightToLeft = RightToLeft.No;
            OkButton.Size = new Size(90, 20);
            OkButton.TabIndex = 0;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            // 
            // SaveIsolateOptions
            // 
            AcceptButton = OkButton;
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            CancelButton = Cancel_Button;
            ClientSize = new Size(543, 310);
            ControlBox = false;
            Controls.Add(AlertsGroupBox);
            Controls.Add(SaveIsolateQuestionsGroupBox);
            Controls.Add(Cancel_Button);
            Controls.Add(OkButton);
            Cursor = Cursors.Default;
            Font = Font;
            Location = new Point(4, 23);
            Margin = new Padding(3, 2, 3, 2);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "SaveIsolateOptions";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Save the isolate";
            AlertsGroupBox.ResumeLayout(false);
            AlertsGroupBox.PerformLayout();
            SaveIsolateQuestionsGroupBox.ResumeLayout(false);
            SaveIsolateQuestionsGroupBox.PerformLayout();
            Load += LoadForm;
            ResumeLayout(false);
        }

        #endregion
        
        public GroupBox AlertsGroupBox;
        public ListBox AlertRulesListBox;
        public CheckBox QualityControlAlertCheckbox;
        public CheckBox OtherAlertCheckbox;
        public CheckBox TherapyCommentCheckbox;
        public CheckBox ImportantResistanceCheckbox;
        public CheckBox InfectionControlAlertCheckbox;
        public CheckBox SendToAReferenceLaboratoryCheckbox;
        public CheckBox SaveTheIsolateCheckbox;
        public CheckBox ImportantSpeciesCheckbox;
        public GroupBox SaveIsolateQuestionsGroupBox;
        internal RadioButton SaveOnlyRadioButton;
        internal RadioButton SaveAndContinueWithPatientRadioButton;
        internal RadioButton SaveAndContinueWithSpecimenRadioButton;
        internal RadioButton SaveAndContinueWithLocationRadioButton;
        public Button Cancel_Button;
        public Button OkButton;

        private string IsolateOrigin { get; set; }
        /// <summary>
        /// Indices into Globals.s_expertRulesAlertCombinedDataEntry, read from index 1 upward;
        /// index 0 is ignored.
        /// </summary>
        private int[] TheApplicableExpertRules { get; set; }
        private string[] TheAbxChangedInterpretations { get; set; }
        /// <summary>
        /// Read from index 1; indices 1 to 8 map to the eight alert checkboxes in LoadForm, and
        /// index 0 is ignored.
        /// </summary>
        private bool[] TheAlertFlags { get; set; }

        /// <summary>
        /// Stores the array references as given, and LoadForm reads them later.
        /// </summary>
        public SaveIsolateOptions(string isolateOrigin_, int[] TheApplicableExpertRules_, string[] TheAbxChangedInterpretations_, bool[] TheAlertFlags_)
        {
            InitializeComponent();
            IsolateOrigin = isolateOrigin_;
            TheApplicableExpertRules = TheApplicableExpertRules_;
            TheAbxChangedInterpretations = TheAbxChangedInterpretations_;
            TheAlertFlags = TheAlertFlags_;
        }

        /// <summary>
        /// Replaces the designer texts with resource strings; for animal isolates, LoadForm later
        /// overwrites the patient option text.
        /// </summary>
        protected override void ApplyTranslations()
        {
            Text = Resources.SaveTheIsolate;
            Cancel_Button.Text = Resources.Cancel1;
            OkButton.Text = Resources.OK1;
            SaveIsolateQuestionsGroupBox.Text = Resources.DoYouWantToSaveThisIsolate;
            SaveAndContinueWithPatientRadioButton.Text = Resources.SaveTheIsolateAndContinueWithTheSamePatient;
            SaveAndContinueWithSpecimenRadioButton.Text = Resources.SaveTheIsolateAndContinueWithTheSameSpecimen;
            SaveOnlyRadioButton.Text = Resources.SaveTheIsolate;
            SaveAndContinueWithLocationRadioButton.Text = Resources.SaveTheIsolateAndContinueWithTheSameLocation;
            AlertsGroupBox.Text = Resources.Alerts;
            SendToAReferenceLaboratoryCheckbox.Text = Resources.SendToAReferenceLaboratory;
            QualityControlAlertCheckbox.Text = Resources.QualityControlAlert;
            OtherAlertCheckbox.Text = Resources.OtherAlert;
            TherapyCommentCheckbox.Text = Resources.TherapyComment;
            ImportantSpeciesCheckbox.Text = Resources.ImportantSpecies;
            ImportantResistanceCheckbox.Text = Resources.ImportantResistance;
            SaveTheIsolateCheckbox.Text = Resources.SaveTheIsolate;
            InfectionControlAlertCheckbox.Text = Resources.InfectionControlAlert;
        }
        
        #region Save isolate questions form

        public void LoadForm(object s, EventArgs e)
        {
            // Print alert rules on the save isolate window
            for (int k = 1, loopTo = Information.UBound(TheApplicableExpertRules, 1); k <= loopTo; k++)
            {
                // The loop runs from 1 to the inclusive upper bound, so element 0 of
                // TheApplicableExpertRules is never used.
                ref var argrule = ref Globals.s_expertRulesAlertCombinedDataEntry[TheApplicableExpertRules[k]];
                // Only rules above Low priority are listed: the description, then any messages
                // that are not empty, then a blank line that separates one rule from the next.
                if (argrule.RulePriority.Value > ExpertRule.RulePriorities.Low.Value)
                {
                    AlertRulesListBox.Items.Add(argrule.RuleDescriptionDisplay);
                    if (!string.IsNullOrEmpty(argrule.MicrobiologistMessage))
                        AlertRulesListBox.Items.Add(TorroTec.DynamicTranslator.ExpertRule(argrule.MicrobiologistMessage));

                    // Format for clinical report
                    if (!string.IsNullOrEmpty(argrule.ClinicalReportMessage))
                        AlertRulesListBox.Items.Add(TorroTec.DynamicTranslator.ExpertRule(argrule.ClinicalReportMessage));
                    AlertRulesListBox.Items.Add(string.Empty);
                }
            }

            // Hide the "continue with the same location" option unless the isolate is from an animal
            if (IsolateOrigin == "a")
            {
                SaveAndContinueWithPatientRadioButton.Text = Resources.SaveTheIsolateAndContinueWithTheSameAnimal;
            }
            else
            {
                // For example, with a 17-pixel option, the questions box and the alerts box top
                // both move up by 17. The form height set here is recomputed below.
                int hiddenControlsHeight = SaveAndContinueWithLocationRadioButton.Height; // height of the hidden option
                SaveAndContinueWithLocationRadioButton.Enabled = false;
                SaveAndContinueWithLocationRadioButton.Visible = false;
                SaveIsolateQuestionsGroupBox.Height -= hiddenControlsHeight;
                AlertsGroupBox.Top -= hiddenControlsHeight;
                Height -= hiddenControlsHeight;
            }

            // Skip(1) leaves out element 0, so a set flag there alone still hides the alerts box.
            bool hasAlert = TheAlertFlags.Skip(1).Any(flag => flag);
            AlertsGroupBox.Visible = hasAlert;
            
            // Red color to highlight alerts
            if (hasAlert)
            {
                AlertsGroupBox.ForeColor = Color.Red;
                // For example, with the alerts top at 110, a height of 174 and a 20-pixel OK
                // button, the form height becomes 110 + 174 + 40 = 324.
                Height = AlertsGroupBox.Top + AlertsGroupBox.Height + OkButton.Height * 2; // when having alert info
            }
            else
            {
                AlertsGroupBox.ForeColor = Color.Black;
                Height = SaveIsolateQuestionsGroupBox.Top + SaveIsolateQuestionsGroupBox.Height + OkButton.Height * 2; // when no alert info
            }
            
            // Check the alert checkboxes
            QualityControlAlertCheckbox.Checked = TheAlertFlags[1];
            // Setting Checked to true raises CheckedChanged, which turns that box red and enables
            // it; false leaves it grey and disabled.
            ImportantSpeciesCheckbox.Checked = TheAlertFlags[2];
            ImportantResistanceCheckbox.Checked = TheAlertFlags[3];
            SaveTheIsolateCheckbox.Checked = TheAlertFlags[4];
            SendToAReferenceLaboratoryCheckbox.Checked = TheAlertFlags[5];
            InfectionControlAlertCheckbox.Checked = TheAlertFlags[6];
            TherapyCommentCheckbox.Checked = TheAlertFlags[7];
            OtherAlertCheckbox.Checked = TheAlertFlags[8];
        }

        /// <summary>
        /// Read after the dialog closes. SaveOnly starts checked, so one option is always selected;
        /// the last branch covers the location option.
        /// </summary>
        public DataEntryInitMode RetrieveFormOptions()
        {
            if (SaveOnlyRadioButton.Checked)
            {
                return DataEntryInitMode.Editing;
            }
            else if (SaveAndContinueWithSpecimenRadioButton.Checked)
            {
                return DataEntryInitMode.ContinueSpecimen;
            }
            else if (SaveAndContinueWithPatientRadioButton.Checked)
            {
                return DataEntryInitMode.ContinuePatient;
            }
            else
            {
                return DataEntryInitMode.ContinueLocation;
            }
        }
        
        // Alert color highlight update
        private void UpdateAlertCheckboxColors(object s, EventArgs e)
        {
            // Only the alert checkboxes are wired to this handler, so the cast holds.
            var cb = (CheckBox)s;
            if (cb.Checked)
            {
                cb.ForeColor = Color.Red;
                // Enabling keeps the red text from being drawn greyed. Unchecking later does not
                // undo the colour.
                cb.Enabled = true;
            }
        }
        
        private void OkButton_Click(object sender, EventArgs e)
        {
            // Cancel gets its result from the button's DialogResult property; OK sets the result
            // here before closing.
            DialogResult = DialogResult.OK;
            Close();
        }

        #endregion
    }
}
