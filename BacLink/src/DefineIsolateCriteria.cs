using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Defines the isolate criterion of one data field for the export filter: the values of a
    /// text field (an isolate is kept, or with Exclude left out, when its value is one of them),
    /// an age range ("0-4") for the age field, or a date range for a date field. OK adds the
    /// criterion to Globals.Criteria after any earlier one of the field; RetrieveFormOptions then
    /// tells the caller to remove that earlier one (IsolateCriteriaList removes the first
    /// criterion of the field).
    /// </summary>
    internal class DefineIsolateCriteria : FormTemplate
    {
        private readonly Label FieldLabel = new Label { Location = new Point(10, 10), Size = new Size(400, 20) };
        private readonly TextBox ValuesTextBox = new TextBox { Location = new Point(10, 36), Size = new Size(400, 24) };
        private readonly CheckBox ExcludeCheckBox = new CheckBox { Location = new Point(10, 66), Size = new Size(400, 24) };
        private readonly DateTimePicker StartDatePicker = new DateTimePicker { Location = new Point(10, 36), Size = new Size(195, 24) };
        private readonly DateTimePicker EndDatePicker = new DateTimePicker { Location = new Point(215, 36), Size = new Size(195, 24) };
        private readonly Button OkButton = new Button { Location = new Point(10, 100), Size = new Size(195, 30) };
        private readonly Button Cancel_Button = new Button { Location = new Point(215, 100), Size = new Size(195, 30), DialogResult = DialogResult.Cancel };

        private int _fieldNumber;
        private string _fieldName = string.Empty;
        private string _fieldType = string.Empty;
        private bool _replacesEarlierCriterion;

        public DefineIsolateCriteria()
        {
            ClientSize = new Size(420, 140);
            Controls.AddRange(new Control[] { FieldLabel, ValuesTextBox, ExcludeCheckBox, StartDatePicker, EndDatePicker, OkButton, Cancel_Button });
            CancelButton = Cancel_Button;
            OkButton.Click += OkButton_Click;
        }

        protected override void ApplyTranslations()
        {
            ExcludeCheckBox.Text = TorroTec_Resources.Resources.Exclude;
            OkButton.Text = TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
        }

        /// <summary>
        /// Prepares the form for field theCurrentFieldNumber of the given field tables and shows
        /// its current criterion, if any.
        /// </summary>
        public void InitializeForm(ref string[] theFieldNames, ref string[] theFieldTypes, ref int[] theFieldLengths, ref string[] theFieldDescriptions,
                                   ref int theCurrentFieldNumber, ref bool isolateLevel)
        {
            _fieldNumber = theCurrentFieldNumber;
            _fieldName = theFieldNames[_fieldNumber] ?? string.Empty;
            _fieldType = theFieldTypes[_fieldNumber] ?? string.Empty;
            Text = DynamicTranslator.DataField(theFieldDescriptions[_fieldNumber]);
            bool isDate = _fieldType == "DATE";
            ValuesTextBox.Visible = !isDate;
            ExcludeCheckBox.Visible = !isDate && _fieldName != CommonFields.Origin.Age;
            StartDatePicker.Visible = EndDatePicker.Visible = isDate;
            FieldLabel.Text = isDate ? TorroTec_Resources.Resources.DateRange : _fieldName == CommonFields.Origin.Age ? TorroTec_Resources.Resources.Age + " (0-4)" : "A, B, C";

            int earlier = FindCriterion();
            if (earlier == 0)
                return;
            Criteria criteria = Globals.Criteria[earlier];
            if (isDate)
            {
                StartDatePicker.Value = criteria.StartDate == DateTime.MinValue ? DateTime.Today : criteria.StartDate;
                EndDatePicker.Value = criteria.EndDate == DateTime.MinValue ? DateTime.Today : criteria.EndDate;
            }
            else
            {
                ValuesTextBox.Text = _fieldName == CommonFields.Origin.Age ? $"{criteria.StartAge}-{criteria.EndAge}" : criteria.DisplayText;
                ExcludeCheckBox.Checked = criteria.ExcludeIsolate;
            }
        }

        /// <summary>True when OK added a criterion that replaces an earlier one of the field.</summary>
        public void RetrieveFormOptions(ref bool replaceEarlierCriterion)
        {
            replaceEarlierCriterion = _replacesEarlierCriterion;
        }

        /// <summary>The first criterion of the field (0: none).</summary>
        private int FindCriterion()
        {
            for (int i = 1; i < Globals.Criteria.Length; i++)
                if (Globals.Criteria[i].VariableFieldNumber == _fieldNumber)
                    return i;
            return 0;
        }

        private void OkButton_Click(object sender, EventArgs e)
        {
            var criteria = new Criteria { VariableFieldNumber = _fieldNumber, ExcludeIsolate = ExcludeCheckBox.Visible && ExcludeCheckBox.Checked };
            if (_fieldType == "DATE")
            {
                criteria.StartDate = StartDatePicker.Value.Date;
                criteria.EndDate = EndDatePicker.Value.Date;
                criteria.DisplayText = criteria.StartDate.ToString("d-MMM-yyyy") + " -- " + criteria.EndDate.ToString("d-MMM-yyyy");
            }
            else if (_fieldName == CommonFields.Origin.Age)
            {
                // An age range needs a hyphen, e.g. "0-4".
                string[] ages = ValuesTextBox.Text.Split('-');
                if (ages.Length != 2)
                    return;
                criteria.StartAge = ages[0].Trim();
                criteria.EndAge = ages[1].Trim();
                criteria.DisplayText = criteria.DisplayTextEnglish = $"{criteria.StartAge}-{criteria.EndAge}";
            }
            else
            {
                // TextValues is tab A tab B tab, so each code is matched with its surrounding tabs.
                string[] values = ValuesTextBox.Text.Split(',').Select(v => v.Trim()).Where(v => v.Length > 0).ToArray();
                if (values.Length == 0)
                    return;
                criteria.TextValues = "\t" + string.Join("\t", values) + "\t";
                criteria.DisplayText = string.Join(", ", values);
                criteria.DisplayTextEnglish = _fieldName == CommonFields.Specimen.SpecimenType
                    ? string.Join(", ", values.Select(v => ImportRoutines.GetSpecimenCodeLanguage("ENGLISH", v)))
                    : criteria.DisplayText;
            }

            _replacesEarlierCriterion = FindCriterion() != 0;
            Array.Resize(ref Globals.Criteria, Globals.Criteria.Length + 1);
            Globals.Criteria[Globals.Criteria.Length - 1] = criteria;
            DialogResult = DialogResult.OK;
        }
    }
}
