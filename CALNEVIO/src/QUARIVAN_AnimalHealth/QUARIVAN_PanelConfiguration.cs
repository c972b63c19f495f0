/*
 * A dialog offering antibiotic panels chosen from the module names passed to the constructor. It
 * builds one pre-ticked box per panel and keeps the panel name in the box's Tag, which
 * RetrieveFormOptions reads back. For example, modules {Standard, QUARIVAN_DiseasedAquaticAnimals}
 * give only ASAq_GramNegative. With no matching module, no boxes appear and OK returns an empty
 * list. OK is never disabled.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO.QUARIVAN_AnimalHealth
{
    /// <summary>
    /// Offers the antibiotic panels that fit the chosen data field modules: the terrestrial animal
    /// panels with the healthy or diseased animal modules, the aquatic Gram-negative panel with the
    /// diseased aquatic animal module. Panels are optional, so OK may return none.
    /// </summary>
    internal class QUARIVAN_PanelConfiguration : FormTemplate
    {
        /// <summary>
        /// Panel names as Library.CreateUpdateLabQUARIVAN_AnimalHealth reads them.
        /// </summary>
        private static readonly string[] s_animalPanels = { "ASSEC", "ASEN", "ASCAM", "BOPO7", "CVM1AMA", "AVIAN1" };
        /// <summary>
        /// This panel is offered only with the diseased aquatic animal module.
        /// </summary>
        private static readonly string[] s_aquaticPanels = { "ASAq_GramNegative" };

        private readonly Label TitleLabel = new Label();
        private readonly List<CheckBox> _panelCheckBoxes = new List<CheckBox>();
        private readonly Button OK_Button = new Button();
        private readonly Button Cancel_Button = new Button();

        /// <summary>
        /// A null dataFieldModules makes the first Contains call throw.
        /// </summary>
        public QUARIVAN_PanelConfiguration(List<string> dataFieldModules)
        {
            var panels = new List<string>();
            // The test uses OR, so ticking both the healthy and the diseased module adds the six
            // animal panels once, not twice.
            if (dataFieldModules.Contains(DataFieldModules.QUARIVAN_HealthyAnimals) || dataFieldModules.Contains(DataFieldModules.QUARIVAN_DiseasedAnimals))
            {
                panels.AddRange(s_animalPanels);
            }
            if (dataFieldModules.Contains(DataFieldModules.QUARIVAN_DiseasedAquaticAnimals))
            {
                panels.AddRange(s_aquaticPanels);
            }

            // Unlike the box texts, the title's text is set later in ApplyTranslations.
            TitleLabel.SetBounds(12, 12, 300, 20);
            Controls.Add(TitleLabel);
            int top = 38;
            foreach (string panel in panels)
            {
                // Every offered panel starts ticked, so pressing OK straight away returns all of
                // them. The box text is the raw panel name, which ApplyTranslations leaves
                // untranslated.
                var box = new CheckBox { Text = panel, Tag = panel, Checked = true };
                box.SetBounds(24, top, 260, 20);
                _panelCheckBoxes.Add(box);
                Controls.Add(box);
                top += 24;
            }
            OK_Button.SetBounds(12, top + 10, 100, 23);
            OK_Button.DialogResult = DialogResult.OK;
            Cancel_Button.SetBounds(212, top + 10, 100, 23);
            Cancel_Button.DialogResult = DialogResult.Cancel;
            Controls.AddRange(new Control[] { OK_Button, Cancel_Button });
            AcceptButton = OK_Button;
            CancelButton = Cancel_Button;
            // With no panels, top stays 38, the buttons sit at y 48 and the client height is 83.
            ClientSize = new System.Drawing.Size(324, top + 45);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            Name = nameof(QUARIVAN_PanelConfiguration);
        }

        protected override void ApplyTranslations()
        {
            Text = Resources.AntibioticPanels;
            TitleLabel.Text = Resources.AntibioticPanelsOptional;
            OK_Button.Text = Resources.OK;
            Cancel_Button.Text = Resources.Cancel;
        }

        /// <summary>
        /// The panels ticked.
        /// </summary>
        public List<string> RetrieveFormOptions() => _panelCheckBoxes.Where(b => b.Checked).Select(b => (string)b.Tag).ToList();
    }
}
