/*
 * Edits a laboratory's data-protection settings: whether each text field is encrypted, deleted or
 * left alone; the secret word, length and character set of encrypted values; how ages, birth dates
 * and other dates are reduced; and an optional day shift. The constructor builds the field grid
 * and binds the four option combos while Initialized is false, then LoadHandler copies the passed
 * settings into the controls. After that, choosing a preset rewrites the grid and the age/date
 * combos, and any edit to the grid or those combos is matched back to a preset or to UserDefined.
 * The two handlers share the Initialized and SuppressDataProtectionOptionCheck flags so that their
 * writes do not undo each other. Save checks the secret word and closes with OK, and the caller
 * then reads a fresh settings object from RetrieveFormOptions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Derives from FormTemplate and overrides its ApplyTranslations hook to replace the English
    /// captions set in InitializeComponent with resource strings.
    /// </summary>
    internal class DataProtectionConfiguration : FormTemplate
    {
        /// <summary>
        /// Holds one row per offered text field. Its three columns are built in SetupDataFieldGrid,
        /// and the ProtectionOption cells hold TextFieldEncryptionOptions keys, not display text.
        /// </summary>
        internal TorroTec.DoubleBufferedDataGridView FieldProtectionDataGrid;
        internal System.Windows.Forms.GroupBox AgesAndDatesGroupBox;
        internal System.Windows.Forms.GroupBox TextFieldProtectionSettingsGroupBox;
        internal System.Windows.Forms.Label LengthOfProtectedValueLabel;
        internal System.Windows.Forms.Label SecretWordLabel;
        /// <summary>
        /// Limited to 8 to 255 with a starting value of 12 in InitializeComponent; LoadHandler
        /// writes the saved length here.
        /// </summary>
        internal System.Windows.Forms.NumericUpDown LengthOfProtectedValueNumericUpDown;
        internal System.Windows.Forms.TextBox SecretWordTextBox;
        internal System.Windows.Forms.Button NewSecretWordButton;
        internal System.Windows.Forms.CheckBox IncludeUnderscoresCheckbox;
        internal System.Windows.Forms.ComboBox AgeComboBox;
        internal System.Windows.Forms.Label AgeLabel;
        internal System.Windows.Forms.Label DataProtectionLabel;
        /// <summary>
        /// Preset selector. Its SelectedValueChanged event runs
        /// DataProtectionOption_SelectedValueChanged, and SynchronizeDataProtectionOption also
        /// writes to it.
        /// </summary>
        internal System.Windows.Forms.ComboBox DataProtectionComboBox;
        internal System.Windows.Forms.Label DateOfBirthLabel;
        internal System.Windows.Forms.ComboBox DateOfBirthComboBox;
        internal System.Windows.Forms.Label OtherDatesLabel;
        internal System.Windows.Forms.ComboBox OtherDatesComboBox;
        /// <summary>
        /// Starts disabled. AddOrSubtractCheckboxChanged turns it on and off once Initialized is
        /// true.
        /// </summary>
        internal System.Windows.Forms.Panel AddOrSubtractDaysPanel;
        internal System.Windows.Forms.RadioButton AddDaysRadioButton;
        internal System.Windows.Forms.RadioButton SubtractDaysRadioButton;
        internal System.Windows.Forms.Label NumberOfDaysLabel;
        /// <summary>
        /// Limited to 30 to 3000 with a starting value of 719. NewDayShiftButton_Click draws its
        /// random value from these same limits.
        /// </summary>
        internal System.Windows.Forms.NumericUpDown NumberOfDaysNumericUpDown;
        internal System.Windows.Forms.Button NewDayShiftButton;
        internal System.Windows.Forms.Button SaveButton;
        /// <summary>
        /// This is the form's CancelButton and carries DialogResult.Cancel, so clicking it or
        /// pressing Esc closes the form with Cancel and runs no handler.
        /// </summary>
        internal System.Windows.Forms.Button Cancel_Button;
        internal System.Windows.Forms.CheckBox UseOnlyNumbersInTheEncryptedOutputCheckbox;
        internal System.Windows.Forms.CheckBox AddOrSubtractDaysCheckbox;

        /// <summary>
        /// False for the whole constructor and true from its last line on.
        /// DataProtectionOption_SelectedValueChanged, SynchronizeDataProtectionOption and
        /// AddOrSubtractCheckboxChanged all check it, so the events raised by binding data sources
        /// do nothing.
        /// </summary>
        private bool Initialized { get; set; }

        /// <summary>
        /// True only while DataProtectionOption_SelectedValueChanged applies a preset. While it is
        /// set, SynchronizeDataProtectionOption returns at once.
        /// </summary>
        private bool SuppressDataProtectionOptionCheck { get; set; }

        /// <summary>
        /// The settings passed to the constructor. Only LoadHandler reads them, and nothing in this
        /// form writes back to them.
        /// </summary>
        private LaboratoryInfo.EncryptionSettingsContainer LabEncryptionSettings { get; set; }

        /// <summary>
        /// Cryptographic generator rather than System.Random, so the day shift cannot be predicted
        /// from a seed. The form never disposes it.
        /// </summary>
        private readonly System.Security.Cryptography.RandomNumberGenerator _randomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create();

        /// <summary>
        /// Text fields never offered in the protection grid. Age has its own combo box; the rest
        /// are left out of the per-field options entirely.
        /// </summary>
        private static readonly HashSet<string> s_excludedDataFields = new HashSet<string>
        {
            CommonFields.Hidden.Origin,
            CommonFields.Origin.Age,
            CommonFields.Origin.AgeGroup,
            CommonFields.Location.Department,
            CommonFields.Location.WardType,
            CommonFields.Specimen.SpecimenType,
            CommonFields.Hidden.SpecimenTypeNumeric,
            CommonFields.Specimen.Reason,
            CommonFields.Microbiology.Organism,
            CommonFields.Hidden.OrganismType,
            CommonFields.Microbiology.Serotype,
            CommonFields.Microbiology.BetaLactamase,
            CommonFields.Microbiology.ESBL,
            CommonFields.Microbiology.VRE,
            CommonFields.Microbiology.AmpC,
            CommonFields.Microbiology.CarbapenemResistance,
            CommonFields.Microbiology.MRSA,
            CommonFields.Microbiology.MrsaScreeningTest,
        };

        /// <summary>
        /// Fields every preset encrypts. SynchronizeDataProtectionOption uses the same set to
        /// recognise a preset, so a change here alters both behaviours.
        /// </summary>
        public static HashSet<string> CommonlyEncryptedFields { get; private set; } = new HashSet<string>
        {
            CommonFields.Origin.PatientID,
            CommonFields.Specimen.SpecimenNumber,
        };

        /// <summary>
        /// Fields every preset deletes; also used for preset recognition.
        /// </summary>
        public static HashSet<string> CommonlyDeletedFields { get; private set; } = new HashSet<string>
        {
            CommonFields.Origin.FirstName,
            CommonFields.Origin.MiddleName,
            CommonFields.Origin.LastName,
            CommonFields.Origin.FullName,
        };

        /// <summary>
        /// These strings are both the Name given to each grid column and the key used to index
        /// cells. A change here must be made in SetupDataFieldGrid too, which it is automatically
        /// because both use these properties.
        /// </summary>
        private class ColumnNames
        {
            // ReSharper disable InconsistentNaming
            public static string FieldDescription { get; private set; } = "FieldDescription";
            public static string FieldName { get; private set; } = "FieldName";
            public static string ProtectionOption { get; private set; } = "ProtectionOption";
            // ReSharper restore InconsistentNaming
        }

        /// <summary>
        /// Language-neutral keys stored as Item2 in the preset combo. The handlers compare
        /// SelectedValue against them with ordinal string equality.
        /// </summary>
        private class DataProtectionOptions
        {
            // ReSharper disable InconsistentNaming
            public static string Default_ { get; private set; } = "Default";
            public static string HIPAA { get; private set; } = "HIPAA";
            public static string CAPTURA { get; private set; } = "CAPTURA";
            public static string UserDefined { get; private set; } = "UserDefined";
            // ReSharper restore InconsistentNaming
        }

        /// <summary>
        /// Keys held in the grid's ProtectionOption cells. RetrieveFormOptions turns Encrypt and
        /// Delete into entries of the encrypted and deleted lists, and NoChange into no entry.
        /// </summary>
        public class TextFieldEncryptionOptions
        {
            // ReSharper disable InconsistentNaming
            public static string NoChange { get; private set; } = "NoChange";
            public static string Encrypt { get; private set; } = "Encrypt";
            public static string Delete { get; private set; } = "Delete";
            // ReSharper restore InconsistentNaming
        }

        /// <summary>
        /// Stored keys do not always match the member names; YearOfBirthHipaa is saved as
        /// "YearHipaa" and MonthAndYear as "Month/Year". Saved settings must therefore be compared
        /// against these values, not against the property names.
        /// </summary>
        public class DateProtectionOptions
        {
            // ReSharper disable InconsistentNaming
            public static string NoChange { get; private set; } = "NoChange";
            public static string MonthAndYear { get; private set; } = "Month/Year";
            public static string YearOnly { get; private set; } = "YearOnly";
            public static string YearOfBirthHipaa { get; private set; } = "YearHipaa";
            public static string YearOfBirthCaptura { get; private set; } = "YearCaptura";
            public static string Delete { get; private set; } = "Delete";
            // ReSharper restore InconsistentNaming
        }

        /// <summary>
        /// Keys saved as AgeProtection. AgeHipaa and AgeCaptura are each paired with a matching
        /// date-of-birth key in SynchronizeDataProtectionOption.
        /// </summary>
        public class AgeProtectionOptions
        {
            // ReSharper disable InconsistentNaming
            public static string NoChange { get; private set; } = "NoChange";
            public static string AgeInYears { get; private set; } = "AgeInYears";
            public static string AgeHipaa { get; private set; } = "AgeHipaa";
            public static string AgeCaptura { get; private set; } = "AgeCaptura";
            public static string Delete { get; private set; } = "Delete";
            // ReSharper restore InconsistentNaming
        }

        /// <summary>
        /// Order matters: the grid columns and rows must exist before the combo data sources are
        /// bound. Initialized stays false until every data source is set, so the change events
        /// raised by binding are ignored.
        /// </summary>
        public DataProtectionConfiguration(DataField[] dataFields, LaboratoryInfo.EncryptionSettingsContainer labEncryptionSettings_)
        {
            // Creates the controls and wires their event handlers. The bindings below therefore
            // raise those events, and the Initialized check turns them into no-ops.
            this.InitializeComponent();

            // Only stored here. The values reach the controls in LoadHandler, after the Load
            // event.
            this.LabEncryptionSettings = labEncryptionSettings_;

            // Rows are added now, so that LoadHandler can find saved field names in the FieldName
            // column.
            this.SetupDataFieldGrid(dataFields);

            // Each combo shows the translated Item1 text and stores the language-neutral Item2
            // key. Settings are saved and compared by that key.
            this.DataProtectionComboBox.DisplayMember = "Item1";
            this.DataProtectionComboBox.ValueMember = "Item2";
            // List order is display order. Default is first, so binding selects it before the
            // saved settings are loaded.
            var list = new List<Tuple<string, string>>(4)
            {
                new Tuple<string, string>(TorroTec_Resources.Resources.Default_, DataProtectionOptions.Default_),
                new Tuple<string, string>(string.Format("{0} ({1} - {2})", TorroTec_Resources.Resources.DeIdentifiedData, TorroTec.Properties.Resources.NonTranslatedResources.FlemingFund, TorroTec.Properties.Resources.NonTranslatedResources.CAPTURA), DataProtectionOptions.CAPTURA),
                new Tuple<string, string>(string.Format("{0} ({1} - {2})", TorroTec_Resources.Resources.DeIdentifiedData, TorroTec_Resources.Resources.UnitedStates, TorroTec.Properties.Resources.NonTranslatedResources.HIPAA), DataProtectionOptions.HIPAA),
                new Tuple<string, string>(TorroTec_Resources.Resources.UserDefined, DataProtectionOptions.UserDefined),
            };
            // Binding a non-empty list selects its first item and raises SelectedValueChanged. The
            // handler returns because Initialized is still false.
            this.DataProtectionComboBox.DataSource = list;

            this.DateOfBirthComboBox.DisplayMember = "Item1";
            this.DateOfBirthComboBox.ValueMember = "Item2";
            // Only the date-of-birth list offers the HIPAA and CAPTURA year options.
            // OtherDatesComboBox does not contain them.
            var list1 = new List<Tuple<string, string>>(6)
            {
                new Tuple<string, string>(TorroTec_Resources.Resources.NoChange, DateProtectionOptions.NoChange),
                new Tuple<string, string>(TorroTec_Resources.Resources.Month_Year, DateProtectionOptions.MonthAndYear),
                new Tuple<string, string>(TorroTec_Resources.Resources.Year, DateProtectionOptions.YearOnly),
                new Tuple<string, string>(string.Format("{0} ({1})", TorroTec_Resources.Resources.Year, TorroTec.Properties.Resources.NonTranslatedResources.CAPTURA), DateProtectionOptions.YearOfBirthCaptura),
                new Tuple<string, string>(string.Format("{0} ({1})", TorroTec_Resources.Resources.Year, TorroTec.Properties.Resources.NonTranslatedResources.HIPAA), DateProtectionOptions.YearOfBirthHipaa),
                new Tuple<string, string>(TorroTec_Resources.Resources.Delete, DateProtectionOptions.Delete),
            };
            // Binding selects NoChange here; LoadHandler replaces it with the saved value.
            this.DateOfBirthComboBox.DataSource = list1;

            this.AgeComboBox.DisplayMember = "Item1";
            this.AgeComboBox.ValueMember = "Item2";
            var list2 = new List<Tuple<string, string>>(5)
            {
                new Tuple<string, string>(TorroTec_Resources.Resources.NoChange, AgeProtectionOptions.NoChange),
                new Tuple<string, string>(TorroTec_Resources.Resources.AgeInYears, AgeProtectionOptions.AgeInYears),
                new Tuple<string, string>(string.Format("{0} - {1} ({2})", TorroTec_Resources.Resources.AgeInYears, TorroTec_Resources.Resources.AgesZeroToSeventyPlus, TorroTec.Properties.Resources.NonTranslatedResources.CAPTURA), AgeProtectionOptions.AgeCaptura),
                new Tuple<string, string>(string.Format("{0} - {1} ({2})", TorroTec_Resources.Resources.AgeInYears, TorroTec_Resources.Resources.AgesZeroToNinetyPlus, TorroTec.Properties.Resources.NonTranslatedResources.HIPAA), AgeProtectionOptions.AgeHipaa),
                new Tuple<string, string>(TorroTec_Resources.Resources.Delete, AgeProtectionOptions.Delete),
            };
            // As with the other combos, NoChange stays selected until LoadHandler assigns the
            // saved age option.
            this.AgeComboBox.DataSource = list2;

            this.OtherDatesComboBox.DisplayMember = "Item1";
            this.OtherDatesComboBox.ValueMember = "Item2";
            var list4 = new List<Tuple<string, string>>(4)
            {
                new Tuple<string, string>(TorroTec_Resources.Resources.NoChange, DateProtectionOptions.NoChange),
                new Tuple<string, string>(TorroTec_Resources.Resources.Month_Year, DateProtectionOptions.MonthAndYear),
                new Tuple<string, string>(TorroTec_Resources.Resources.Year, DateProtectionOptions.YearOnly),
                new Tuple<string, string>(TorroTec_Resources.Resources.Delete, DateProtectionOptions.Delete),
            };
            // This is the last binding. No change event runs its logic before the flag below is
            // set.
            this.OtherDatesComboBox.DataSource = list4;

            this.Initialized = true; //Now updates to changes will take effect
        }

        /// <summary>
        /// The form title and DataProtectionLabel share one resource string. Both New buttons share
        /// another.
        /// </summary>
        protected override void ApplyTranslations()
        {
            this.Text = TorroTec_Resources.Resources.DataProtection;

            this.DataProtectionLabel.Text = TorroTec_Resources.Resources.DataProtection;
            this.TextFieldProtectionSettingsGroupBox.Text = TorroTec_Resources.Resources.TextFields;
            this.LengthOfProtectedValueLabel.Text = TorroTec_Resources.Resources.LengthOfProtectedValue;
            this.SecretWordLabel.Text = TorroTec_Resources.Resources.SecretWord;
            this.NewSecretWordButton.Text = TorroTec_Resources.Resources.New1;
            this.IncludeUnderscoresCheckbox.Text = TorroTec_Resources.Resources.IncludeUnderscoresInTheEncryptedValue;
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.Text = TorroTec_Resources.Resources.UseOnlyNumbersInTheEncryptedOutput;

            this.AgesAndDatesGroupBox.Text = TorroTec_Resources.Resources.AgesAndDates;
            this.AgeLabel.Text = TorroTec_Resources.Resources.Age;
            this.DateOfBirthLabel.Text = TorroTec_Resources.Resources.DateOfBirth;
            this.OtherDatesLabel.Text = TorroTec_Resources.Resources.OtherDates;
            this.AddOrSubtractDaysCheckbox.Text = TorroTec_Resources.Resources.AddOrSubtractDays;
            this.AddDaysRadioButton.Text = TorroTec_Resources.Resources.AddDays;
            this.SubtractDaysRadioButton.Text = TorroTec_Resources.Resources.SubtractDays;
            this.NumberOfDaysLabel.Text = TorroTec_Resources.Resources.NumberOfDays;
            this.NewDayShiftButton.Text = TorroTec_Resources.Resources.New1;

            this.SaveButton.Text = TorroTec_Resources.Resources.Save1;
            this.Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
        }

        /// <summary>
        /// Runs after the constructor, so Initialized is already true. Each assignment below can
        /// therefore trigger SynchronizeDataProtectionOption, which selects the matching preset or
        /// UserDefined for the loaded state.
        /// </summary>
        private void LoadHandler(object s, EventArgs e)
        {
            // Saved field names that have no grid row are ignored. A name listed in both
            // EncryptedFields and DeletedFields ends up as Delete, because the deleted list is
            // applied second.
            foreach (var fieldName in this.LabEncryptionSettings.EncryptedFields)
            {
                // A linear scan of every row for each saved name, stopping at the first match.
                // Grid names are upper-cased in SetupDataFieldGrid and compared with
                // case-sensitive equality, so a saved name in another case finds no row.
                for (var i = 0; i <= this.FieldProtectionDataGrid.RowCount - 1; i++)
                {
                    // The ?? "" on both sides makes a null cell value equal a null or empty saved
                    // name.
                    if ((DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.FieldName].Value) ?? "") == (fieldName ?? ""))
                    {
                        // Initialized is already true, so this write raises CellValueChanged and
                        // runs SynchronizeDataProtectionOption with the grid as sender. That call
                        // can only pick a preset or set UserDefined, and the preset combo may
                        // change several times while the lists load.
                        this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.ProtectionOption].Value = TextFieldEncryptionOptions.Encrypt;
                        break;
                    }
                }
            }

            foreach (var fieldName in this.LabEncryptionSettings.DeletedFields)
            {
                for (var i = 0; i <= this.FieldProtectionDataGrid.RowCount - 1; i++)
                {
                    if ((DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.FieldName].Value) ?? "") == (fieldName ?? ""))
                    {
                        // Overwrites an Encrypt set by the loop above when the same name appears
                        // in both lists.
                        this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.ProtectionOption].Value = TextFieldEncryptionOptions.Delete;
                        break;
                    }
                }
            }

            // Rows not named in either saved list default to NoChange, so RetrieveFormOptions
            // never sees an empty option.
            for (var i = 0; i <= this.FieldProtectionDataGrid.RowCount - 1; i++)
            {
                // Like the writes above, each fill raises CellValueChanged and a preset check.
                if (string.IsNullOrEmpty(DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.ProtectionOption].Value)))
                {
                    this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.ProtectionOption].Value = TextFieldEncryptionOptions.NoChange;
                }
            }

            // NumericUpDown.Value throws ArgumentOutOfRangeException if the saved length lies
            // outside 8 to 255. The same applies to ShiftDays outside 30 to 3000 below.
            this.LengthOfProtectedValueNumericUpDown.Value = this.LabEncryptionSettings.EncryptedFieldLength;
            // Shown as saved. The value is trimmed only when RetrieveFormOptions reads it back.
            this.SecretWordTextBox.Text = this.LabEncryptionSettings.SecretWord;
            this.IncludeUnderscoresCheckbox.Checked = this.LabEncryptionSettings.IncludeUnderscoresInProtectedValue;
            // The checkbox is the inverse of the stored flag: checked means numbers only, i.e. not
            // hexadecimal.
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.Checked = !this.LabEncryptionSettings.HexadecimalProtectedValue;

            // A saved value that is not in a combo's list leaves that combo's selection unchanged.
            this.AgeComboBox.SelectedValue = this.LabEncryptionSettings.AgeProtection;
            // Age is assigned before date of birth, and each assignment can run the HIPAA/CAPTURA
            // pairing in SynchronizeDataProtectionOption. For example, a saved AgeHipaa first
            // moves this combo to YearOfBirthHipaa, and this line then assigns the saved
            // date-of-birth value, which can start the pairing again in the other direction.
            this.DateOfBirthComboBox.SelectedValue = this.LabEncryptionSettings.DateOfBirthProtection;
            this.OtherDatesComboBox.SelectedValue = this.LabEncryptionSettings.OtherDateProtection;
            // Raises CheckedChanged, so AddOrSubtractCheckboxChanged enables or disables the
            // day-shift panel to match.
            this.AddOrSubtractDaysCheckbox.Checked = this.LabEncryptionSettings.AddOrSubtractDays;
            // The two radio buttons share a panel and are mutually exclusive, so checking one
            // clears the other. The radio buttons and the day count are not wired to
            // SynchronizeDataProtectionOption.
            if (this.LabEncryptionSettings.AddDays)
            {
                this.AddDaysRadioButton.Checked = true;
            }
            else
            {
                this.SubtractDaysRadioButton.Checked = true;
            }

            // The saved day count is loaded even when the day shift is off, so RetrieveFormOptions
            // saves it back unchanged.
            this.NumberOfDaysNumericUpDown.Value = this.LabEncryptionSettings.ShiftDays;
        }

        /// <summary>
        /// Applies a preset to the grid and the age/date combos. UserDefined changes nothing and
        /// keeps whatever the user set.
        /// </summary>
        private void DataProtectionOption_SelectedValueChanged(object s, EventArgs e)
        {
            //On initialization don't override data
            if (!Initialized)
            {
                return;
            }

            // This handler is wired only to DataProtectionComboBox, so the cast never yields
            // another control.
            var dataProtectionOption = DatabaseHelper.NullSafeString((s as ComboBox).SelectedValue);
            if ((dataProtectionOption ?? "") == (DataProtectionOptions.UserDefined ?? ""))
            {
                return;
            }

            //Suppress checks that will undo the user defined state in the combo box
            this.SuppressDataProtectionOptionCheck = true;

            //Settings for all options
            this.SetCommonlyEncryptedAndDeletedFields();

            //Now set other options
            var selectedOption = dataProtectionOption ?? "";
            // Presets set only the commonly encrypted and deleted rows and the three age/date
            // combos. Other grid rows, the day-shift checkbox and the text output settings keep
            // their current values.
            if (selectedOption == (DataProtectionOptions.Default_ ?? ""))
            {
                // Each of these assignments raises SelectedValueChanged.
                // SynchronizeDataProtectionOption returns at once because of the suppress flag, so
                // neither the HIPAA/CAPTURA pairing nor the UserDefined fallback runs.
                this.DateOfBirthComboBox.SelectedValue = DateProtectionOptions.Delete;
                this.AgeComboBox.SelectedValue = AgeProtectionOptions.AgeInYears;
                this.OtherDatesComboBox.SelectedValue = DateProtectionOptions.NoChange;
            }
            else if (selectedOption == (DataProtectionOptions.HIPAA ?? ""))
            {
                this.DateOfBirthComboBox.SelectedValue = DateProtectionOptions.YearOfBirthHipaa;
                this.AgeComboBox.SelectedValue = AgeProtectionOptions.AgeHipaa;
                this.OtherDatesComboBox.SelectedValue = DateProtectionOptions.YearOnly;
            }
            else if (selectedOption == (DataProtectionOptions.CAPTURA ?? ""))
            {
                this.DateOfBirthComboBox.SelectedValue = DateProtectionOptions.YearOfBirthCaptura;
                this.AgeComboBox.SelectedValue = AgeProtectionOptions.AgeCaptura;
                this.OtherDatesComboBox.SelectedValue = DateProtectionOptions.NoChange;
            }

            // No preset check runs after the flag is cleared. The preset combo keeps the option
            // the user chose.
            this.SuppressDataProtectionOptionCheck = false;
        }

        /// <summary>
        /// Combo box cells in a grid only raise CellValueChanged after the edit is committed.
        /// Committing when the cell becomes dirty makes SynchronizeDataProtectionOption run as soon
        /// as the user picks an option.
        /// </summary>
        private void CommitChange(object s, EventArgs e)
        {
            // The grid raises CurrentCellDirtyStateChanged for every edit. Committing here only
            // when the cell is dirty avoids a commit when nothing changed.
            if (this.FieldProtectionDataGrid.IsCurrentCellDirty)
            {
                // The commit stores the new value in the cell, and that raises CellValueChanged.
                this.FieldProtectionDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        /// <summary>
        /// Handles value changes from the grid and the three age/date combo boxes. If the current
        /// settings exactly match a preset, it selects that preset. If the user picked one half of
        /// a HIPAA or CAPTURA age/date-of-birth pair, it sets the other half. Otherwise it switches
        /// the preset combo to UserDefined.
        /// </summary>
        private void SynchronizeDataProtectionOption(object s, EventArgs e)
        {
            // Skipped during construction and while a preset is being applied. Without this, the
            // preset's own writes to the combo boxes would re-enter here and flip the selection to
            // UserDefined partway through.
            if (!this.Initialized || this.SuppressDataProtectionOptionCheck)
            {
                return;
            }

            // Only the rows named in the two common sets are compared. Any other row can hold any
            // option and still match a preset.
            var match = true;

            //Ensure the encrypt fields match
            foreach (var encryptedFieldName in CommonlyEncryptedFields)
            {
                // Stops scanning the remaining common fields as soon as one mismatch is found.
                if (!match)
                {
                    break;
                }

                // A commonly encrypted field that is absent from the grid does not break the
                // match; only a present row with another option does.
                for (var i = 0; i <= this.FieldProtectionDataGrid.RowCount - 1; i++)
                {
                    if ((DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.FieldName].Value) ?? "") == (encryptedFieldName ?? ""))
                    {
                        if ((DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.ProtectionOption].Value) ?? "") != (TextFieldEncryptionOptions.Encrypt ?? ""))
                        {
                            match = false;
                        }

                        // Field names are unique in the grid, so the search stops at the first row
                        // with this name.
                        break;
                    }
                }
            }

            //Ensure the deleted fields match
            foreach (var deletedFieldName in CommonlyDeletedFields)
            {
                // Skips the deleted-field check when an encrypted field already failed.
                if (!match)
                {
                    break;
                }

                for (var i = 0; i <= this.FieldProtectionDataGrid.RowCount - 1; i++)
                {
                    if ((DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.FieldName].Value) ?? "") == (deletedFieldName ?? ""))
                    {
                        if ((DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.ProtectionOption].Value) ?? "") != (TextFieldEncryptionOptions.Delete ?? ""))
                        {
                            match = false;
                        }

                        break;
                    }
                }
            }

            //Ensure date/age options match
            if (match)
            {
                // The output format, length, secret word, day count and direction play no part in
                // recognising a preset. Only the three combos and the day-shift checkbox do.
                var dateOfBirthComboBoxValue = DatabaseHelper.NullSafeString(this.DateOfBirthComboBox.SelectedValue) ?? "";
                // Example: date of birth Delete, age AgeInYears, other dates NoChange and day
                // shift unchecked selects Default. The same values with day shift checked fall
                // through to the pairing and UserDefined code below.
                if (dateOfBirthComboBoxValue == (DateProtectionOptions.Delete ?? ""))
                {
                    if ((DatabaseHelper.NullSafeString(this.AgeComboBox.SelectedValue) ?? "") == (AgeProtectionOptions.AgeInYears ?? ""))
                    {
                        if ((DatabaseHelper.NullSafeString(this.OtherDatesComboBox.SelectedValue) ?? "") == (DateProtectionOptions.NoChange ?? ""))
                        {
                            if (!this.AddOrSubtractDaysCheckbox.Checked)
                            {
                                // Only assigns when the value differs, so SelectedValueChanged
                                // does not fire again and re-apply the preset for no reason.
                                if ((DatabaseHelper.NullSafeString(this.DataProtectionComboBox.SelectedValue) ?? "") != (DataProtectionOptions.Default_ ?? ""))
                                {
                                    this.DataProtectionComboBox.SelectedValue = DataProtectionOptions.Default_;
                                }

                                // Each preset match returns early so the fallback to UserDefined
                                // at the end is not reached.
                                return;
                            }
                        }
                    }
                }
                else if (dateOfBirthComboBoxValue == (DateProtectionOptions.YearOfBirthHipaa ?? ""))
                {
                    // HIPAA requires the HIPAA year of birth, the HIPAA age grouping, YearOnly for
                    // other dates and no day shift, which is the set
                    // DataProtectionOption_SelectedValueChanged applies.
                    if (((DatabaseHelper.NullSafeString(this.AgeComboBox.SelectedValue) ?? "") == (AgeProtectionOptions.AgeHipaa ?? "")) && ((DatabaseHelper.NullSafeString(this.OtherDatesComboBox.SelectedValue) ?? "") == (DateProtectionOptions.YearOnly ?? "")) && (!this.AddOrSubtractDaysCheckbox.Checked))
                    {
                        if ((DatabaseHelper.NullSafeString(this.DataProtectionComboBox.SelectedValue) ?? "") != (DataProtectionOptions.HIPAA ?? ""))
                        {
                            // Selecting HIPAA here runs DataProtectionOption_SelectedValueChanged.
                            // It re-applies values that already match, and the suppress flag keeps
                            // this handler out while it does so.
                            this.DataProtectionComboBox.SelectedValue = DataProtectionOptions.HIPAA;
                        }

                        return;
                    }
                }
                else if (dateOfBirthComboBoxValue == (DateProtectionOptions.YearOfBirthCaptura ?? ""))
                {
                    // CAPTURA requires the CAPTURA year of birth and age grouping, NoChange for
                    // other dates and no day shift.
                    if (((DatabaseHelper.NullSafeString(this.AgeComboBox.SelectedValue) ?? "") == (AgeProtectionOptions.AgeCaptura ?? "")) && ((DatabaseHelper.NullSafeString(this.OtherDatesComboBox.SelectedValue) ?? "") == (DateProtectionOptions.NoChange ?? "")) && (!this.AddOrSubtractDaysCheckbox.Checked))
                    {
                        if ((DatabaseHelper.NullSafeString(this.DataProtectionComboBox.SelectedValue) ?? "") != (DataProtectionOptions.CAPTURA ?? ""))
                        {
                            this.DataProtectionComboBox.SelectedValue = DataProtectionOptions.CAPTURA;
                        }

                        return;
                    }
                }
            }

            // Reached when no preset matches. A grid edit has the grid as sender, so it skips the
            // pairing and goes straight to UserDefined.
            var comboBox = s as ComboBox;
            if (comboBox != null)
            {
                // The pairing applies only to the age and date-of-birth combos. A change to
                // OtherDatesComboBox that matches no preset always ends in UserDefined.
                if (comboBox == this.DateOfBirthComboBox)
                {
                    var dateOfBirthComboBoxValue = DatabaseHelper.NullSafeString(comboBox.SelectedValue) ?? "";
                    // Picking the HIPAA year of birth also forces the HIPAA age grouping. Setting
                    // AgeComboBox re-enters this handler, and that nested call performs the preset
                    // matching, so this call returns.
                    if ((dateOfBirthComboBoxValue == (DateProtectionOptions.YearOfBirthHipaa ?? "")) && (DatabaseHelper.NullSafeString(this.AgeComboBox.SelectedValue) ?? "") != (AgeProtectionOptions.AgeHipaa ?? ""))
                    {
                        this.AgeComboBox.SelectedValue = AgeProtectionOptions.AgeHipaa;

                        return;
                    }

                    if ((dateOfBirthComboBoxValue == (DateProtectionOptions.YearOfBirthCaptura ?? "")) && (DatabaseHelper.NullSafeString(this.AgeComboBox.SelectedValue) ?? "") != (AgeProtectionOptions.AgeCaptura ?? ""))
                    {
                        this.AgeComboBox.SelectedValue = AgeProtectionOptions.AgeCaptura;

                        return;
                    }
                }
                else if (comboBox == this.AgeComboBox)
                {
                    // Example: with date of birth Delete, picking AgeCaptura sets date of birth to
                    // YearOfBirthCaptura. The nested call then selects CAPTURA if other dates is
                    // NoChange, the day shift is off and the common rows match; otherwise it sets
                    // UserDefined.
                    var ageComboBoxValue = DatabaseHelper.NullSafeString(comboBox.SelectedValue) ?? "";
                    // Mirror of the date-of-birth pairing: a HIPAA or CAPTURA age grouping pulls
                    // the matching date-of-birth option along with it.
                    if ((ageComboBoxValue == (AgeProtectionOptions.AgeHipaa ?? "")) && (DatabaseHelper.NullSafeString(this.DateOfBirthComboBox.SelectedValue) ?? "") != (DateProtectionOptions.YearOfBirthHipaa ?? ""))
                    {
                        this.DateOfBirthComboBox.SelectedValue = DateProtectionOptions.YearOfBirthHipaa;

                        return;
                    }

                    if ((ageComboBoxValue == (AgeProtectionOptions.AgeCaptura ?? "")) && (DatabaseHelper.NullSafeString(this.DateOfBirthComboBox.SelectedValue) ?? "") != (DateProtectionOptions.YearOfBirthCaptura ?? ""))
                    {
                        this.DateOfBirthComboBox.SelectedValue = DateProtectionOptions.YearOfBirthCaptura;

                        return;
                    }
                }
            }

            //If not equal to Captura or HIPAA
            this.DataProtectionComboBox.SelectedValue = DataProtectionOptions.UserDefined;
        }

        /// <summary>
        /// The secret word must be non-blank and at least 8 characters after trimming, matching the
        /// trimmed value RetrieveFormOptions stores. The caller reads the settings through
        /// RetrieveFormOptions after an OK result.
        /// </summary>
        private void SaveButton_Click(object sender, EventArgs e)
        {
            // Checked first, so an empty or all-space entry reports a missing value rather than a
            // short length.
            if (string.IsNullOrWhiteSpace(this.SecretWordTextBox.Text))
            {
                MessageBox.Show(TorroTec_Resources.Resources.NoValue + TorroTec.TextConstants.HyphenSpacer + TorroTec_Resources.Resources.SecretWord);

                return;
            }

            // Example: "  abc1234  " trims to 7 characters and is rejected, while "abcd1234" is
            // accepted.
            if (this.SecretWordTextBox.Text.Trim().Length < 8)
            {
                MessageBox.Show(TorroTec_Resources.Resources.Length + TorroTec.TextConstants.HyphenSpacer + TorroTec_Resources.Resources.SecretWord);

                return;
            }

            // Set only on a successful save; Cancel leaves the flag alone.
            modAnalysisRoutines.DataProtectionOptionsChanged = true;

            // The caller sees OK only when both checks pass. A failed check leaves the form open
            // with its edits intact.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// The text box is not wired to any handler, so a new secret word does not change the
        /// preset selection.
        /// </summary>
        private void NewSecretWordButton_Click(object sender, EventArgs e)
        {
            // A GUID string is 36 characters, so it always passes the 8-character check.
            this.SecretWordTextBox.Text = Guid.NewGuid().ToString();
        }

        /// <summary>
        /// Initialized is false until the constructor ends, so the designer's Enabled = false
        /// stands until load. A checked saved setting enables the panel at that point.
        /// </summary>
        private void AddOrSubtractCheckboxChanged(object s, EventArgs e)
        {
            if (this.Initialized)
            {
                // Disabling the panel greys out the day count, both radio buttons and the New
                // button. RetrieveFormOptions still reads their values.
                this.AddOrSubtractDaysPanel.Enabled = this.AddOrSubtractDaysCheckbox.Checked;
            }
        }

        /// <summary>
        /// Builds the three grid columns and adds one row for each text field. The first entry of
        /// dataFields is skipped. Fields in s_excludedDataFields are also left out, so they can
        /// never be encrypted or deleted here.
        /// </summary>
        private void SetupDataFieldGrid(DataField[] dataFields)
        {
            //Columns

            this.FieldProtectionDataGrid.Columns.AddRange(new DataGridViewColumn[]{
                new DataGridViewTextBoxColumn
                {
                    // Column Names come from ColumnNames, so the Cells[name] lookups throughout
                    // the form find these columns.
                    Name = ColumnNames.FieldDescription,
                    HeaderText = TorroTec_Resources.Resources.Description,
                    ReadOnly = true,
                },
                new DataGridViewTextBoxColumn
                {
                    Name = ColumnNames.FieldName,
                    HeaderText = TorroTec_Resources.Resources.FieldName,
                    MaxInputLength = 10,
                    ReadOnly = true,
                },
                new DataGridViewComboBoxColumn
                {
                    Name = ColumnNames.ProtectionOption,
                    HeaderText = TorroTec_Resources.Resources.DataProtection,
                    DisplayMember = "Item1",
                    ValueMember = "Item2",
                    DataSource = new[]{
                        new Tuple<string, string>(TorroTec_Resources.Resources.NoChange, TextFieldEncryptionOptions.NoChange),
                        new Tuple<string, string>(TorroTec_Resources.Resources.Encrypt, TextFieldEncryptionOptions.Encrypt),
                        new Tuple<string, string>(TorroTec_Resources.Resources.Delete, TextFieldEncryptionOptions.Delete),
                    },
                }});

            // Field names are upper-cased before the exclusion lookup and before being stored. The
            // exclusion and common-field sets are therefore compared against upper-case names. A
            // null dbName would throw here.
            foreach (var field in dataFields.Skip(1).Where(f => (f.dbType ?? "") == (FieldTypes.Text ?? "") && !s_excludedDataFields.Contains(f.dbName.ToUpperInvariant())))
            {
                // Rows.Add fills the description and field name. The option cell stays null until
                // LoadHandler fills it. Example: a dbName of "Surname" is shown and saved as
                // "SURNAME".
                this.FieldProtectionDataGrid.Rows.Add(DynamicTranslator.DataField(field.Description), field.dbName.ToUpperInvariant());
            }
        }

        /// <summary>
        /// Called only from DataProtectionOption_SelectedValueChanged while the suppress flag is
        /// set, so its cell writes start no preset checks. Rows outside both common sets are not
        /// touched, and Encrypt is tested first, so a name in both sets would become Encrypt.
        /// </summary>
        private void SetCommonlyEncryptedAndDeletedFields()
        {
            for (var i = 0; i <= this.FieldProtectionDataGrid.RowCount - 1; i++)
            {
                // A row without a name gives a value that neither set contains, so the row is
                // skipped.
                var fieldName = DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.FieldName].Value);
                if (CommonlyEncryptedFields.Contains(fieldName))
                {
                    this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.ProtectionOption].Value = TextFieldEncryptionOptions.Encrypt;
                }
                else if (CommonlyDeletedFields.Contains(fieldName))
                {
                    this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.ProtectionOption].Value = TextFieldEncryptionOptions.Delete;
                }
            }
        }

        /// <summary>
        /// Builds a new container from the current controls rather than editing the one passed in.
        /// Rows with NoChange are in neither list. The combo values are null if nothing is
        /// selected.
        /// </summary>
        public LaboratoryInfo.EncryptionSettingsContainer RetrieveFormOptions()
        {
            // The object passed to the constructor is never modified. A caller that wants the
            // edits must take this return value.
            var encryptionSettings = new LaboratoryInfo.EncryptionSettingsContainer();

            // Clears any entries the container's constructor may have added, so only rows from the
            // grid are saved.
            encryptionSettings.EncryptedFields.Clear();
            encryptionSettings.DeletedFields.Clear();

            for (var i = 0; i <= this.FieldProtectionDataGrid.RowCount - 1; i++)
            {
                // The upper-cased names from the grid are saved, so later loads match their rows
                // exactly.
                var fieldName = DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.FieldName].Value);
                // ?? "" lets a row with a null option fall through both tests and be left out, as
                // NoChange is.
                var protectionOption = DatabaseHelper.NullSafeString(this.FieldProtectionDataGrid.Rows[i].Cells[ColumnNames.ProtectionOption].Value) ?? "";
                if (protectionOption == (TextFieldEncryptionOptions.Encrypt ?? ""))
                {
                    encryptionSettings.EncryptedFields.Add(fieldName);
                }
                else if (protectionOption == (TextFieldEncryptionOptions.Delete ?? ""))
                {
                    encryptionSettings.DeletedFields.Add(fieldName);
                }
            }

            // The control's limits keep this between 8 and 255. The value has no fractional part,
            // so the conversion loses nothing.
            encryptionSettings.EncryptedFieldLength = Convert.ToInt32(this.LengthOfProtectedValueNumericUpDown.Value);
            // Saves the same trimmed text that SaveButton_Click measured against the 8-character
            // minimum.
            encryptionSettings.SecretWord = this.SecretWordTextBox.Text.Trim();
            encryptionSettings.IncludeUnderscoresInProtectedValue = this.IncludeUnderscoresCheckbox.Checked;
            encryptionSettings.HexadecimalProtectedValue = !this.UseOnlyNumbersInTheEncryptedOutputCheckbox.Checked;

            // The raw option keys are stored, such as "YearHipaa" or "AgeCaptura", not the
            // translated display text.
            encryptionSettings.AgeProtection = DatabaseHelper.NullSafeString(this.AgeComboBox.SelectedValue);
            encryptionSettings.DateOfBirthProtection = DatabaseHelper.NullSafeString(this.DateOfBirthComboBox.SelectedValue);
            encryptionSettings.OtherDateProtection = DatabaseHelper.NullSafeString(this.OtherDatesComboBox.SelectedValue);
            encryptionSettings.AddOrSubtractDays = this.AddOrSubtractDaysCheckbox.Checked;
            // When the day shift is off, AddDays still records which radio button was checked.
            encryptionSettings.AddDays = this.AddDaysRadioButton.Checked;
            // Always between 30 and 3000 because of the control's limits, whether or not the day
            // shift is enabled.
            encryptionSettings.ShiftDays = Convert.ToInt32(this.NumberOfDaysNumericUpDown.Value);

            return encryptionSettings;
        }

        private void NewDayShiftButton_Click(object sender, EventArgs e)
        {
            // Example: a random value of 5000 gives 5000 % 2971 = 2029, and 30 + 2029 = 2059 days.
            var minimum = Convert.ToInt32(this.NumberOfDaysNumericUpDown.Minimum);
            // The +1 makes Maximum reachable. The cast to uint requires Maximum >= Minimum; an
            // inverted range would wrap to a huge divisor.
            var range = (uint)(Convert.ToInt32(this.NumberOfDaysNumericUpDown.Maximum) - minimum + 1);
            // Four bytes are exactly one UInt32 for BitConverter.ToUInt32 below.
            var randomBytes = new byte[4];
            this._randomNumberGenerator.GetBytes(randomBytes);
            // Maps a 32-bit random value onto [Minimum, Maximum] by remainder. With the designer
            // limits 30 and 3000 the range is 2971, so the result is always between 30 and 3000
            // inclusive. The remainder gives the low values a very slight bias because 2^32 is not
            // a multiple of 2971.
            this.NumberOfDaysNumericUpDown.Value = minimum + (int)(BitConverter.ToUInt32(randomBytes, 0) % range);
        }

        /// <summary>
        /// Sets the layout and the limits noted above, and connects every event this form handles.
        /// The grid's dirty-state and value-changed events go to CommitChange and
        /// SynchronizeDataProtectionOption, the three age/date combos go to
        /// SynchronizeDataProtectionOption, the preset combo goes to
        /// DataProtectionOption_SelectedValueChanged, and Load goes to LoadHandler. The day-shift
        /// checkbox is wired only to AddOrSubtractCheckboxChanged.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.FieldProtectionDataGrid = new TorroTec.DoubleBufferedDataGridView();
            this.AgesAndDatesGroupBox = new System.Windows.Forms.GroupBox();
            this.AddOrSubtractDaysCheckbox = new System.Windows.Forms.CheckBox();
            this.AddOrSubtractDaysPanel = new System.Windows.Forms.Panel();
            this.NewDayShiftButton = new System.Windows.Forms.Button();
            this.NumberOfDaysNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.NumberOfDaysLabel = new System.Windows.Forms.Label();
            this.SubtractDaysRadioButton = new System.Windows.Forms.RadioButton();
            this.AddDaysRadioButton = new System.Windows.Forms.RadioButton();
            this.OtherDatesLabel = new System.Windows.Forms.Label();
            this.OtherDatesComboBox = new System.Windows.Forms.ComboBox();
            this.DateOfBirthLabel = new System.Windows.Forms.Label();
            this.DateOfBirthComboBox = new System.Windows.Forms.ComboBox();
            this.AgeLabel = new System.Windows.Forms.Label();
            this.AgeComboBox = new System.Windows.Forms.ComboBox();
            this.TextFieldProtectionSettingsGroupBox = new System.Windows.Forms.GroupBox();
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox = new System.Windows.Forms.CheckBox();
            this.IncludeUnderscoresCheckbox = new System.Windows.Forms.CheckBox();
            this.NewSecretWordButton = new System.Windows.Forms.Button();
            this.SecretWordTextBox = new System.Windows.Forms.TextBox();
            this.LengthOfProtectedValueNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.SecretWordLabel = new System.Windows.Forms.Label();
            this.LengthOfProtectedValueLabel = new System.Windows.Forms.Label();
            this.DataProtectionLabel = new System.Windows.Forms.Label();
            this.DataProtectionComboBox = new System.Windows.Forms.ComboBox();
            this.SaveButton = new System.Windows.Forms.Button();
            this.Cancel_Button = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.FieldProtectionDataGrid)).BeginInit();
            this.AgesAndDatesGroupBox.SuspendLayout();
            this.AddOrSubtractDaysPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.NumberOfDaysNumericUpDown)).BeginInit();
            this.TextFieldProtectionSettingsGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.LengthOfProtectedValueNumericUpDown)).BeginInit();
            this.SuspendLayout();
            // 
            // FieldProtectionDataGrid
            // 
            this.FieldProtectionDataGrid.AllowUserToAddRows = false;
            this.FieldProtectionDataGrid.AllowUserToDeleteRows = false;
            this.FieldProtectionDataGrid.AllowUserToResizeRows = false;
            this.FieldProtectionDataGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.FieldProtectionDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.FieldProtectionDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.FieldProtectionDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.FieldProtectionDataGrid.Location = new System.Drawing.Point(6, 19);
            this.FieldProtectionDataGrid.Name = "FieldProtectionDataGrid";
            this.FieldProtectionDataGrid.RowHeadersVisible = false;
            this.FieldProtectionDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.FieldProtectionDataGrid.Size = new System.Drawing.Size(667, 157);
            this.FieldProtectionDataGrid.TabIndex = 0;
            this.FieldProtectionDataGrid.CurrentCellDirtyStateChanged += new System.EventHandler(this.CommitChange);
            this.FieldProtectionDataGrid.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.SynchronizeDataProtectionOption);
            // 
            // AgesAndDatesGroupBox
            // 
            this.AgesAndDatesGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.AgesAndDatesGroupBox.Controls.Add(this.AddOrSubtractDaysCheckbox);
            this.AgesAndDatesGroupBox.Controls.Add(this.AddOrSubtractDaysPanel);
            this.AgesAndDatesGroupBox.Controls.Add(this.OtherDatesLabel);
            this.AgesAndDatesGroupBox.Controls.Add(this.OtherDatesComboBox);
            this.AgesAndDatesGroupBox.Controls.Add(this.DateOfBirthLabel);
            this.AgesAndDatesGroupBox.Controls.Add(this.DateOfBirthComboBox);
            this.AgesAndDatesGroupBox.Controls.Add(this.AgeLabel);
            this.AgesAndDatesGroupBox.Controls.Add(this.AgeComboBox);
            this.AgesAndDatesGroupBox.Location = new System.Drawing.Point(12, 329);
            this.AgesAndDatesGroupBox.Name = "AgesAndDatesGroupBox";
            this.AgesAndDatesGroupBox.Size = new System.Drawing.Size(679, 183);
            this.AgesAndDatesGroupBox.TabIndex = 2;
            this.AgesAndDatesGroupBox.TabStop = false;
            this.AgesAndDatesGroupBox.Text = "Ages and dates";
            // 
            // AddOrSubtractDaysCheckbox
            // 
            this.AddOrSubtractDaysCheckbox.AutoSize = true;
            this.AddOrSubtractDaysCheckbox.Location = new System.Drawing.Point(256, 100);
            this.AddOrSubtractDaysCheckbox.Name = "AddOrSubtractDaysCheckbox";
            this.AddOrSubtractDaysCheckbox.Size = new System.Drawing.Size(126, 17);
            this.AddOrSubtractDaysCheckbox.TabIndex = 3;
            this.AddOrSubtractDaysCheckbox.Text = "Add or subtract days.";
            this.AddOrSubtractDaysCheckbox.UseVisualStyleBackColor = true;
            this.AddOrSubtractDaysCheckbox.CheckedChanged += new System.EventHandler(this.AddOrSubtractCheckboxChanged);
            // 
            // AddOrSubtractDaysPanel
            // 
            this.AddOrSubtractDaysPanel.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.AddOrSubtractDaysPanel.Controls.Add(this.NewDayShiftButton);
            this.AddOrSubtractDaysPanel.Controls.Add(this.NumberOfDaysNumericUpDown);
            this.AddOrSubtractDaysPanel.Controls.Add(this.NumberOfDaysLabel);
            this.AddOrSubtractDaysPanel.Controls.Add(this.SubtractDaysRadioButton);
            this.AddOrSubtractDaysPanel.Controls.Add(this.AddDaysRadioButton);
            this.AddOrSubtractDaysPanel.Enabled = false;
            this.AddOrSubtractDaysPanel.Location = new System.Drawing.Point(256, 123);
            this.AddOrSubtractDaysPanel.Name = "AddOrSubtractDaysPanel";
            this.AddOrSubtractDaysPanel.Size = new System.Drawing.Size(354, 54);
            this.AddOrSubtractDaysPanel.TabIndex = 4;
            // 
            // NewDayShiftButton
            // 
            this.NewDayShiftButton.Location = new System.Drawing.Point(208, 23);
            this.NewDayShiftButton.Name = "NewDayShiftButton";
            this.NewDayShiftButton.Size = new System.Drawing.Size(116, 23);
            this.NewDayShiftButton.TabIndex = 3;
            this.NewDayShiftButton.Text = "&New";
            this.NewDayShiftButton.UseVisualStyleBackColor = true;
            this.NewDayShiftButton.Click += new System.EventHandler(this.NewDayShiftButton_Click);
            // 
            // NumberOfDaysNumericUpDown
            // 
            this.NumberOfDaysNumericUpDown.Location = new System.Drawing.Point(151, 26);
            this.NumberOfDaysNumericUpDown.Maximum = new decimal(new int[] { 3000, 0, 0, 0 });
            this.NumberOfDaysNumericUpDown.Minimum = new decimal(new int[] { 30, 0, 0, 0 });
            this.NumberOfDaysNumericUpDown.Name = "NumberOfDaysNumericUpDown";
            this.NumberOfDaysNumericUpDown.Size = new System.Drawing.Size(51, 20);
            this.NumberOfDaysNumericUpDown.TabIndex = 2;
            this.NumberOfDaysNumericUpDown.Value = new decimal(new int[] { 719, 0, 0, 0 });
            // 
            // NumberOfDaysLabel
            // 
            this.NumberOfDaysLabel.AutoSize = true;
            this.NumberOfDaysLabel.Location = new System.Drawing.Point(3, 28);
            this.NumberOfDaysLabel.Name = "NumberOfDaysLabel";
            this.NumberOfDaysLabel.Size = new System.Drawing.Size(81, 13);
            this.NumberOfDaysLabel.TabIndex = 2;
            this.NumberOfDaysLabel.Text = "Number of days";
            // 
            // SubtractDaysRadioButton
            // 
            this.SubtractDaysRadioButton.AutoSize = true;
            this.SubtractDaysRadioButton.Location = new System.Drawing.Point(195, 3);
            this.SubtractDaysRadioButton.Name = "SubtractDaysRadioButton";
            this.SubtractDaysRadioButton.Size = new System.Drawing.Size(90, 17);
            this.SubtractDaysRadioButton.TabIndex = 1;
            this.SubtractDaysRadioButton.TabStop = true;
            this.SubtractDaysRadioButton.Text = "Subtract days";
            this.SubtractDaysRadioButton.UseVisualStyleBackColor = true;
            // 
            // AddDaysRadioButton
            // 
            this.AddDaysRadioButton.AutoSize = true;
            this.AddDaysRadioButton.Location = new System.Drawing.Point(3, 3);
            this.AddDaysRadioButton.Name = "AddDaysRadioButton";
            this.AddDaysRadioButton.Size = new System.Drawing.Size(69, 17);
            this.AddDaysRadioButton.TabIndex = 0;
            this.AddDaysRadioButton.TabStop = true;
            this.AddDaysRadioButton.Text = "Add days";
            this.AddDaysRadioButton.UseVisualStyleBackColor = true;
            // 
            // OtherDatesLabel
            // 
            this.OtherDatesLabel.AutoSize = true;
            this.OtherDatesLabel.Location = new System.Drawing.Point(6, 76);
            this.OtherDatesLabel.Name = "OtherDatesLabel";
            this.OtherDatesLabel.Size = new System.Drawing.Size(62, 13);
            this.OtherDatesLabel.TabIndex = 5;
            this.OtherDatesLabel.Text = "Other dates";
            // 
            // OtherDatesComboBox
            // 
            this.OtherDatesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.OtherDatesComboBox.FormattingEnabled = true;
            this.OtherDatesComboBox.Location = new System.Drawing.Point(256, 73);
            this.OtherDatesComboBox.Name = "OtherDatesComboBox";
            this.OtherDatesComboBox.Size = new System.Drawing.Size(272, 21);
            this.OtherDatesComboBox.TabIndex = 2;
            this.OtherDatesComboBox.SelectedValueChanged += new System.EventHandler(this.SynchronizeDataProtectionOption);
            // 
            // DateOfBirthLabel
            // 
            this.DateOfBirthLabel.AutoSize = true;
            this.DateOfBirthLabel.Location = new System.Drawing.Point(6, 49);
            this.DateOfBirthLabel.Name = "DateOfBirthLabel";
            this.DateOfBirthLabel.Size = new System.Drawing.Size(65, 13);
            this.DateOfBirthLabel.TabIndex = 3;
            this.DateOfBirthLabel.Text = "Date of birth";
            // 
            // DateOfBirthComboBox
            // 
            this.DateOfBirthComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.DateOfBirthComboBox.FormattingEnabled = true;
            this.DateOfBirthComboBox.Location = new System.Drawing.Point(256, 46);
            this.DateOfBirthComboBox.Name = "DateOfBirthComboBox";
            this.DateOfBirthComboBox.Size = new System.Drawing.Size(272, 21);
            this.DateOfBirthComboBox.TabIndex = 1;
            this.DateOfBirthComboBox.SelectedValueChanged += new System.EventHandler(this.SynchronizeDataProtectionOption);
            // 
            // AgeLabel
            // 
            this.AgeLabel.AutoSize = true;
            this.AgeLabel.Location = new System.Drawing.Point(6, 22);
            this.AgeLabel.Name = "AgeLabel";
            this.AgeLabel.Size = new System.Drawing.Size(26, 13);
            this.AgeLabel.TabIndex = 1;
            this.AgeLabel.Text = "Age";
            // 
            // AgeComboBox
            // 
            this.AgeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.AgeComboBox.FormattingEnabled = true;
            this.AgeComboBox.Location = new System.Drawing.Point(256, 19);
            this.AgeComboBox.Name = "AgeComboBox";
            this.AgeComboBox.Size = new System.Drawing.Size(272, 21);
            this.AgeComboBox.TabIndex = 0;
            this.AgeComboBox.SelectedValueChanged += new System.EventHandler(this.SynchronizeDataProtectionOption);
            // 
            // TextFieldProtectionSettingsGroupBox
            // 
            this.TextFieldProtectionSettingsGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.TextFieldProtectionSettingsGroupBox.Controls.Add(this.UseOnlyNumbersInTheEncryptedOutputCheckbox);
            this.TextFieldProtectionSettingsGroupBox.Controls.Add(this.IncludeUnderscoresCheckbox);
            this.TextFieldProtectionSettingsGroupBox.Controls.Add(this.NewSecretWordButton);
            this.TextFieldProtectionSettingsGroupBox.Controls.Add(this.SecretWordTextBox);
            this.TextFieldProtectionSettingsGroupBox.Controls.Add(this.LengthOfProtectedValueNumericUpDown);
            this.TextFieldProtectionSettingsGroupBox.Controls.Add(this.SecretWordLabel);
            this.TextFieldProtectionSettingsGroupBox.Controls.Add(this.LengthOfProtectedValueLabel);
            this.TextFieldProtectionSettingsGroupBox.Controls.Add(this.FieldProtectionDataGrid);
            this.TextFieldProtectionSettingsGroupBox.Location = new System.Drawing.Point(12, 43);
            this.TextFieldProtectionSettingsGroupBox.Name = "TextFieldProtectionSettingsGroupBox";
            this.TextFieldProtectionSettingsGroupBox.Size = new System.Drawing.Size(679, 280);
            this.TextFieldProtectionSettingsGroupBox.TabIndex = 1;
            this.TextFieldProtectionSettingsGroupBox.TabStop = false;
            this.TextFieldProtectionSettingsGroupBox.Text = "Text fields";
            // 
            // UseOnlyNumbersInTheEncryptedOutputCheckbox
            // 
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.AutoSize = true;
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.Checked = true;
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.Location = new System.Drawing.Point(256, 257);
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.Name = "UseOnlyNumbersInTheEncryptedOutputCheckbox";
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.Size = new System.Drawing.Size(221, 17);
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.TabIndex = 5;
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.Text = "Use only numbers in the encrypted value.";
            this.UseOnlyNumbersInTheEncryptedOutputCheckbox.UseVisualStyleBackColor = true;
            // 
            // IncludeUnderscoresCheckbox
            // 
            this.IncludeUnderscoresCheckbox.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.IncludeUnderscoresCheckbox.AutoSize = true;
            this.IncludeUnderscoresCheckbox.Checked = true;
            this.IncludeUnderscoresCheckbox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.IncludeUnderscoresCheckbox.Location = new System.Drawing.Point(256, 234);
            this.IncludeUnderscoresCheckbox.Name = "IncludeUnderscoresCheckbox";
            this.IncludeUnderscoresCheckbox.Size = new System.Drawing.Size(233, 17);
            this.IncludeUnderscoresCheckbox.TabIndex = 4;
            this.IncludeUnderscoresCheckbox.Text = "Include underscores in the encrypted value.";
            this.IncludeUnderscoresCheckbox.UseVisualStyleBackColor = true;
            // 
            // NewSecretWordButton
            // 
            this.NewSecretWordButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.NewSecretWordButton.Location = new System.Drawing.Point(557, 205);
            this.NewSecretWordButton.Name = "NewSecretWordButton";
            this.NewSecretWordButton.Size = new System.Drawing.Size(116, 23);
            this.NewSecretWordButton.TabIndex = 3;
            this.NewSecretWordButton.Text = "&New";
            this.NewSecretWordButton.UseVisualStyleBackColor = true;
            this.NewSecretWordButton.Click += new System.EventHandler(this.NewSecretWordButton_Click);
            // 
            // SecretWordTextBox
            // 
            this.SecretWordTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.SecretWordTextBox.Location = new System.Drawing.Point(256, 208);
            this.SecretWordTextBox.Name = "SecretWordTextBox";
            this.SecretWordTextBox.Size = new System.Drawing.Size(295, 20);
            this.SecretWordTextBox.TabIndex = 2;
            // 
            // LengthOfProtectedValueNumericUpDown
            // 
            this.LengthOfProtectedValueNumericUpDown.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.LengthOfProtectedValueNumericUpDown.Location = new System.Drawing.Point(256, 182);
            this.LengthOfProtectedValueNumericUpDown.Maximum = new decimal(new int[] { 255, 0, 0, 0 });
            this.LengthOfProtectedValueNumericUpDown.Minimum = new decimal(new int[] { 8, 0, 0, 0 });
            this.LengthOfProtectedValueNumericUpDown.Name = "LengthOfProtectedValueNumericUpDown";
            this.LengthOfProtectedValueNumericUpDown.Size = new System.Drawing.Size(72, 20);
            this.LengthOfProtectedValueNumericUpDown.TabIndex = 1;
            this.LengthOfProtectedValueNumericUpDown.Value = new decimal(new int[] { 12, 0, 0, 0 });
            // 
            // SecretWordLabel
            // 
            this.SecretWordLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.SecretWordLabel.AutoSize = true;
            this.SecretWordLabel.Location = new System.Drawing.Point(6, 211);
            this.SecretWordLabel.Name = "SecretWordLabel";
            this.SecretWordLabel.Size = new System.Drawing.Size(64, 13);
            this.SecretWordLabel.TabIndex = 3;
            this.SecretWordLabel.Text = "Secret word";
            // 
            // LengthOfProtectedValueLabel
            // 
            this.LengthOfProtectedValueLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.LengthOfProtectedValueLabel.AutoSize = true;
            this.LengthOfProtectedValueLabel.Location = new System.Drawing.Point(6, 184);
            this.LengthOfProtectedValueLabel.Name = "LengthOfProtectedValueLabel";
            this.LengthOfProtectedValueLabel.Size = new System.Drawing.Size(129, 13);
            this.LengthOfProtectedValueLabel.TabIndex = 2;
            this.LengthOfProtectedValueLabel.Text = "Length of protected value";
            // 
            // DataProtectionLabel
            // 
            this.DataProtectionLabel.AutoSize = true;
            this.DataProtectionLabel.Location = new System.Drawing.Point(12, 15);
            this.DataProtectionLabel.Name = "DataProtectionLabel";
            this.DataProtectionLabel.Size = new System.Drawing.Size(80, 13);
            this.DataProtectionLabel.TabIndex = 3;
            this.DataProtectionLabel.Text = "Data protection";
            // 
            // DataProtectionComboBox
            // 
            this.DataProtectionComboBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.DataProtectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.DataProtectionComboBox.FormattingEnabled = true;
            this.DataProtectionComboBox.Location = new System.Drawing.Point(268, 12);
            this.DataProtectionComboBox.Name = "DataProtectionComboBox";
            this.DataProtectionComboBox.Size = new System.Drawing.Size(347, 21);
            this.DataProtectionComboBox.TabIndex = 0;
            this.DataProtectionComboBox.SelectedValueChanged += new System.EventHandler(this.DataProtectionOption_SelectedValueChanged);
            // 
            // SaveButton
            // 
            this.SaveButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.SaveButton.Location = new System.Drawing.Point(453, 518);
            this.SaveButton.Name = "SaveButton";
            this.SaveButton.Size = new System.Drawing.Size(116, 23);
            this.SaveButton.TabIndex = 3;
            this.SaveButton.Text = "&Save";
            this.SaveButton.UseVisualStyleBackColor = true;
            this.SaveButton.Click += new System.EventHandler(this.SaveButton_Click);
            // 
            // Cancel_Button
            // 
            this.Cancel_Button.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Cancel_Button.Location = new System.Drawing.Point(575, 518);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.Size = new System.Drawing.Size(116, 23);
            this.Cancel_Button.TabIndex = 4;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            // 
            // DataProtectionConfiguration
            // 
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new System.Drawing.Size(703, 553);
            this.Controls.Add(this.Cancel_Button);
            this.Controls.Add(this.SaveButton);
            this.Controls.Add(this.DataProtectionComboBox);
            this.Controls.Add(this.DataProtectionLabel);
            this.Controls.Add(this.TextFieldProtectionSettingsGroupBox);
            this.Controls.Add(this.AgesAndDatesGroupBox);
            this.MinimumSize = new System.Drawing.Size(696, 472);
            this.Name = "DataProtectionConfiguration";
            this.Text = "Data protection";
            this.Load += new System.EventHandler(this.LoadHandler);
            ((System.ComponentModel.ISupportInitialize)(this.FieldProtectionDataGrid)).EndInit();
            this.AgesAndDatesGroupBox.ResumeLayout(false);
            this.AgesAndDatesGroupBox.PerformLayout();
            this.AddOrSubtractDaysPanel.ResumeLayout(false);
            this.AddOrSubtractDaysPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.NumberOfDaysNumericUpDown)).EndInit();
            this.TextFieldProtectionSettingsGroupBox.ResumeLayout(false);
            this.TextFieldProtectionSettingsGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.LengthOfProtectedValueNumericUpDown)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
