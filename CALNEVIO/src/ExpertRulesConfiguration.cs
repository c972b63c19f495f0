/*
 * Dialog that edits the engine's interpretation settings and hands back an edited configuration.
 * The constructor starts from the given configuration, or the engine default when it is null. It
 * ticks one list item for each row of EngineExpertRules whose code is enabled, and sets the
 * intrinsic resistance and half-dilution boxes. RetrieveFormOptions reads the controls back,
 * mapping each list position to a rule code by row order. SetLaboratoryConfiguration is static and
 * stands apart from the form: it stores a chosen configuration on the global laboratory and copies
 * the enabled codes into the global expert-rule flags.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// The interpretation engine's expert rules of a laboratory or an analysis: which of the engine's expert
    /// interpretation rules are enabled, and whether intrinsic resistance rules and half-dilution rounding apply.
    /// RetrieveFormOptions returns an edited copy; the configuration passed in is left as it was.
    /// </summary>
    internal class ExpertRulesConfiguration : FormTemplate
    {
        /// <summary>The engine's expert interpretation rules: code and shown text.</summary>
        internal static readonly string[,] EngineExpertRules =
        {
            { "MRS", "MRS: methicillin-resistant staphylococci" },
            { "ESBL-CONFIRMED", "ESBL-CONFIRMED: confirmed ESBL producers" },
            { "ESBL-AMPC-PROBABLE", "ESBL-AMPC-PROBABLE: probable ESBL/AmpC producers" },
            { "BLNAR-HFLU", "BLNAR-HFLU: beta-lactamase negative ampicillin-resistant H. influenzae" },
            { "ICR", "ICR: inducible clindamycin resistance" }
        };

        private readonly AMR_Engine.InterpretationConfiguration Configuration;
        private readonly bool UseDynamicBreakpoints;

        public ExpertRulesConfiguration(AMR_Engine.InterpretationConfiguration configuration, bool useDynamicBreakpoints)
        {
            InitializeComponent();
            Configuration = (configuration ?? AMR_Engine.InterpretationConfiguration.DefaultConfiguration()).Clone();
            UseDynamicBreakpoints = useDynamicBreakpoints;

            var enabled = Configuration.EnabledExpertInterpretationRules ?? new List<string>();
            // Items are added in row order, so list index i matches row i of EngineExpertRules;
            // RetrieveFormOptions depends on this.
            for (int i = 0; i < EngineExpertRules.GetLength(0); i++)
                ExpertRulesList.Items.Add(EngineExpertRules[i, 1], enabled.Contains(EngineExpertRules[i, 0]));
            IntrinsicResistanceCheckBox.Checked = Configuration.UseIntrinsicResistanceRules;
            RoundHalfDilutionsCheckBox.Checked = Configuration.RoundHalfDilutions;
        }

        /// <summary>
        /// The configuration with the choices made; no enabled expert rule gives a null rule list, as the engine reads it.
        /// </summary>
        public AMR_Engine.InterpretationConfiguration RetrieveFormOptions()
        {
            // Settings this form does not show are carried over from Configuration through this
            // clone.
            var result = Configuration.Clone();
            var enabled = new List<string>();
            for (int i = 0; i < ExpertRulesList.Items.Count; i++)
                if (ExpertRulesList.GetItemChecked(i)) enabled.Add(EngineExpertRules[i, 0]);
            result.EnabledExpertInterpretationRules = enabled.Count == 0 ? null : enabled;
            result.UseIntrinsicResistanceRules = IntrinsicResistanceCheckBox.Checked;
            result.RoundHalfDilutions = RoundHalfDilutionsCheckBox.Checked;
            return result;
        }

        /// <summary>
        /// A laboratory takes the engine configuration chosen here; its configuration file keeps the expert rules as the
        /// laboratory's interpretation rules 1 to 5 (in the order of EngineExpertRules), from which they are read back.
        /// </summary>
        internal static void SetLaboratoryConfiguration(AMR_Engine.InterpretationConfiguration configuration)
        {
            Globals.Laboratory.AMR_EngineConfig = configuration;
            // Starts at 1 because flag i pairs with EngineExpertRules row i - 1. The bound is the
            // smaller of the rule count and the array's first-dimension upper bound, so a bound of
            // 3 sets only MRS, ESBL-CONFIRMED and ESBL-AMPC-PROBABLE. A null rule list makes the
            // comparison false, turning off every flag that is set here.
            for (int i = 1; i <= Math.Min(EngineExpertRules.GetLength(0), Microsoft.VisualBasic.Information.UBound(Globals.s_expertRulesAbxInterpretation, 1)); i++)
                Globals.s_expertRulesAbxInterpretation[i].RuleEnabled = configuration.EnabledExpertInterpretationRules?.Contains(EngineExpertRules[i - 1, 0]) == true;
        }

        #region Designer

        private GroupBox ExpertRulesGroupBox;
        private CheckedListBox ExpertRulesList;
        private CheckBox IntrinsicResistanceCheckBox;
        private CheckBox RoundHalfDilutionsCheckBox;
        private Button OKButton;
        /// <summary>
        /// The trailing underscore is needed because Form already has a CancelButton property. That
        /// property is set to this button, so Escape closes the dialog with Cancel.
        /// </summary>
        private Button CancelButton_;

        private void InitializeComponent()
        {
            ExpertRulesGroupBox = new GroupBox();
            ExpertRulesList = new CheckedListBox();
            IntrinsicResistanceCheckBox = new CheckBox();
            RoundHalfDilutionsCheckBox = new CheckBox();
            OKButton = new Button();
            CancelButton_ = new Button();
            ExpertRulesGroupBox.SuspendLayout();
            SuspendLayout();
            //
            // ExpertRulesGroupBox
            //
            ExpertRulesGroupBox.Controls.Add(ExpertRulesList);
            ExpertRulesGroupBox.Location = new Point(12, 12);
            ExpertRulesGroupBox.Name = "ExpertRulesGroupBox";
            ExpertRulesGroupBox.Size = new Size(460, 130);
            ExpertRulesGroupBox.Text = "Expert interpretation rules";
            //
            // ExpertRulesList
            //
            ExpertRulesList.CheckOnClick = true;
            ExpertRulesList.Location = new Point(8, 20);
            ExpertRulesList.Name = "ExpertRulesList";
            ExpertRulesList.Size = new Size(444, 100);
            //
            // IntrinsicResistanceCheckBox
            //
            IntrinsicResistanceCheckBox.Location = new Point(20, 150);
            IntrinsicResistanceCheckBox.Name = "IntrinsicResistanceCheckBox";
            IntrinsicResistanceCheckBox.Size = new Size(440, 22);
            IntrinsicResistanceCheckBox.Text = "Use intrinsic resistance rules";
            //
            // RoundHalfDilutionsCheckBox
            //
            RoundHalfDilutionsCheckBox.Location = new Point(20, 176);
            RoundHalfDilutionsCheckBox.Name = "RoundHalfDilutionsCheckBox";
            RoundHalfDilutionsCheckBox.Size = new Size(440, 22);
            RoundHalfDilutionsCheckBox.Text = "Round half dilutions";
            //
            // OKButton
            //
            OKButton.DialogResult = DialogResult.OK;
            OKButton.Location = new Point(296, 210);
            OKButton.Name = "OKButton";
            OKButton.Size = new Size(84, 25);
            OKButton.Text = TorroTec_Resources.Resources.OK;
            //
            // CancelButton_
            //
            CancelButton_.DialogResult = DialogResult.Cancel;
            CancelButton_.Location = new Point(388, 210);
            CancelButton_.Name = "CancelButton_";
            CancelButton_.Size = new Size(84, 25);
            CancelButton_.Text = TorroTec_Resources.Resources.Cancel;
            //
            // ExpertRulesConfiguration
            //
            AcceptButton = OKButton;
            CancelButton = CancelButton_;
            ClientSize = new Size(484, 247);
            Controls.Add(ExpertRulesGroupBox);
            Controls.Add(IntrinsicResistanceCheckBox);
            Controls.Add(RoundHalfDilutionsCheckBox);
            Controls.Add(OKButton);
            Controls.Add(CancelButton_);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "ExpertRulesConfiguration";
            Text = "Expert rules";
            ExpertRulesGroupBox.ResumeLayout(false);
            ResumeLayout(false);
        }

        #endregion
    }
}
