/*
 * Offers a fixed list of guideline names and writes the choice into the shared configuration
 * before closing. Neither button sets a dialog result, so callers read the answer from
 * Globals.BaclinkConfig rather than from the form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Asks which antibiotic guidelines the laboratory uses when a configuration of BacLink for
    /// DOS is updated (C# copy of the VB frmGetGuidelines). OK stores the guideline in
    /// BaclinkConfig.ImportFile.TestGuidelines; Cancel leaves it empty.
    /// </summary>
    internal class GuidelineSelectionForm : FormTemplate
    {
        private readonly Label Label1 = new Label { Location = new Point(10, 10), Size = new Size(322, 40) };
        private readonly ComboBox cmbGuidelines = new ComboBox { Location = new Point(10, 60), Size = new Size(322, 24), DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly Button cmdOK = new Button { Location = new Point(10, 110), Size = new Size(152, 32) };
        private readonly Button cmdCancel = new Button { Location = new Point(180, 110), Size = new Size(152, 32) };

        public GuidelineSelectionForm()
        {
            ClientSize = new Size(344, 154);
            Controls.AddRange(new Control[] { Label1, cmbGuidelines, cmdOK, cmdCancel });
            // The list is filled when the form loads; LoadGuidelines is static and takes any combo
            // box, so another form can fill its own list the same way.
            Load += (s, e) => LoadGuidelines(cmbGuidelines);
            cmdOK.Click += cmdOK_Click;
            cmdCancel.Click += cmdCancel_Click;
        }

        protected override void ApplyTranslations()
        {
            cmdCancel.Text = TorroTec_Resources.Resources.Cancel1;
            cmdOK.Text = TorroTec_Resources.Resources.OK1;
            Label1.Text = TorroTec_Resources.Resources.SelectTheAntibioticGuidelinesUsedByTheLaboratory;
            Text = TorroTec_Resources.Resources.Guidelines;
        }

        internal static void LoadGuidelines(ComboBox theCombo)
        {
            theCombo.Items.AddRange(new object[] { "CLSI", "EUCAST", "SFM", "SRGA", "DIN", "AFA", "BSAC", "NEO", TorroTec_Resources.Resources.Other });
            // Selecting the first entry means OK always has a value to store; calling this twice
            // on one combo box would list each name twice.
            theCombo.SelectedIndex = 0;
        }

        private void cmdCancel_Click(object sender, EventArgs e)
        {
            // Closing the window with its title-bar button runs neither handler, so TestGuidelines
            // then keeps whatever value it had before.
            Globals.BaclinkConfig.ImportFile.TestGuidelines = string.Empty;
            Close();
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            // The translated "Other" entry is stored upper-cased like the fixed names.
            Globals.BaclinkConfig.ImportFile.TestGuidelines = Strings.UCase(cmbGuidelines.Text);
            Close();
        }
    }
}
