/*
 * A modal dialog for choosing data field modules. It maps each check box to the module it
 * installs, and that one map drives the layout, the OK rule and the result. The constructor and
 * RetrieveFormOptions walk the same unchanged dictionary, so the order on screen matches the order
 * returned. Every tick or untick re-runs ModuleCheckedChanged, which enables OK only while at
 * least one box is ticked. All visible text comes from ApplyTranslations, not the constructor.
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
    /// Lets the laboratory tick the data field modules to install: the standard (human) fields and
    /// the QUARIVAN modules for healthy, diseased and diseased aquatic animals. OK is possible only
    /// with at least one module ticked.
    /// </summary>
    internal class QUARIVAN_DatafieldSelection : FormTemplate
    {
        private readonly Label TitleLabel = new Label();
        private readonly CheckBox HumanCheckBox = new CheckBox();
        private readonly CheckBox HealthyAnimalsCheckBox = new CheckBox();
        private readonly CheckBox DiseasedAnimalsCheckBox = new CheckBox();
        private readonly CheckBox DiseasedAquaticAnimalsCheckBox = new CheckBox();
        private readonly Button OK_Button = new Button();
        private readonly Button Cancel_Button = new Button();

        /// <summary>
        /// Each box with the module it installs.
        /// </summary>
        private readonly Dictionary<CheckBox, string> _modules;

        public QUARIVAN_DatafieldSelection()
        {
            // The keys are the readonly field boxes, which the field initializers create before
            // this body runs, so all four keys are non-null and distinct.
            _modules = new Dictionary<CheckBox, string>
            {
                { HumanCheckBox, DataFieldModules.Standard },
                { HealthyAnimalsCheckBox, DataFieldModules.QUARIVAN_HealthyAnimals },
                { DiseasedAnimalsCheckBox, DataFieldModules.QUARIVAN_DiseasedAnimals },
                { DiseasedAquaticAnimalsCheckBox, DataFieldModules.QUARIVAN_DiseasedAquaticAnimals }
            };

            TitleLabel.SetBounds(12, 12, 300, 20);
            // The boxes are stacked 24 pixels apart. With four boxes they sit at y 38, 62, 86 and
            // 110, and the loop leaves top at 134.
            int top = 38;
            foreach (CheckBox box in _modules.Keys)
            {
                box.SetBounds(24, top, 260, 20);
                // The handler is attached while every box is still unticked, so the disabled OK
                // set below already matches the boxes.
                box.CheckedChanged += ModuleCheckedChanged;
                top += 24;
            }
            OK_Button.SetBounds(12, top + 10, 100, 23);
            OK_Button.DialogResult = DialogResult.OK;
            // OK starts disabled because no module is ticked yet. Only ModuleCheckedChanged turns
            // it on.
            OK_Button.Enabled = false;
            Cancel_Button.SetBounds(212, top + 10, 100, 23);
            Cancel_Button.DialogResult = DialogResult.Cancel;

            Controls.Add(TitleLabel);
            Controls.AddRange(_modules.Keys.ToArray<Control>());
            Controls.AddRange(new Control[] { OK_Button, Cancel_Button });
            AcceptButton = OK_Button;
            CancelButton = Cancel_Button;
            // OK spans top+10 to top+33, which leaves a 12-pixel margin below it. With four boxes
            // the client height is 179.
            ClientSize = new System.Drawing.Size(324, top + 45);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            Name = nameof(QUARIVAN_DatafieldSelection);
        }

        protected override void ApplyTranslations()
        {
            Text = Resources.DataFields;
            TitleLabel.Text = Resources.DataFields;
            HumanCheckBox.Text = Resources.Human;
            HealthyAnimalsCheckBox.Text = Resources.HealthyAnimals;
            DiseasedAnimalsCheckBox.Text = Resources.DiseasedAnimals;
            DiseasedAquaticAnimalsCheckBox.Text = Resources.DiseasedAquaticAnimals;
            OK_Button.Text = Resources.OK;
            Cancel_Button.Text = Resources.Cancel;
        }

        private void ModuleCheckedChanged(object sender, EventArgs e)
        {
            // The check covers all four boxes, so unticking the last ticked module disables OK
            // again.
            OK_Button.Enabled = _modules.Keys.Any(box => box.Checked);
        }

        /// <summary>
        /// The modules ticked, in the order shown.
        /// </summary>
        public List<string> RetrieveFormOptions() => _modules.Where(m => m.Key.Checked).Select(m => m.Value).ToList();
    }
}
