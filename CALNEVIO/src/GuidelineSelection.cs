/*
 * Asks one of three configuration questions in a single combo-box dialog, chosen by the key string
 * passed to LoadForm before the form is shown: "GUIDELINES", "ANTIBIOTIC CODES" or "CEFOXITIN".
 * The Load handler sets the question text and fills and preselects the list for that key.
 * cmdOK_Click maps the chosen entry to a code string for the same key, and cmdCancel_Click clears
 * it. The caller then reads the code through RetrieveFormOptions. Any other key leaves the list
 * empty, and OK then returns an empty string.
 */
using System;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    internal partial class GuidelineSelection
    {
        /// <summary>
        /// Defaults to empty, which matches no case in either switch, so calling LoadForm is
        /// required for the form to do anything.
        /// </summary>
        private string Internal_ConfigurationDetail { get; set; } = string.Empty;
        /// <summary>
        /// Empty until OK sets it. It also stays empty on Cancel, on Esc (cmdCancel is the
        /// CancelButton) and on closing by the title bar.
        /// </summary>
        private string Internal_ConfigurationSelection { get; set; } = string.Empty;

        /// <summary>
        /// Must run before the form is shown, because the Load handler reads the stored key.
        /// Matching is exact and case-sensitive, so "guidelines" selects no case.
        /// </summary>
        public void LoadForm(ref string TheConfigurationDetail)
        {
            Internal_ConfigurationDetail = TheConfigurationDetail;
        }
        //----------------------------------------------------------------------------------------
        public void RetrieveFormOptions(ref string ConfigurationSelection)
        {
            // An empty result means the user cancelled, closed the window, or the key matched no
            // case. Callers can tell OK from Cancel only this way, because OK sets no
            // DialogResult.
            ConfigurationSelection = Internal_ConfigurationSelection;
        }
        //----------------------------------------------------------------------------------------
        private void frmGetConfigurationDetail_Load(object eventSender, EventArgs eventArgs)
        {
            {
                // Null is treated like an empty key and so falls through every case.
                switch (Internal_ConfigurationDetail ?? "")
                {
                    case "GUIDELINES":
                        {
                            string TheLabel = "";
                            var withBlock = cmbGuidelines;
                            TheLabel = Resources.SelectTheAntibioticGuidelinesUsedByTheLaboratory;

                            lblQuestion.Text = TheLabel;
                            // LoadGuidelines fills the same combo instance and preselects its
                            // first entry, CLSI.
                            LoadGuidelines(ref withBlock);
                            cmbGuidelines = withBlock;
                            break;
                        }

                    case "ANTIBIOTIC CODES":
                        {
                            string TheLabel = "";
                            var withBlock = cmbGuidelines;
                            TheLabel = Resources.SelectTheAntibioticCodesToBeUsedForDisplay;

                            lblQuestion.Text = TheLabel;

                            // The order of these five entries is relied on twice: by the
                            // preselection switch below and by the index switch in cmdOK_Click.
                            // For example, index 2 means DIN in both places, so inserting or
                            // reordering entries here breaks both mappings.
                            withBlock.Items.Add("CALNEVIO");
                            withBlock.Items.Add("WHO (" + TorroTec.DynamicTranslator.Country("World Health Organization") + ")");
                            withBlock.Items.Add("DIN (" + TorroTec.DynamicTranslator.Country("Germany") + ")");
                            withBlock.Items.Add("JSC (" + TorroTec.DynamicTranslator.Country("Japan") + ")");
                            withBlock.Items.Add(Resources.UserDefined);
                            // Preselects the current code set; null or an unknown value falls back
                            // to CALNEVIO.
                            switch (Globals.s_antibioticCodes ?? "")
                            {
                                case "CALNEVIO":
                                    {
                                        withBlock.SelectedIndex = 0;
                                        break;
                                    }

                                case "WHO":
                                    {
                                        withBlock.SelectedIndex = 1;
                                        break;
                                    }

                                case "DIN":
                                    {
                                        withBlock.SelectedIndex = 2;
                                        break;
                                    }

                                case "JSC":
                                    {
                                        withBlock.SelectedIndex = 3;
                                        break;
                                    }

                                case "USER":
                                    {
                                        withBlock.SelectedIndex = 4;
                                        break;
                                    }

                                default:
                                    {
                                        withBlock.SelectedIndex = 0;
                                        break;
                                    }
                            }

                            break;
                        }
                    case "CEFOXITIN":
                        {
                            string TheLabel = "";
                            var withBlock = cmbGuidelines;
                            TheLabel = Resources.SelectTheCefoxitinDiskUsedForMRSAScreening;

                            lblQuestion.Text = TheLabel;
                            withBlock.Items.Add("Not tested");
                            withBlock.Items.Add("Isosensitest 10ug R<=17   S>=18");
                            withBlock.Items.Add("Mueller-Hinton 10ug R<=14   S>=15");
                            withBlock.Items.Add("Mueller-Hinton 30ug R<=19   S>=20");
                            // Always starts at "Not tested" rather than reflecting any stored
                            // setting, unlike the antibiotic-code list.
                            withBlock.SelectedIndex = 0;
                            break;
                        }
                }
            }
        }
        //----------------------------------------------------------------------------------------
        private void LoadGuidelines(ref ComboBox theCombo)
        {
            // The order here does not affect the result, because cmdOK_Click reads the text for
            // this key and not the index. The last entry is a translated resource string, so the
            // code returned for it depends on the UI language.
            theCombo.Items.Add("CLSI");
            theCombo.Items.Add("EUCAST");
            theCombo.Items.Add("SFM");
            theCombo.Items.Add("SRGA");
            theCombo.Items.Add("DIN");
            theCombo.Items.Add("AFA");
            theCombo.Items.Add("BSAC");
            theCombo.Items.Add("NEO");
            theCombo.Items.Add(Resources.Other);
            theCombo.SelectedIndex = 0;
        }
        //----------------------------------------------------------------------------------------
        private void cmdOK_Click(object sender, EventArgs e)
        {
            {
                switch (Internal_ConfigurationDetail ?? "")
                {
                    case "GUIDELINES":
                        {
                            // Upper-cases the visible text invariantly, so choosing "EUCAST"
                            // yields "EUCAST". Choosing the Other entry yields its translated word
                            // in upper case.
                            Internal_ConfigurationSelection = cmbGuidelines.Text.NullSafeUpperInvariant();
                            break;
                        }

                    case "ANTIBIOTIC CODES":
                        {
                            // The list is a DropDownList and Load always sets an index, so only
                            // indexes 0 to 4 can occur here. There is no default branch, so any
                            // other index would leave the selection empty.
                            switch (cmbGuidelines.SelectedIndex)
                            {
                                case 0:
                                    {
                                        Internal_ConfigurationSelection = "CALNEVIO";
                                        break;
                                    }

                                case 1:
                                    {
                                        Internal_ConfigurationSelection = "WHO";
                                        break;
                                    }

                                case 2:
                                    {
                                        Internal_ConfigurationSelection = "DIN";
                                        break;
                                    }

                                case 3:
                                    {
                                        Internal_ConfigurationSelection = "JSC";
                                        break;
                                    }

                                case 4:
                                    {
                                        Internal_ConfigurationSelection = "USER";
                                        break;
                                    }
                            }
                            break;
                        }
                    case "CEFOXITIN":
                        {
                            // Maps by position to short codes: 0 gives "NOT TESTED", 1 gives
                            // "ISO10", 2 gives "MH10" and 3 gives "MH30". Reordering the items
                            // added in Load changes which code each entry returns.
                            switch (cmbGuidelines.SelectedIndex)
                            {
                                case 0:
                                    {
                                        Internal_ConfigurationSelection = "NOT TESTED";
                                        break;
                                    }

                                case 1:
                                    {
                                        Internal_ConfigurationSelection = "ISO10";
                                        break;
                                    }

                                case 2:
                                    {
                                        Internal_ConfigurationSelection = "MH10";
                                        break;
                                    }

                                case 3:
                                    {
                                        Internal_ConfigurationSelection = "MH30";
                                        break;
                                    }
                            }

                            break;
                        }
                }

                // Closing happens even for an unknown key, which leaves the selection empty.
                this.Close();
            }
        }
        //----------------------------------------------------------------------------------------
        private void cmdCancel_Click(object sender, EventArgs e)
        {
            // Clears the selection explicitly, so a Cancel never returns a value, even if it was
            // set earlier.
            Internal_ConfigurationSelection = string.Empty;
            this.Close();
        }
    }
}
