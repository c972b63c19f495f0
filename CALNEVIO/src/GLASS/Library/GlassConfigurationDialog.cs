/*
 * Shows a fixed-size dialog that asks whether to create the standard CALNEVIO configuration or the
 * minimal GLASS one, with the standard option selected at start. InitializeComponent builds the
 * controls with built-in English text, and ApplyTranslations replaces that text with resource
 * strings. After OK closes the form, the caller reads GlassMode to learn the choice.
 */
using System;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO.GLASS.Library
{
    internal class GlassConfigurationDialog : FormTemplate
    {
        internal Label Explanation1;
        internal Label Explanation2;
        internal GroupBox ConfigurationOptionsGrouping;
        /// <summary>
        /// Both radio buttons sit in the same group box, so selecting one clears the other;
        /// FullList starts checked, so GlassMode is false unless the user picks this one.
        /// </summary>
        internal RadioButton GlassList;
        internal RadioButton FullList;
        internal Button OKButton;
        
        public GlassConfigurationDialog()
        {
            InitializeComponent();
        }

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            Explanation1 = new Label();
            Explanation2 = new Label();
            ConfigurationOptionsGrouping = new GroupBox();
            GlassList = new RadioButton();
            FullList = new RadioButton();
            OKButton = new Button();
            OKButton.Click += new System.EventHandler(OKButton_Click);
            ConfigurationOptionsGrouping.SuspendLayout();
            SuspendLayout();

            Explanation1.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Explanation1.AutoSize = true;
            Explanation1.Location = new System.Drawing.Point(12, 9);
            Explanation1.Name = "Explanation1";
            Explanation1.Size = new System.Drawing.Size(380, 13);
            Explanation1.TabIndex = 0;
            Explanation1.Text = @"CALNEVIO can be used to study all pathogens, antibiotics, and specimen types.";

            Explanation2.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Explanation2.AutoSize = true;
            Explanation2.Location = new System.Drawing.Point(12, 40);
            Explanation2.Name = "Explanation2";
            Explanation2.Size = new System.Drawing.Size(465, 13);
            Explanation2.TabIndex = 1;
            Explanation2.Text = @"GLASS  - Requests information on a limited number of specimen types, pathogens and antibiotics.";

            ConfigurationOptionsGrouping.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            ConfigurationOptionsGrouping.Controls.Add(GlassList);
            ConfigurationOptionsGrouping.Controls.Add(FullList);
            ConfigurationOptionsGrouping.Location = new System.Drawing.Point(12, 79);
            ConfigurationOptionsGrouping.Name = "ConfigurationOptionsGrouping";
            ConfigurationOptionsGrouping.Size = new System.Drawing.Size(621, 78);
            ConfigurationOptionsGrouping.TabIndex = 3;
            ConfigurationOptionsGrouping.TabStop = false;
            ConfigurationOptionsGrouping.Text = @"Which configuration would you like to create?";

            GlassList.AutoSize = true;
            GlassList.Location = new System.Drawing.Point(7, 44);
            GlassList.Name = "GlassList";
            GlassList.Size = new System.Drawing.Size(162, 17);
            GlassList.TabIndex = 1;
            GlassList.Text = @"Minimal GLASS configuration";
            GlassList.UseVisualStyleBackColor = true;

            FullList.AutoSize = true;
            FullList.Checked = true;
            FullList.Location = new System.Drawing.Point(7, 20);
            FullList.Name = "FullList";
            FullList.Size = new System.Drawing.Size(184, 17);
            FullList.TabIndex = 0;
            FullList.TabStop = true;
            FullList.Text = @"Standard CALNEVIO configuration";
            FullList.UseVisualStyleBackColor = true;

            OKButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            OKButton.Location = new System.Drawing.Point(558, 164);
            OKButton.Name = "OKButton";
            OKButton.Size = new System.Drawing.Size(75, 23);
            OKButton.TabIndex = 4;
            OKButton.Text = @"OK";
            OKButton.UseVisualStyleBackColor = true;

            AcceptButton = OKButton;
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(646, 199);
            Controls.Add(OKButton);
            Controls.Add(ConfigurationOptionsGrouping);
            Controls.Add(Explanation2);
            Controls.Add(Explanation1);
            FormBorderStyle = FormBorderStyle.Fixed3D;
            MaximizeBox = false;
            Name = @"GlassConfigurationDialog";
            Text = @"Data fields";
            ConfigurationOptionsGrouping.ResumeLayout(false);
            ConfigurationOptionsGrouping.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// applies the translations
        /// </summary>
        protected override void ApplyTranslations()
        {
            Text = Resources.DataFields;
            Explanation1.Text = Resources.CALNEVIOCanBeUsedToStudyAllPathogensAntibioticsAndSpecimenTypes;
            // GLASS comes from the non-translated resources and is joined to the translated
            // description by the hyphen spacer, so the name stays the same in every language.
            Explanation2.Text = TorroTec.Properties.Resources.NonTranslatedResources.GLASS + TextConstants.HyphenSpacer + 
                Resources.RequestsInformationOnALimitedNumberOfSpecimenTypesPathogensAndAntibiotics;
            ConfigurationOptionsGrouping.Text = Resources.WhichConfigurationWouldYouLikeToCreate;
            FullList.Text = Resources.StandardCALNEVIOConfiguration;
            GlassList.Text = TorroTec.Properties.Resources.NonTranslatedResources.GLASS + TextConstants.HyphenSpacer +
                Resources.MinimalConfiguration;
            OKButton.Text = Resources.OK1;           
        }

        /// <summary>
        /// determines whether the mode is to show all fields or only those applicable to GLASS
        /// </summary>
        public bool GlassMode => GlassList.Checked;

        private void OKButton_Click(object sender, EventArgs e)
        {
            // No DialogResult is set here, so the caller cannot tell OK from the title-bar close
            // button and reads GlassMode either way.
            Close();
        }
    }
}
