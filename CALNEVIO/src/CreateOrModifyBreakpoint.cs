/*
 * Builds a dialog that creates, overrides, updates or deletes one breakpoint row in a
 * tab-delimited file, and a static routine that rewrites that file. The constructor fills the
 * antibiotic, breakpoint-type and site combo boxes, and the Load handler then copies any template
 * breakpoint into the controls. Changing the antibiotic or the type changes the comparison signs
 * and which numeric group can be edited. Save runs ValidateResponses to build a breakpoint and
 * hands it, with the form mode and the original template, to ModifyBreakpoint. ModifyBreakpoint
 * copies the file into a temporary copy and swaps that copy in.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using static AMR_Engine.Antibiotic;
using static AMR_Engine.Constants;
using TorroTec.TorroTec_Resources;
using static TorroTec.TorroTec_Resources.Resources;
using File = System.IO.File;
using static AMR_Engine.Antibiotic.GuidelineNames;
using TorroTec;
using static TorroTec.FormHelper;
using static TorroTec.String_Ext;
using static TorroTec.DateTimeExtensions;
using static TorroTec.Misc;
using static TorroTec.DynamicTranslator;
using static TorroTec.DatabaseHelper;

namespace CALNEVIO
{
    /// <summary>
    /// Holds the mode, the target file path and an optional starting breakpoint for one editing
    /// session. The constructor sets them once, and the Load handler, Save and ModifyBreakpoint
    /// read them.
    /// </summary>
    public class CreateOrModifyBreakpoint : FormTemplate
    {
        #region Fields and Enums

        /// <summary>
        /// Tab delimiter shared by header parsing, row parsing and row output.
        /// </summary>
        private static readonly char s_delimiter = "\t".First();

        /// <summary>
        /// Decides both what the form edits and how ModifyBreakpoint treats existing rows. Create
        /// and the two official-breakpoint modes append one row, and the two user-defined modes
        /// rewrite the rows that match the template.
        /// </summary>
        public enum FormModes
        {
            /// <summary>
            /// Appends one new user-defined row after every existing row and leaves the existing
            /// rows unchanged.
            /// </summary>
            Create,

            /// <summary>
            /// Appends a user-defined row whose identifying fields come from the template, which
            /// LoadInitialSettings keeps fixed by disabling the applicability group.
            /// </summary>
            OverrideOfficialBreakpoint,

            /// <summary>
            /// Replaces each row whose identifying columns match the template with the new row, at
            /// the same place in the file.
            /// </summary>
            UpdateUserDefinedBreakpoint,

            /// <summary>
            /// Appends a row that keeps the identifying columns but sets guidelines to UserDefined,
            /// leaves the R, I, SDD, S, ECOFF and tentative columns blank, and dates it today.
            /// </summary>
            DeleteOfficialBreakpoint,

            /// <summary>
            /// Drops every row whose identifying columns match the template and writes nothing in
            /// its place.
            /// </summary>
            DeleteUserDefinedBreakpoint
        }

        #endregion

        #region Properties

        /// <summary>
        /// Read by LoadInitialSettings to lock the applicability group, and passed to
        /// ModifyBreakpoint to pick how rows are rewritten.
        /// </summary>
        private FormModes FormMode { get; set; }

        /// <summary>
        /// Path of the tab-delimited file that ModifyBreakpoint reads and replaces. The file's
        /// first line must be a header, and each header column must be one of the keys
        /// ModifyBreakpoint fills, or the lookup throws and the file stays as it was.
        /// </summary>
        private string BreakpointFile { get; set; }

        /// <summary>
        /// Breakpoint the form opened with, or null. It fills the controls on load and, in the
        /// user-defined update and delete modes, gives the identifying values that ModifyBreakpoint
        /// matches rows against.
        /// </summary>
        private AMR_Engine.Breakpoint InitialBreakpointTemplate { get; set; }

        /// <summary>
        /// Set from the template or by OrganismButton_Click. An empty Code makes ValidateResponses
        /// reject the form, and the code's letters decide the stringency written with the
        /// breakpoint.
        /// </summary>
        private TorroTec.Organism SelectedOrganism { get; set; }

        #endregion

        #region Properties

        /// <summary>
        /// Item2 equals NoValueSelected, which is how validation detects that a combo box still
        /// shows the placeholder.
        /// </summary>
        private readonly Tuple<string, string> DefaultSelection = new Tuple<string, string>($"[{Resources.NoCodeSelected}]", "***No_Value_Selected***");

        /// <summary>
        /// Must equal DefaultSelection.Item2, because validation compares each combo box's selected
        /// value with this constant to detect the placeholder.
        /// </summary>
        private const string NoValueSelected = "***No_Value_Selected***";

        /// <summary>
        /// The two signs shown beside the limit boxes. AnitibioticChanged swaps them by the drug's
        /// test method, and the designer uses them as the starting texts.
        /// </summary>
        private const string LessThanOrEqualTo = "<=";

        private const string GreaterThanOrEqualTo = ">=";

        #endregion
        #region Constructor

        /// <summary>
        /// InitializeComponent runs first so the combo boxes exist before InitializeOptionLists
        /// binds them. The template is only stored here and is applied later by the Load handler,
        /// after the lists are bound, so that its values can be matched against the bound items.
        /// </summary>
        public CreateOrModifyBreakpoint(FormModes formMode_, string breakpointFile_, AMR_Engine.Breakpoint breakpointTemplate_ = null)
        {
            InitializeComponent();

            this.FormMode = formMode_;

            this.BreakpointFile = breakpointFile_;

            this.InitialBreakpointTemplate = breakpointTemplate_;

            // Initialize properties.
            this.SelectedOrganism.Initialize();

            // Populate combo boxes.
            InitializeOptionLists();
        }

        #endregion
        #region Event Handling Methods

        /// <summary>
        /// Runs on the form's Load event. Setting SelectedValue on the type and antibiotic boxes
        /// changes their selection, so the handlers wired to SelectedValueChanged update the
        /// enabled group and the comparison signs to match the template.
        /// </summary>
        private void LoadInitialSettings(object? s, EventArgs e)
        {
            // If we don't have existing values to populate...
            if (this.InitialBreakpointTemplate == null) return;
            // ...otherwise, assign them.

            var template = this.InitialBreakpointTemplate;

            #region Set the Organism.

            // The label shows only the bare code here, while OrganismButton_Click shows the
            // translated name followed by the code.
            if (!string.IsNullOrWhiteSpace(template.ORGANISM_CODE))
            {
                // Only Code is filled in. That is all validation, stringency and the saved row
                // read from the organism.
                this.SelectedOrganism = new TorroTec.Organism() { Code = this.InitialBreakpointTemplate.ORGANISM_CODE };
                this.SelectedOrganismLabel.Text = template.ORGANISM_CODE;
            }

            #endregion
            #region Set the Antibiotic.

            // The box shows the value only if it equals a DrugCodeComplete in the bound antibiotic
            // list, because the values are bound from that property.
            if (!string.IsNullOrWhiteSpace(template.CALNEVIO_TEST)) this.AntibioticComboBox.SelectedValue = template.CALNEVIO_TEST;

            #endregion
            #region Set the Breakpoint type.

            if (!string.IsNullOrWhiteSpace(template.BREAKPOINT_TYPE))
            {
                this.BreakpointTypeComboBox.SelectedValue = template.BREAKPOINT_TYPE;

                // Zero or negative stored limits are left blank rather than shown, matching how
                // ModifyBreakpoint writes them as empty columns.
                if (template.BREAKPOINT_TYPE == "ECOFF")
                {
                    if (template.ECV_ECOFF > 0) this.WildTypeTextBox.Text = template.ECV_ECOFF.ToString();
                }
                else
                {
                    if (template.R > 0) this.ResistantTextBox.Text = template.R.ToString();

                    if (!string.IsNullOrEmpty(template.I))
                    {
                        this.Int_SDD_RangeTextBox.Text = template.I;
                        IntermediateRadioButton.Checked = true;
                    }
                    else if (!string.IsNullOrEmpty(template.SDD))
                    {
                        this.Int_SDD_RangeTextBox.Text = template.SDD;
                        this.SDD_RadioButton.Checked = true;
                    }

                    if (template.S > 0) this.SusceptibleTextBox.Text = template.S.ToString();
                }
            }

            #endregion
            #region Set the site of infection.

            // Only the first site of infection is shown; the combo box holds one value.
            if (template.SITES_OF_INFECTION.Any())
                this.SiteOfInfectionComboBox.SelectedValue = template.SITES_OF_INFECTION.First();

            #endregion
            #region Disable the Applicability group box if this form is being used to disable an official breakpoint.

            // In override mode the identifying fields are locked so the new row matches the
            // official breakpoint being overridden.
            this.BreakpointApplicabilityGroupBox.Enabled = FormMode != FormModes.OverrideOfficialBreakpoint;

            #endregion
        }

        /// <summary>
        /// Sets every caption the user sees from resource strings, including the organism label's
        /// placeholder. The combo box entries are not touched here, because InitializeOptionLists
        /// builds them from translated text.
        /// </summary>
        protected override void ApplyTranslations()
        {
            Text = Resources.Breakpoints;

            #region Controls

            this.Cancel_Button.Text = Resources.Cancel1;

            this.SaveButton.Text = Resources.Save1;

            #endregion
            #region Breakpoint Applicability

            OrganismButton.Text = Resources.Organism;

            SelectedOrganismLabel.Text = $"[{Resources.NoCodeSelected}]";

            AntibioticLabel.Text = Resources.Antibiotic;

            BreakpointTypeLabel.Text = Resources.BreakpointType;

            SiteOfInfectionLabel.Text = Resources.SiteOfInfection;

            #endregion
            #region Numeric values

            NumericValueGroupBox.Text = Resources.Breakpoints;

            RIS_BreakpointsGroupBox.Text = Resources.RIS;

            ResistantLabel.Text = Resources.Resistant;
            IntermediateRadioButton.Text = Resources.Intermediate;
            SDD_RadioButton.Text = Resources.SDD;
            SusceptibleLabel.Text = Resources.Susceptible;

            ECOFF_GroupBox.Text = Resources.EpidemiologicalCutoffValues;

            this.WildTypeLabel.Text = Resources.WildType;

            #endregion
        }

        /// <summary>
        /// ModifyBreakpoint reports file errors itself with a message box and returns no status, so
        /// this handler sets OK and closes the form whether or not the write succeeded.
        /// </summary>
        private void SaveButton_Click(object? sender, EventArgs e)
        {
            // Nothing is written to the file unless every field passes validation.
            var newBreakpoint = ValidateResponses();

            // A null result means ValidateResponses has already shown its message for the
            // offending field, so the form stays open for the user to correct it.
            if (newBreakpoint == null) return;

            // Save the response (create or modify) to the user defined breakpoints.
            ModifyBreakpoint(this.FormMode, this.BreakpointFile, newBreakpoint, InitialBreakpointTemplate);

            // Close the form.
            DialogResult = DialogResult.OK;
            
            Close();
        }

        /// <summary>
        /// Opens the single-organism picker with the current choice and replaces SelectedOrganism
        /// only when the picker returns OK. The using block disposes the picker whichever way it
        /// closes.
        /// </summary>
        private void OrganismButton_Click(object? sender, EventArgs e)
        {
            using (var selectOrganismForm = new SelectOrganismsForm(SelectOrganismsForm.FormModeOptions.SingleOrganism))
            {
                // The array starts with one empty slot, and the organism chosen is read from index
                // 1, so the current organism, when set, sits in the second slot.
                var organismSelection = new Organism[1];

                if (!string.IsNullOrEmpty(this.SelectedOrganism.Code)) organismSelection = organismSelection.Concat(new Organism[] { this.SelectedOrganism }).ToArray();

                selectOrganismForm.InitializeOrganismList(organismSelection);

                // Cancel or any result other than OK leaves the current organism and its label
                // unchanged.
                if (ShowModalChild(this, selectOrganismForm) != DialogResult.OK) return;

                var multipleSelection = false;

                // The picker writes its result back into the same array by reference.
                // multipleSelection is required by the call but not read afterwards.
                selectOrganismForm.RetrieveFormOptions(ref organismSelection, ref multipleSelection);

                // A length of one means only the empty slot is left, so the selection is cleared
                // back to an initialized blank organism.
                if (organismSelection.Length > 1)
                {
                    this.SelectedOrganism = organismSelection[1];

                    // NullSafeString guards a missing Name before translation. A name translated
                    // as X with code ABC shows as "X (ABC)".
                    this.SelectedOrganismLabel.Text = $"{DynamicTranslator.Organism(DatabaseHelper.NullSafeString(this.SelectedOrganism.Name))} ({this.SelectedOrganism.Code})";
                }
                else
                {
                    this.SelectedOrganism = new Organism();

                    this.SelectedOrganism.Initialize();

                    this.SelectedOrganismLabel.Text = $"[{Resources.NoCodeSelected}]";
                }
            }
        }

        /// <summary>
        /// Reads the option value rather than the displayed text, so the cases match the Item2
        /// strings set in InitializeOptionLists, whatever language the captions are shown in.
        /// </summary>
        private void BreakpointTypeChanged(object? s, EventArgs e)
        {
            // The cast assumes the sender is a ComboBox, and this handler is wired only to
            // BreakpointTypeComboBox in InitializeComponent.
            var comboBox = (ComboBox)s!;

            // A null SelectedValue becomes an empty string and falls to the default case, which
            // disables both numeric groups.
            var organism = (string?)comboBox.SelectedValue ?? "";

            // Only the numeric group that matches the type stays editable; the placeholder or any
            // unknown type disables both.
            switch (organism)
            {
                case "Human":
                case "Animal":
                    this.RIS_BreakpointsGroupBox.Enabled = true;
                    this.ECOFF_GroupBox.Enabled = false;
                    break;

                case "ECOFF":
                    this.RIS_BreakpointsGroupBox.Enabled = false;
                    this.ECOFF_GroupBox.Enabled = true;
                    break;

                default:
                    this.RIS_BreakpointsGroupBox.Enabled = false;
                    this.ECOFF_GroupBox.Enabled = false;
                    break;
            }
        }

        /// <summary>
        /// Picks the comparison signs by the drug's test method. Disk zones show R &lt;=, S &gt;=
        /// and wild type &gt;=, and every other method reverses all three.
        /// </summary>
        private void AnitibioticChanged(object? s, EventArgs e)
        {
            var comboBox = (ComboBox)s!;

            // The selected value is the drug's DrugCodeComplete, bound as Item2 in
            // InitializeOptionLists.
            var selectedDrugCode = (string)comboBox.SelectedValue;

            // The placeholder entry has no drug behind it, so the comparison signs are cleared
            // instead of looked up.
            if (string.IsNullOrEmpty(selectedDrugCode) || (selectedDrugCode ?? "") == (this.DefaultSelection.Item2 ?? ""))
            {
                this.Res_LT_GT_Label.Text = string.Empty;
                this.Susc_LT_GT_Label.Text = string.Empty;
                this.WT_LT_GT_Label.Text = string.Empty;
            }
            else if (Globals.s_labDrugs.Skip(1).First(d => (d.DrugCodeComplete ?? "") == (selectedDrugCode ?? "")).TestMethod == Drug.TestCodes.Disk)
            {
                this.Res_LT_GT_Label.Text = LessThanOrEqualTo;
                this.Susc_LT_GT_Label.Text = GreaterThanOrEqualTo;
                this.WT_LT_GT_Label.Text = GreaterThanOrEqualTo;
            }
            else
            {
                this.Res_LT_GT_Label.Text = GreaterThanOrEqualTo;
                this.Susc_LT_GT_Label.Text = LessThanOrEqualTo;
                this.WT_LT_GT_Label.Text = LessThanOrEqualTo;
            }
        }

        #endregion
        #region Private Functions

        /// <summary>
        /// Binds each combo box to a list of (display text, value) tuples through DisplayMember
        /// Item1 and ValueMember Item2. DefaultSelection comes first, so each box opens on the
        /// placeholder.
        /// </summary>
        private void InitializeOptionLists()
        {
            #region Antibiotics

            // The placeholder is added before sorting, so it always stays first in the list.
            var itemList_Antibiotics = new List<Tuple<string, string>> { DefaultSelection };

            // Fill the "Item1" items first, then sort, then add to the List.
            itemList_Antibiotics.AddRange(Globals.s_labDrugs.Skip(1).Select(a => new Tuple<string, string>($"{DynamicTranslator.Antibiotic(a.DrugName)} - ({a.DrugCodeComplete})", a.DrugCodeComplete)).OrderBy(a => a.Item1));

            // The display and value members are set before DataSource, so the tuple properties are
            // used as soon as the list is bound.
            AntibioticComboBox.DisplayMember = "Item1";
            AntibioticComboBox.ValueMember = "Item2";
            AntibioticComboBox.DataSource = itemList_Antibiotics;

            #endregion
            #region Breakpoint types

            // The breakpoint types are not sorted. Item2 holds the fixed strings Human, Animal and
            // ECOFF that the handlers and validation compare against, and Item1 holds the resource
            // caption shown.
            var itemList_KeyTypeOptions = new List<Tuple<string, string>>(4)
            {
                DefaultSelection,
                new Tuple<string, string>(Human, "Human"),
                new Tuple<string, string>(Animal, "Animal"),
                new Tuple<string, string>(EpidemiologicalCutoffValues, "ECOFF")
            };

            BreakpointTypeComboBox.DisplayMember = "Item1";
            BreakpointTypeComboBox.ValueMember = "Item2";
            BreakpointTypeComboBox.DataSource = itemList_KeyTypeOptions;

            #endregion
            #region Site of infection

            // Sites are shown by the CodeList text of each code and sorted by that text. The
            // stored value is the code itself, which ValidateResponses passes on as the site of
            // infection.
            var itemList_SitesOfInfection = new List<Tuple<string, string>> { DefaultSelection };

            // Fill the "Item1" items first, then sort, then add to the List.
            itemList_SitesOfInfection.AddRange(SitesOfInfection.DefaultOrder.Select(s => new Tuple<string, string>(CodeList(s), s)).OrderBy(s => s.Item1));

            SiteOfInfectionComboBox.DisplayMember = "Item1";
            SiteOfInfectionComboBox.ValueMember = "Item2";
            SiteOfInfectionComboBox.DataSource = itemList_SitesOfInfection;

            #endregion
        }

        /// <summary>
        /// Returns null after showing a message for the first missing or invalid field, otherwise a
        /// breakpoint built from the form. Checks run in the order organism, antibiotic, type,
        /// site, then the numeric limits.
        /// </summary>
        private AMR_Engine.Breakpoint? ValidateResponses()
        {
            #region Validate that everything is in the form.

            if (string.IsNullOrEmpty(this.SelectedOrganism.Code))
            {
                MessageBox.Show(Resources.ARequiredFieldIsMissing, Resources.Organism, MessageBoxButtons.OK);
                return null;
            }

            // The placeholder is detected by its value rather than its position, so reordering the
            // list items does not affect this check.
            if ((NullSafeString(this.AntibioticComboBox.SelectedValue) ?? "") == (NoValueSelected ?? ""))
            {
                MessageBox.Show(Resources.ARequiredFieldIsMissing, Resources.Antibiotic, MessageBoxButtons.OK);
                return null;
            }

            if ((NullSafeString(this.BreakpointTypeComboBox.SelectedValue) ?? "") == (NoValueSelected ?? ""))
            {
                MessageBox.Show(Resources.ARequiredFieldIsMissing, Resources.BreakpointType, MessageBoxButtons.OK);
                return null;
            }

            if ((NullSafeString(this.SiteOfInfectionComboBox.SelectedValue) ?? "") == (NoValueSelected ?? ""))
            {
                MessageBox.Show(Resources.ARequiredFieldIsMissing, Resources.SiteOfInfection, MessageBoxButtons.OK);
                return null;
            }

            #endregion
            #region Get antibiotic details.

            // These defaults of zero and empty are what ModifyBreakpoint turns into blank columns,
            // so the limits that do not belong to the chosen type are saved blank.
            decimal resistant = default;
            decimal susceptible = default;
            decimal wildType = default;

            string intermediate = string.Empty;
            string sdd = string.Empty;

            // Skip(1) passes over the first lab drug entry; First throws if the selected code is
            // not in the remaining list.
            var breakpointDrug = Globals.s_labDrugs.Skip(1).First(d => (d.DrugCodeComplete ?? "") == (NullSafeString(this.AntibioticComboBox.SelectedValue) ?? ""));

            #endregion
            #region ECOFF

            // ECOFF breakpoints only take the wild-type cutoff, so resistant, susceptible,
            // intermediate and SDD keep their defaults of zero or empty.
            if ((NullSafeString(this.BreakpointTypeComboBox.SelectedValue) ?? "") == "ECOFF")
            {
                if (breakpointDrug.TestMethod == Drug.TestCodes.Disk)
                {
                    // Disk zone diameters must be whole numbers within the disk measurement range;
                    // MIC values below may be decimals within the MIC range.
                    if (int.TryParse(this.WildTypeTextBox.Text, out var number)
                        && number >= AMR_Engine.Constants.Disk.MinimumDiskMeasurement
                        && number <= AMR_Engine.Constants.Disk.MaximumDiskMeasurement) wildType = number;
                    else
                    {
                        MessageBox.Show(Resources.InvalidDataValues, Resources.WildType, MessageBoxButtons.OK);

                        return null;
                    }
                }
                else
                {
                    // decimal.TryParse without a culture argument uses the current culture, so the
                    // decimal separator accepted follows the user's regional settings.
                    if (decimal.TryParse(this.WildTypeTextBox.Text, out var number) && number >= AMR_Engine.Constants.MIC.MinimumMIC_Measurement
                        && number <= AMR_Engine.Constants.MIC.MaximumMIC_Measurement) wildType = number;
                    else
                    {
                        MessageBox.Show(Resources.InvalidDataValues, Resources.WildType, MessageBoxButtons.OK);

                        return null;
                    }
                }
            }
            else
            {
            #endregion
            #region RIS

            // Susceptible is required for the Human and Animal types, so an empty box fails the
            // parse and shows the invalid-data message.
            if (breakpointDrug.TestMethod == Drug.TestCodes.Disk)
            {
                // For example, the text "20" inside the disk range sets susceptible to 20, while
                // "20.5" fails int.TryParse and shows the message.
                if (int.TryParse(this.SusceptibleTextBox.Text, out var number) && number >= AMR_Engine.Constants.Disk.MinimumDiskMeasurement
                        && number <= AMR_Engine.Constants.Disk.MaximumDiskMeasurement) susceptible = number;
                else
                {
                    MessageBox.Show(Resources.InvalidDataValues, Resources.Susceptible, MessageBoxButtons.OK);

                    return null;
                }

                // Resistant is optional; left blank it stays zero, and ModifyBreakpoint writes
                // zero as an empty R column.
                if (!string.IsNullOrWhiteSpace(this.ResistantTextBox.Text))
                {
                    // Reuses the number variable declared by the susceptible parse. resistant is
                    // assigned only when both this parse and the range check pass.
                    if (int.TryParse(this.ResistantTextBox.Text, out number) && number >= AMR_Engine.Constants.Disk.MinimumDiskMeasurement
                        && number <= AMR_Engine.Constants.Disk.MaximumDiskMeasurement) resistant = number;
                    else
                    {
                        MessageBox.Show(Resources.InvalidDataValues, Resources.Resistant, MessageBoxButtons.OK);

                        return null;
                    }
                }

                // For disks a larger zone means more susceptible, so a given resistant limit must
                // lie below susceptible, e.g. R 14 with S 20 passes, R 20 with S 20 fails.
                if (resistant != 0 && resistant >= susceptible)
                {
                    MessageBox.Show(Resources.InvalidDataValues, Resources.Resistant, MessageBoxButtons.OK);

                    return null;
                }
            }
            else
            {
                // Applies the same checks as the disk branch, but with decimal values and the MIC
                // range. For example, S 0.5 is accepted here, while a disk S of 0.5 would fail
                // int.TryParse.
                if (decimal.TryParse(this.SusceptibleTextBox.Text, out var number) && number >= AMR_Engine.Constants.MIC.MinimumMIC_Measurement
                        && number <= AMR_Engine.Constants.MIC.MaximumMIC_Measurement) susceptible = number;
                else
                {
                    MessageBox.Show(Resources.InvalidDataValues, Resources.Susceptible, MessageBoxButtons.OK);

                    return null;
                }

                if (!string.IsNullOrWhiteSpace(this.ResistantTextBox.Text))
                {
                    if (decimal.TryParse(this.ResistantTextBox.Text, out number) && number >= AMR_Engine.Constants.MIC.MinimumMIC_Measurement
                        && number <= AMR_Engine.Constants.MIC.MaximumMIC_Measurement) resistant = number;
                    else
                    {
                        MessageBox.Show(Resources.InvalidDataValues, Resources.Resistant, MessageBoxButtons.OK);

                        return null;
                    }
                }

                // For MIC the direction is reversed: a given resistant limit must be above
                // susceptible, e.g. S 2 with R 8 passes, R 2 fails.
                if (resistant != 0 && resistant <= susceptible)
                {
                    MessageBox.Show(Resources.InvalidDataValues, Resources.Resistant, MessageBoxButtons.OK);

                    return null;
                }
            }

            // Only one of intermediate and sdd receives the range text, chosen by the radio
            // button. The text is stored as typed, without any parsing or range check.
            if (this.IntermediateRadioButton.Checked) intermediate = this.Int_SDD_RangeTextBox.Text;
            else sdd = this.Int_SDD_RangeTextBox.Text;
            #endregion
            }
            #region Stringency

            // Turns the drug's test method into the TEST_METHOD text. Any method not listed gives
            // an empty string, which is then written as an empty column.
            var testMethod = breakpointDrug.TestMethod switch
            {
                Drug.TestCodes.Disk => "DISK",

                Drug.TestCodes.MIC => "MIC",

                Drug.TestCodes.ETest => "ETEST",

                _ => string.Empty
            };

            string stringency;

            // A code unchanged by lowercasing, such as an all-lowercase code, is treated as a
            // plain organism code; other codes map to a group level, and unlisted ones give an
            // empty stringency.
            if (this.SelectedOrganism.Code == this.SelectedOrganism.Code.ToLowerInvariant())
            {
                stringency = "CALNEVIO_ORG_CODE";
            }
            else
            {
                // The match is exact and case-sensitive against the listed uppercase codes. For
                // example, STA gives GENUS_CODE, HIN gives SEROVAR_GROUP and EBC gives
                // FAMILY_CODE.
                stringency = this.SelectedOrganism.Code switch
                {
                    "HIN" or "NME" => "SEROVAR_GROUP",

                    "SVI" or "COF" or "SC+" or "SCN" or "BCX" => "SPECIES_GROUP",

                    "STR" or "BCS" or "AC-" or "ENT" or "STA" or "AER" or "LAC" or "LEU" or "PAS" or "PED" or "AGT" or "CAR" or "AEC" or "CAM" or "SAL" or "VI-" or "PS-" or "MIC" or "BR-" or "ABI" or "KIN" or "GCT" or "GEM" or "LAT" or "BS-" or "SHI" or "HA-" or "COR" or "PR-" or "PRV" or "CI-" or "KL-" or "RAO" or "EN-" or "MOR" or "BAC" or "PRT" or "CAN" => "GENUS_CODE",

                    "NFR" => "GENUS_GROUP",

                    "EBC" => "FAMILY_CODE",

                    "AN-" or "AN+" => TorroTec.OrganismGroups.AnaerobePlusSubkingdomCode,

                    "ANA" => "ANAEROBE",

                    _ => string.Empty
                };
            }
            #endregion

            // The breakpoint type selection is passed for both the breakpoint type and the host
            // arguments, and the year and entry date come from the current clock.
            var breakpointToAdd = new AMR_Engine.Breakpoint(UserDefined,
                                                            DateTime.Now.Year,
                                                            testMethod,
                                                            breakpointDrug.DiskPotency,
                                                            this.SelectedOrganism.Code,
                                                            stringency,
                                                            (string)this.BreakpointTypeComboBox.SelectedValue,
                                                            (string)this.BreakpointTypeComboBox.SelectedValue,
                                                            NullSafeString(this.SiteOfInfectionComboBox.SelectedValue),
                                                            UserDefined,
                                                            UserDefined,
                                                            breakpointDrug.DrugCode,
                                                            breakpointDrug.DrugCodeComplete,
                                                            resistant,
                                                            intermediate,
                                                            sdd,
                                                            susceptible,
                                                            wildType,
                                                            false,
                                                            DateTime.Now.Date,
                                                            DateTime.MinValue,
                                                            string.Empty);

            // ValidateResponses only builds the object. Nothing reaches the file until
            // SaveButton_Click passes it to ModifyBreakpoint.
            return breakpointToAdd;
        }

        /// <summary>
        /// Static, so it can be called without an open form. It builds one output row from newBP,
        /// copies the file line by line into a temporary file while applying the mode, then puts
        /// the copy in place of the original. In the user-defined update and delete modes,
        /// initialBreakpointTemplate gives the identifying values that rows are matched on.
        /// </summary>
        public static void ModifyBreakpoint(FormModes formMode, string breakpointFile, AMR_Engine.Breakpoint newBP, AMR_Engine.Breakpoint? initialBreakpointTemplate = null)
        {
            // Any exception is caught and reported with one message. This includes a missing file,
            // a header column absent from the value dictionary, or a row with fewer fields than a
            // header position.
            try
            {
                // A new GUID per call keeps concurrent or repeated saves from sharing a temporary
                // file.
                var tempOutputFile = $"{Globals.TemporaryFilesPath}{Guid.NewGuid()}.txt";

                // Values are keyed by column name, so the file's header order decides their output
                // order. The R, S and ECOFF columns are blank whenever their value is zero or
                // less; for example, a breakpoint with R 0 and S 20 gives an empty R column and S
                // written as 20.
                var newOutputRowValues = new Dictionary<string, string>
                {
                    ["GUIDELINES"] = ((formMode != FormModes.DeleteOfficialBreakpoint) ? newBP.GUIDELINES : UserDefined).ToString(),
                    ["YEAR"] = NumericExtensions.ToInvariant(newBP.YEAR),
                    ["TEST_METHOD"] = newBP.TEST_METHOD,
                    ["POTENCY"] = newBP.POTENCY,
                    ["ORGANISM_CODE"] = newBP.ORGANISM_CODE,
                    ["ORGANISM_CODE_TYPE"] = newBP.ORGANISM_CODE_TYPE,
                    ["BREAKPOINT_TYPE"] = newBP.BREAKPOINT_TYPE,
                    ["HOST"] = newBP.HOST,
                    ["SITE_OF_INFECTION"] = newBP.SITE_OF_INFECTION,
                    ["REFERENCE_TABLE"] = newBP.REFERENCE_TABLE,
                    ["REFERENCE_SEQUENCE"] = newBP.REFERENCE_SEQUENCE,
                    ["CALNEVIO_ABX_CODE"] = newBP.CALNEVIO_ABX_CODE,
                    ["CALNEVIO_TEST"] = newBP.CALNEVIO_TEST,
                    ["R"] = ((formMode != FormModes.DeleteOfficialBreakpoint) && newBP.R > 0) ? NumericExtensions.ToInvariant(newBP.R) : string.Empty,
                    ["I"] = ((formMode != FormModes.DeleteOfficialBreakpoint) ? newBP.I : string.Empty).ToString(),
                    ["SDD"] = ((formMode != FormModes.DeleteOfficialBreakpoint) ? newBP.SDD : string.Empty).ToString(),
                    ["S"] = ((formMode != FormModes.DeleteOfficialBreakpoint) && newBP.S > 0) ? NumericExtensions.ToInvariant(newBP.S) : string.Empty,
                    ["ECV_ECOFF"] = ((formMode != FormModes.DeleteOfficialBreakpoint) && newBP.ECV_ECOFF > 0) ? NumericExtensions.ToInvariant(newBP.ECV_ECOFF) : string.Empty,
                    ["ECV_ECOFF_TENTATIVE"] = ((formMode != FormModes.DeleteOfficialBreakpoint) && newBP.ECV_ECOFF_TENTATIVE) ? "X" : string.Empty,
                    ["DATE_ENTERED"] = ((formMode != FormModes.DeleteOfficialBreakpoint) ? newBP.DATE_ENTERED : DateTime.Now).ToInvarientString("yyyy-MM-dd"),
                    ["DATE_MODIFIED"] = string.Empty,
                    ["COMMENTS"] = newBP.COMMENTS
                };

                // Stays empty until the header is read. It is then built once and reused for every
                // replacement row and for the appended row.
                var newOutputRow = string.Empty;

                using (var inputStream = new StreamReader(breakpointFile))
                {
                    using (var outputStream = new StreamWriter(tempOutputFile))
                    {
                        var columnIndices = new Dictionary<string, int>();

                        var firstLine = true;

                        // The first line read is always treated as the header: it is copied
                        // through unchanged and fixes the column positions used for every later
                        // row.
                        while (!inputStream.EndOfStream)
                        {
                            if (firstLine)
                            {
                                // Read the next line from the the file.

                                var header = inputStream.ReadLine();

                                // Pass it through to the output file.

                                outputStream.WriteLine(header);

                                // Parse the row to determine the position of each field.

                                var fields = new string[] { };
                                int start = 0;

                                ParseDelimitedLine(header, s_delimiter.ToString(), true, ref start, ref fields);

                                // A header that names the same column twice makes Dictionary.Add
                                // throw, which the catch turns into the configuration message.
                                for (int i = 0; i <= fields.Length - 1; i++) columnIndices.Add(fields[i], i);

                                // Build the new output row based upon the proper placement of the columns.

                                newOutputRow = columnIndices.OrderBy(h => h.Value).Select(h => newOutputRowValues[h.Key]).ToLine(s_delimiter.ToString());

                                firstLine = false;
                            }
                            else
                            {
                                var inputRow = inputStream.ReadLine();

                                // Create and both override modes keep every existing row and
                                // append newOutputRow once after the loop. Update and delete of a
                                // user-defined breakpoint instead replace or drop each row whose
                                // identifiers match the initial template.
                                switch (formMode)
                                {
                                    case FormModes.Create:
                                    case FormModes.OverrideOfficialBreakpoint:
                                    case FormModes.DeleteOfficialBreakpoint:
                                        outputStream.WriteLine(inputRow);
                                        continue;

                                    // Every row whose identifiers match is affected, so duplicate
                                    // entries are all replaced or all dropped. A match in
                                    // DeleteUserDefinedBreakpoint writes nothing for that row.
                                    case FormModes.UpdateUserDefinedBreakpoint:
                                    case FormModes.DeleteUserDefinedBreakpoint:

                                        // Parse the row to determine the position of each field.

                                        var fields = new string[] { };
                                        int start = 0;

                                        // Row fields are found by the header positions. Only the
                                        // nine identifying columns are compared, so a row still
                                        // matches when its limits, dates or comments differ.
                                        ParseDelimitedLine(inputRow, s_delimiter.ToString(), true, ref start, ref fields);

                                        // Are the identifier fields not equal?...

                                        if ((initialBreakpointTemplate.TEST_METHOD ?? "") != (fields[columnIndices["TEST_METHOD"]] ?? "") ||
                                            (initialBreakpointTemplate.POTENCY ?? "") != (fields[columnIndices["POTENCY"]] ?? "") ||
                                            (initialBreakpointTemplate.ORGANISM_CODE ?? "") != (fields[columnIndices["ORGANISM_CODE"]] ?? "") ||
                                            (initialBreakpointTemplate.ORGANISM_CODE_TYPE ?? "") != (fields[columnIndices["ORGANISM_CODE_TYPE"]] ?? "") ||
                                            (initialBreakpointTemplate.BREAKPOINT_TYPE ?? "") != (fields[columnIndices["BREAKPOINT_TYPE"]] ?? "") ||
                                            (initialBreakpointTemplate.HOST ?? "") != (fields[columnIndices["HOST"]] ?? "") ||
                                            (initialBreakpointTemplate.SITE_OF_INFECTION ?? "") != (fields[columnIndices["SITE_OF_INFECTION"]] ?? "") ||
                                            (initialBreakpointTemplate.CALNEVIO_ABX_CODE ?? "") != (fields[columnIndices["CALNEVIO_ABX_CODE"]] ?? "") ||
                                            (initialBreakpointTemplate.CALNEVIO_TEST ?? "") != (fields[columnIndices["CALNEVIO_TEST"]] ?? ""))
                                        {
                                            // ...write the original input row to the output file.

                                            outputStream.WriteLine(inputRow);
                                        }
                                        else if (formMode == FormModes.UpdateUserDefinedBreakpoint)
                                        {
                                            // Write the modified input row to the temporary output file.

                                            outputStream.WriteLine(newOutputRow);
                                        }

                                        continue;

                                    default:
                                        continue;
                                }
                            }
                        }

                        // Appended after all existing rows, so the header stays first and existing
                        // rows keep their order.
                        if (new List<FormModes> { FormModes.Create, FormModes.OverrideOfficialBreakpoint, FormModes.DeleteOfficialBreakpoint }.Contains(formMode))
                        {
                            // Write the row to be either added or disabled to the output file.

                            outputStream.WriteLine(newOutputRow);
                        }
                    }
                }

                // The source file is replaced only after the temporary file is fully written and
                // both streams are closed by the using blocks; an exception before this point
                // leaves the original file untouched.
                File.Delete(breakpointFile);

                // File.Move without an overwrite argument throws if the target path already
                // exists, which is why the original is deleted first.
                File.Move(tempOutputFile, breakpointFile);
            }
            catch (Exception)
            {
                #region Show message.

                // Only a fixed message is shown, with no detail from the exception, and the caller
                // carries on normally after it.
                MessageBox.Show(Resources.ConfigurationProblem, Resources.UserDefinedBreakpoints, MessageBoxButtons.OK);

                #endregion
            }
        }

        #endregion

        #region Designer file
        /// <summary>
        /// Creates and lays out every control and also wires the Click, SelectedValueChanged and
        /// Load handlers, so these events are hooked as each control is made. The ECOFF group and
        /// the I/SDD range box start disabled, and Intermediate starts checked.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.BreakpointApplicabilityGroupBox = new GroupBox();
            this.SelectedOrganismLabel = new Label();
            this.OrganismButton = new Button();
            this.OrganismButton.Click += new EventHandler(OrganismButton_Click);
            this.SiteOfInfectionLabel = new Label();
            this.SiteOfInfectionComboBox = new ComboBox();
            this.BreakpointTypeLabel = new Label();
            this.BreakpointTypeComboBox = new ComboBox();
            this.BreakpointTypeComboBox.SelectedValueChanged += new EventHandler(BreakpointTypeChanged);
            this.AntibioticLabel = new Label();
            this.AntibioticComboBox = new ComboBox();
            this.AntibioticComboBox.SelectedValueChanged += new EventHandler(AnitibioticChanged);
            this.ResistantLabel = new Label();
            this.NumericValueGroupBox = new GroupBox();
            this.ECOFF_GroupBox = new GroupBox();
            this.WT_LT_GT_Label = new Label();
            this.WildTypeLabel = new Label();
            this.WildTypeTextBox = new TextBox();
            this.RIS_BreakpointsGroupBox = new GroupBox();
            this.SDD_RadioButton = new RadioButton();
            this.IntermediateRadioButton = new RadioButton();
            this.Int_SDD_RangeTextBox = new TextBox();
            this.Susc_LT_GT_Label = new Label();
            this.Res_LT_GT_Label = new Label();
            this.SusceptibleTextBox = new TextBox();
            this.ResistantTextBox = new TextBox();
            this.SusceptibleLabel = new Label();
            this.SaveButton = new Button();
            this.SaveButton.Click += new EventHandler(SaveButton_Click);
            this.Cancel_Button = new Button();
            this.BreakpointApplicabilityGroupBox.SuspendLayout();
            this.NumericValueGroupBox.SuspendLayout();
            this.ECOFF_GroupBox.SuspendLayout();
            this.RIS_BreakpointsGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // BreakpointApplicabilityGroupBox
            // 
            this.BreakpointApplicabilityGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.BreakpointApplicabilityGroupBox.Controls.Add(this.SelectedOrganismLabel);
            this.BreakpointApplicabilityGroupBox.Controls.Add(this.OrganismButton);
            this.BreakpointApplicabilityGroupBox.Controls.Add(this.SiteOfInfectionLabel);
            this.BreakpointApplicabilityGroupBox.Controls.Add(this.SiteOfInfectionComboBox);
            this.BreakpointApplicabilityGroupBox.Controls.Add(this.BreakpointTypeLabel);
            this.BreakpointApplicabilityGroupBox.Controls.Add(this.BreakpointTypeComboBox);
            this.BreakpointApplicabilityGroupBox.Controls.Add(this.AntibioticLabel);
            this.BreakpointApplicabilityGroupBox.Controls.Add(this.AntibioticComboBox);
            this.BreakpointApplicabilityGroupBox.Location = new System.Drawing.Point(12, 12);
            this.BreakpointApplicabilityGroupBox.Name = "BreakpointApplicabilityGroupBox";
            this.BreakpointApplicabilityGroupBox.Size = new System.Drawing.Size(868, 92);
            this.BreakpointApplicabilityGroupBox.TabIndex = 0;
            this.BreakpointApplicabilityGroupBox.TabStop = false;
            this.BreakpointApplicabilityGroupBox.Text = "Applicability";
            // 
            // SelectedOrganismLabel
            // 
            this.SelectedOrganismLabel.AutoSize = true;
            this.SelectedOrganismLabel.Location = new System.Drawing.Point(193, 26);
            this.SelectedOrganismLabel.Name = "SelectedOrganismLabel";
            this.SelectedOrganismLabel.Size = new System.Drawing.Size(125, 16);
            this.SelectedOrganismLabel.TabIndex = 12;
            this.SelectedOrganismLabel.Text = "[No code selected.]";
            // 
            // OrganismButton
            // 
            this.OrganismButton.Location = new System.Drawing.Point(6, 21);
            this.OrganismButton.Name = "OrganismButton";
            this.OrganismButton.Size = new System.Drawing.Size(159, 27);
            this.OrganismButton.TabIndex = 0;
            this.OrganismButton.Text = "Organism";
            this.OrganismButton.UseVisualStyleBackColor = true;
            // 
            // SiteOfInfectionLabel
            // 
            this.SiteOfInfectionLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.SiteOfInfectionLabel.AutoSize = true;
            this.SiteOfInfectionLabel.Location = new System.Drawing.Point(417, 57);
            this.SiteOfInfectionLabel.Name = "SiteOfInfectionLabel";
            this.SiteOfInfectionLabel.Size = new System.Drawing.Size(96, 16);
            this.SiteOfInfectionLabel.TabIndex = 11;
            this.SiteOfInfectionLabel.Text = "Site of infection";
            // 
            // SiteOfInfectionComboBox
            // 
            this.SiteOfInfectionComboBox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.SiteOfInfectionComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.SiteOfInfectionComboBox.FormattingEnabled = true;
            this.SiteOfInfectionComboBox.Location = new System.Drawing.Point(589, 54);
            this.SiteOfInfectionComboBox.Name = "SiteOfInfectionComboBox";
            this.SiteOfInfectionComboBox.Size = new System.Drawing.Size(273, 24);
            this.SiteOfInfectionComboBox.TabIndex = 3;
            // 
            // BreakpointTypeLabel
            // 
            this.BreakpointTypeLabel.AutoSize = true;
            this.BreakpointTypeLabel.Location = new System.Drawing.Point(6, 57);
            this.BreakpointTypeLabel.Name = "BreakpointTypeLabel";
            this.BreakpointTypeLabel.Size = new System.Drawing.Size(101, 16);
            this.BreakpointTypeLabel.TabIndex = 9;
            this.BreakpointTypeLabel.Text = "Breakpoint type";
            // 
            // BreakpointTypeComboBox
            // 
            this.BreakpointTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.BreakpointTypeComboBox.FormattingEnabled = true;
            this.BreakpointTypeComboBox.Location = new System.Drawing.Point(196, 54);
            this.BreakpointTypeComboBox.Name = "BreakpointTypeComboBox";
            this.BreakpointTypeComboBox.Size = new System.Drawing.Size(203, 24);
            this.BreakpointTypeComboBox.TabIndex = 2;
            // 
            // AntibioticLabel
            // 
            this.AntibioticLabel.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.AntibioticLabel.AutoSize = true;
            this.AntibioticLabel.Location = new System.Drawing.Point(417, 26);
            this.AntibioticLabel.Name = "AntibioticLabel";
            this.AntibioticLabel.Size = new System.Drawing.Size(61, 16);
            this.AntibioticLabel.TabIndex = 3;
            this.AntibioticLabel.Text = "Antibiotic";
            // 
            // AntibioticComboBox
            // 
            this.AntibioticComboBox.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.AntibioticComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.AntibioticComboBox.FormattingEnabled = true;
            this.AntibioticComboBox.Location = new System.Drawing.Point(589, 23);
            this.AntibioticComboBox.Name = "AntibioticComboBox";
            this.AntibioticComboBox.Size = new System.Drawing.Size(273, 24);
            this.AntibioticComboBox.TabIndex = 1;
            // 
            // ResistantLabel
            // 
            this.ResistantLabel.AutoSize = true;
            this.ResistantLabel.Location = new System.Drawing.Point(6, 24);
            this.ResistantLabel.Name = "ResistantLabel";
            this.ResistantLabel.Size = new System.Drawing.Size(63, 16);
            this.ResistantLabel.TabIndex = 0;
            this.ResistantLabel.Text = "Resistant";
            // 
            // NumericValueGroupBox
            // 
            this.NumericValueGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.NumericValueGroupBox.Controls.Add(this.ECOFF_GroupBox);
            this.NumericValueGroupBox.Controls.Add(this.RIS_BreakpointsGroupBox);
            this.NumericValueGroupBox.Location = new System.Drawing.Point(12, 110);
            this.NumericValueGroupBox.Name = "NumericValueGroupBox";
            this.NumericValueGroupBox.Size = new System.Drawing.Size(868, 181);
            this.NumericValueGroupBox.TabIndex = 1;
            this.NumericValueGroupBox.TabStop = false;
            this.NumericValueGroupBox.Text = "Breakpoints";
            // 
            // ECOFF_GroupBox
            // 
            this.ECOFF_GroupBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.ECOFF_GroupBox.Controls.Add(this.WT_LT_GT_Label);
            this.ECOFF_GroupBox.Controls.Add(this.WildTypeLabel);
            this.ECOFF_GroupBox.Controls.Add(this.WildTypeTextBox);
            this.ECOFF_GroupBox.Enabled = false;
            this.ECOFF_GroupBox.Location = new System.Drawing.Point(6, 109);
            this.ECOFF_GroupBox.Name = "ECOFF_GroupBox";
            this.ECOFF_GroupBox.Size = new System.Drawing.Size(856, 66);
            this.ECOFF_GroupBox.TabIndex = 7;
            this.ECOFF_GroupBox.TabStop = false;
            this.ECOFF_GroupBox.Text = "Epidemiological cutoff values";
            // 
            // WT_LT_GT_Label
            // 
            this.WT_LT_GT_Label.AutoSize = true;
            this.WT_LT_GT_Label.Location = new System.Drawing.Point(138, 24);
            this.WT_LT_GT_Label.Name = "WT_LT_GT_Label";
            this.WT_LT_GT_Label.Size = new System.Drawing.Size(21, 16);
            this.WT_LT_GT_Label.TabIndex = 8;
            this.WT_LT_GT_Label.Text = GreaterThanOrEqualTo;
            this.WT_LT_GT_Label.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // WildTypeLabel
            // 
            this.WildTypeLabel.AutoSize = true;
            this.WildTypeLabel.Location = new System.Drawing.Point(6, 24);
            this.WildTypeLabel.Name = "WildTypeLabel";
            this.WildTypeLabel.Size = new System.Drawing.Size(63, 16);
            this.WildTypeLabel.TabIndex = 0;
            this.WildTypeLabel.Text = "Wild type";
            // 
            // WildTypeTextBox
            // 
            this.WildTypeTextBox.Location = new System.Drawing.Point(165, 21);
            this.WildTypeTextBox.Name = "WildTypeTextBox";
            this.WildTypeTextBox.Size = new System.Drawing.Size(69, 22);
            this.WildTypeTextBox.TabIndex = 1;
            // 
            // RIS_BreakpointsGroupBox
            // 
            this.RIS_BreakpointsGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.RIS_BreakpointsGroupBox.Controls.Add(this.SDD_RadioButton);
            this.RIS_BreakpointsGroupBox.Controls.Add(this.IntermediateRadioButton);
            this.RIS_BreakpointsGroupBox.Controls.Add(this.Int_SDD_RangeTextBox);
            this.RIS_BreakpointsGroupBox.Controls.Add(this.Susc_LT_GT_Label);
            this.RIS_BreakpointsGroupBox.Controls.Add(this.Res_LT_GT_Label);
            this.RIS_BreakpointsGroupBox.Controls.Add(this.ResistantLabel);
            this.RIS_BreakpointsGroupBox.Controls.Add(this.SusceptibleTextBox);
            this.RIS_BreakpointsGroupBox.Controls.Add(this.ResistantTextBox);
            this.RIS_BreakpointsGroupBox.Controls.Add(this.SusceptibleLabel);
            this.RIS_BreakpointsGroupBox.Location = new System.Drawing.Point(6, 21);
            this.RIS_BreakpointsGroupBox.Name = "RIS_BreakpointsGroupBox";
            this.RIS_BreakpointsGroupBox.Size = new System.Drawing.Size(856, 56);
            this.RIS_BreakpointsGroupBox.TabIndex = 6;
            this.RIS_BreakpointsGroupBox.TabStop = false;
            this.RIS_BreakpointsGroupBox.Text = "RIS";
            // 
            // SDD_RadioButton
            // 
            this.SDD_RadioButton.AutoSize = true;
            this.SDD_RadioButton.Location = new System.Drawing.Point(386, 22);
            this.SDD_RadioButton.Name = "SDD_RadioButton";
            this.SDD_RadioButton.Size = new System.Drawing.Size(57, 20);
            this.SDD_RadioButton.TabIndex = 3;
            this.SDD_RadioButton.Text = "SDD";
            this.SDD_RadioButton.UseVisualStyleBackColor = true;
            // 
            // IntermediateRadioButton
            // 
            this.IntermediateRadioButton.AutoSize = true;
            this.IntermediateRadioButton.Checked = true;
            this.IntermediateRadioButton.Location = new System.Drawing.Point(249, 22);
            this.IntermediateRadioButton.Name = "IntermediateRadioButton";
            this.IntermediateRadioButton.Size = new System.Drawing.Size(102, 20);
            this.IntermediateRadioButton.TabIndex = 2;
            this.IntermediateRadioButton.TabStop = true;
            this.IntermediateRadioButton.Text = "Intermediate";
            this.IntermediateRadioButton.UseVisualStyleBackColor = true;
            // 
            // Int_SDD_RangeTextBox
            // 
            this.Int_SDD_RangeTextBox.Enabled = false;
            this.Int_SDD_RangeTextBox.Location = new System.Drawing.Point(476, 21);
            this.Int_SDD_RangeTextBox.Name = "Int_SDD_RangeTextBox";
            this.Int_SDD_RangeTextBox.Size = new System.Drawing.Size(88, 22);
            this.Int_SDD_RangeTextBox.TabIndex = 4;
            // 
            // Susc_LT_GT_Label
            // 
            this.Susc_LT_GT_Label.AutoSize = true;
            this.Susc_LT_GT_Label.Location = new System.Drawing.Point(754, 24);
            this.Susc_LT_GT_Label.Name = "Susc_LT_GT_Label";
            this.Susc_LT_GT_Label.Size = new System.Drawing.Size(21, 16);
            this.Susc_LT_GT_Label.TabIndex = 7;
            this.Susc_LT_GT_Label.Text = GreaterThanOrEqualTo;
            this.Susc_LT_GT_Label.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // Res_LT_GT_Label
            // 
            this.Res_LT_GT_Label.AutoSize = true;
            this.Res_LT_GT_Label.Location = new System.Drawing.Point(113, 24);
            this.Res_LT_GT_Label.Name = "Res_LT_GT_Label";
            this.Res_LT_GT_Label.Size = new System.Drawing.Size(21, 16);
            this.Res_LT_GT_Label.TabIndex = 6;
            this.Res_LT_GT_Label.Text = LessThanOrEqualTo;
            this.Res_LT_GT_Label.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // SusceptibleTextBox
            // 
            this.SusceptibleTextBox.Location = new System.Drawing.Point(781, 21);
            this.SusceptibleTextBox.Name = "SusceptibleTextBox";
            this.SusceptibleTextBox.Size = new System.Drawing.Size(69, 22);
            this.SusceptibleTextBox.TabIndex = 5;
            // 
            // ResistantTextBox
            // 
            this.ResistantTextBox.Location = new System.Drawing.Point(141, 21);
            this.ResistantTextBox.Name = "ResistantTextBox";
            this.ResistantTextBox.Size = new System.Drawing.Size(69, 22);
            this.ResistantTextBox.TabIndex = 1;
            // 
            // SusceptibleLabel
            // 
            this.SusceptibleLabel.AutoSize = true;
            this.SusceptibleLabel.Location = new System.Drawing.Point(640, 24);
            this.SusceptibleLabel.Name = "SusceptibleLabel";
            this.SusceptibleLabel.Size = new System.Drawing.Size(78, 16);
            this.SusceptibleLabel.TabIndex = 4;
            this.SusceptibleLabel.Text = "Susceptible";
            // 
            // SaveButton
            // 
            this.SaveButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.SaveButton.Location = new System.Drawing.Point(730, 297);
            this.SaveButton.Name = "SaveButton";
            this.SaveButton.Size = new System.Drawing.Size(150, 27);
            this.SaveButton.TabIndex = 3;
            this.SaveButton.Text = "&Save";
            this.SaveButton.UseVisualStyleBackColor = true;
            // 
            // Cancel_Button
            // 
            this.Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.Cancel_Button.DialogResult = DialogResult.Cancel;
            this.Cancel_Button.Location = new System.Drawing.Point(574, 297);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.Size = new System.Drawing.Size(150, 27);
            this.Cancel_Button.TabIndex = 2;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            // 
            // CreateOrModifyBreakpoint
            // 
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new System.Drawing.Size(892, 336);
            this.Controls.Add(this.Cancel_Button);
            this.Controls.Add(this.SaveButton);
            this.Controls.Add(this.NumericValueGroupBox);
            this.Controls.Add(this.BreakpointApplicabilityGroupBox);
            this.MaximizeBox = false;
            this.Name = "CreateOrModifyBreakpoint";
            this.Text = "Breakpoints";
            this.BreakpointApplicabilityGroupBox.ResumeLayout(false);
            this.BreakpointApplicabilityGroupBox.PerformLayout();
            this.NumericValueGroupBox.ResumeLayout(false);
            this.ECOFF_GroupBox.ResumeLayout(false);
            this.ECOFF_GroupBox.PerformLayout();
            this.RIS_BreakpointsGroupBox.ResumeLayout(false);
            this.RIS_BreakpointsGroupBox.PerformLayout();
            this.Load += new EventHandler(LoadInitialSettings);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// The controls are internal, so other code in the same assembly can reach them directly.
        /// InitializeComponent assigns every one of them before the form is used.
        /// </summary>
        internal GroupBox BreakpointApplicabilityGroupBox;
        internal Label AntibioticLabel;
        internal ComboBox AntibioticComboBox;
        internal Label BreakpointTypeLabel;
        internal ComboBox BreakpointTypeComboBox;
        internal Label SiteOfInfectionLabel;
        internal ComboBox SiteOfInfectionComboBox;
        internal Label ResistantLabel;
        internal GroupBox NumericValueGroupBox;
        internal TextBox ResistantTextBox;
        internal TextBox SusceptibleTextBox;
        internal Label SusceptibleLabel;
        internal GroupBox RIS_BreakpointsGroupBox;
        internal GroupBox ECOFF_GroupBox;
        internal Label WildTypeLabel;
        internal TextBox WildTypeTextBox;
        internal Label Res_LT_GT_Label;
        internal Label Susc_LT_GT_Label;
        internal Label WT_LT_GT_Label;
        internal Button OrganismButton;
        internal TextBox Int_SDD_RangeTextBox;
        internal Label SelectedOrganismLabel;
        internal Button SaveButton;
        internal Button Cancel_Button;
        internal RadioButton SDD_RadioButton;
        internal RadioButton IntermediateRadioButton;
        #endregion
    }
}
