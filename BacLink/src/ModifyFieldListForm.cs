using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Adds fields to the configuration's list of data fields, or deletes them (opened from the
    /// field editor EditDataFieldsForm, which edits the fields themselves). A new field is a TEXT
    /// field of 100 characters, shown and exported; its output name is made dBASE-valid. The
    /// standard fields cannot be deleted, because the conversion looks them up (FieldNumber).
    /// </summary>
    internal class ModifyFieldListForm : FormTemplate
    {
        private readonly ListBox FieldsListBox = new ListBox { Location = new Point(10, 10), Size = new Size(300, 300) };
        private readonly Label DescriptionLabel = new Label { Location = new Point(320, 10), Size = new Size(200, 20) };
        private readonly TextBox DescriptionTextBox = new TextBox { Location = new Point(320, 32), Size = new Size(200, 24) };
        private readonly Label FieldNameLabel = new Label { Location = new Point(320, 62), Size = new Size(200, 20) };
        private readonly TextBox FieldNameTextBox = new TextBox { Location = new Point(320, 84), Size = new Size(200, 24), CharacterCasing = CharacterCasing.Upper };
        private readonly Button AddButton = new Button { Location = new Point(320, 116), Size = new Size(200, 30) };
        private readonly Button DeleteButton = new Button { Location = new Point(320, 160), Size = new Size(200, 30) };
        private readonly Button CloseButton = new Button { Location = new Point(320, 280), Size = new Size(200, 30), DialogResult = DialogResult.OK };

        public ModifyFieldListForm()
        {
            ClientSize = new Size(532, 322);
            Controls.AddRange(new Control[] { FieldsListBox, DescriptionLabel, DescriptionTextBox, FieldNameLabel, FieldNameTextBox, AddButton, DeleteButton, CloseButton });
            AcceptButton = CloseButton;
            AddButton.Click += AddButton_Click;
            DeleteButton.Click += DeleteButton_Click;
            FieldsListBox.SelectedIndexChanged += (s, e) => DeleteButton.Enabled = !IsStandardField(FieldsListBox.SelectedIndex + 1);
            FillFieldList();
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.ModifyTheListOfDataFields;
            DescriptionLabel.Text = TorroTec_Resources.Resources.Description;
            FieldNameLabel.Text = TorroTec_Resources.Resources.FieldName;
            AddButton.Text = TorroTec_Resources.Resources.Add1;
            DeleteButton.Text = TorroTec_Resources.Resources.Delete1;
            CloseButton.Text = TorroTec_Resources.Resources.OK1;
        }

        private void FillFieldList()
        {
            FieldsListBox.Items.Clear();
            for (int i = 1; i < Globals.BacLinkFields.Length; i++)
                FieldsListBox.Items.Add($"{DynamicTranslator.DataField(Globals.BacLinkFields[i].ExportField.Description)} ({Globals.BacLinkFields[i].ExportField.dbName})");
        }

        /// <summary>True for a field the conversion looks up by its place in the list.</summary>
        private static bool IsStandardField(int fieldNumber)
        {
            Type_StandardFields standard = Globals.FieldNumber;
            return fieldNumber <= 0 || typeof(Type_StandardFields).GetFields().Any(f => (int)f.GetValue(standard) == fieldNumber);
        }

        private void AddButton_Click(object sender, EventArgs e)
        {
            string description = DescriptionTextBox.Text.Trim();
            string dbName = modDatabaseRoutines.ValidateDBaseFieldName(FieldNameTextBox.Text);
            // A field needs a description and an output name that no other field has.
            if (description.Length == 0 || dbName.Length == 0 || Globals.BacLinkFields.Skip(1).Any(f => f.ExportField.dbName == dbName))
                return;
            int fieldNumber = Globals.BacLinkFields.Length;
            Array.Resize(ref Globals.BacLinkFields, fieldNumber + 1);
            var noCodeList = new DictionaryInfo();
            var noCodeDictionary = new DictionaryInfo();
            modDatabaseRoutines.DefineBacLinkField(fieldNumber, ref Globals.BacLinkFields, string.Empty, description, dbName, "TEXT", 100, string.Empty, ref noCodeList, ref noCodeDictionary, true, true);
            Globals.BacLinkFields[fieldNumber].ImportField.CalnevioDescription = description;
            DescriptionTextBox.Clear();
            FieldNameTextBox.Clear();
            FillFieldList();
            FieldsListBox.SelectedIndex = fieldNumber - 1;
        }

        private void DeleteButton_Click(object sender, EventArgs e)
        {
            int fieldNumber = FieldsListBox.SelectedIndex + 1;
            if (IsStandardField(fieldNumber))
                return;
            Globals.BacLinkFields = Globals.BacLinkFields.Where((f, i) => i != fieldNumber).ToArray();
            // The fields after it move up one place, and so do the criteria on them; the
            // criteria on the deleted field go with it.
            Globals.Criteria = Globals.Criteria.Where((c, i) => i == 0 || c.VariableFieldNumber != fieldNumber).ToArray();
            for (int c = 1; c < Globals.Criteria.Length; c++)
                if (Globals.Criteria[c].VariableFieldNumber > fieldNumber)
                    Globals.Criteria[c].VariableFieldNumber--;
            ImportRoutines.FindStandardExportFields();
            FillFieldList();
        }
    }
}
