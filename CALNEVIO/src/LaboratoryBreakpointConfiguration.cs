/*
 * Load asks modConfigurationRoutines.GetTestMethods which test methods the laboratory uses, then
 * enables the disk and MIC rows to match. Each breakpoints button opens
 * OrganismSpecificBreakpoints modally for its own test method. The rules button opens
 * ExpertRulesConfiguration on the laboratory's engine settings and writes them back only when that
 * dialog returns OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The laboratory's breakpoints (twin of VB frmAbxBreakpoints), opened from AntibioticConfigurationForm: organism-specific
    /// breakpoints per test method (a method the laboratory does not use stays disabled) and the interpretation engine's
    /// additional rules.
    /// </summary>
    internal class LaboratoryBreakpointConfiguration : FormTemplate
    {
        public LaboratoryBreakpointConfiguration()
        {
            InitializeComponent();
        }

        private void LaboratoryBreakpointConfiguration_Load(object sender, EventArgs e)
        {
            // The flags start false, so a row stays disabled unless GetTestMethods sets its flag
            // through ref.
            bool diskDiff = false;
            bool micEtest = false;
            bool testsDefined = false;
            modConfigurationRoutines.GetTestMethods(ref diskDiff, ref micEtest, ref testsDefined);
            DiskLabel.Enabled = diskDiff;
            DiskSpeciesBreakpointsButton.Enabled = diskDiff;
            MicLabel.Enabled = micEtest;
            MicSpeciesBreakpointsButton.Enabled = micEtest;
        }

        private void ShowSpeciesBreakpoints(Drug.TestCodes testMethod)
        {
            // A new child form is built on each click for the given method, and it is disposed
            // when its modal session ends.
            using (var frm = new OrganismSpecificBreakpoints(testMethod))
            {
                FormHelper.ShowModalChild(this, frm);
            }
        }

        private void DiskSpeciesBreakpointsButton_Click(object sender, EventArgs e)
        {
            ShowSpeciesBreakpoints(Drug.TestCodes.Zone);
        }

        private void MicSpeciesBreakpointsButton_Click(object sender, EventArgs e)
        {
            ShowSpeciesBreakpoints(Drug.TestCodes.MIC);
        }

        private void AdditionalRulesButton_Click(object sender, EventArgs e)
        {
            // The dialog starts from the laboratory's current engine configuration and
            // dynamic-breakpoint flag. Its options are stored only on OK, so Cancel or closing the
            // window stores nothing.
            using (var form = new ExpertRulesConfiguration(Globals.Laboratory.AMR_EngineConfig, Globals.Laboratory.UseDynamicBreakpoints))
            {
                if (FormHelper.ShowModalChild(this, form) == DialogResult.OK)
                    ExpertRulesConfiguration.SetLaboratoryConfiguration(form.RetrieveFormOptions());
            }
        }

        private void CloseButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        #region Designer

        private Label DiskLabel;
        private Label MicLabel;
        private Button DiskSpeciesBreakpointsButton;
        private Button MicSpeciesBreakpointsButton;
        private Button AdditionalRulesButton;
        private Button CloseButton;

        private void InitializeComponent()
        {
            DiskLabel = new Label();
            MicLabel = new Label();
            DiskSpeciesBreakpointsButton = new Button();
            MicSpeciesBreakpointsButton = new Button();
            AdditionalRulesButton = new Button();
            CloseButton = new Button();
            SuspendLayout();
            //
            // DiskLabel
            //
            DiskLabel.Location = new Point(12, 16);
            DiskLabel.Name = "DiskLabel";
            DiskLabel.Size = new Size(160, 20);
            DiskLabel.Text = "Disk diffusion";
            //
            // DiskSpeciesBreakpointsButton
            //
            DiskSpeciesBreakpointsButton.Location = new Point(180, 12);
            DiskSpeciesBreakpointsButton.Name = "DiskSpeciesBreakpointsButton";
            DiskSpeciesBreakpointsButton.Size = new Size(200, 25);
            DiskSpeciesBreakpointsButton.Text = "Organism-specific breakpoints";
            DiskSpeciesBreakpointsButton.Click += DiskSpeciesBreakpointsButton_Click;
            //
            // MicLabel
            //
            MicLabel.Location = new Point(12, 50);
            MicLabel.Name = "MicLabel";
            MicLabel.Size = new Size(160, 20);
            MicLabel.Text = "MIC / Etest";
            //
            // MicSpeciesBreakpointsButton
            //
            MicSpeciesBreakpointsButton.Location = new Point(180, 46);
            MicSpeciesBreakpointsButton.Name = "MicSpeciesBreakpointsButton";
            MicSpeciesBreakpointsButton.Size = new Size(200, 25);
            MicSpeciesBreakpointsButton.Text = "Organism-specific breakpoints";
            MicSpeciesBreakpointsButton.Click += MicSpeciesBreakpointsButton_Click;
            //
            // AdditionalRulesButton
            //
            AdditionalRulesButton.Location = new Point(180, 84);
            AdditionalRulesButton.Name = "AdditionalRulesButton";
            AdditionalRulesButton.Size = new Size(200, 25);
            AdditionalRulesButton.Text = "Additional rules";
            AdditionalRulesButton.Click += AdditionalRulesButton_Click;
            //
            // CloseButton
            //
            CloseButton.DialogResult = DialogResult.Cancel;
            CloseButton.Location = new Point(296, 124);
            CloseButton.Name = "CloseButton";
            CloseButton.Size = new Size(84, 25);
            CloseButton.Text = TorroTec_Resources.Resources.Close1;
            CloseButton.Click += CloseButton_Click;
            //
            // LaboratoryBreakpointConfiguration
            //
            CancelButton = CloseButton;
            ClientSize = new Size(394, 161);
            Controls.Add(DiskLabel);
            Controls.Add(DiskSpeciesBreakpointsButton);
            Controls.Add(MicLabel);
            Controls.Add(MicSpeciesBreakpointsButton);
            Controls.Add(AdditionalRulesButton);
            Controls.Add(CloseButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmAbxBreakpoints";
            Text = "Breakpoints";
            Load += LaboratoryBreakpointConfiguration_Load;
            ResumeLayout(false);
        }

        #endregion
    }
}
