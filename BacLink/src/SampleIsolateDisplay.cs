using System.Data;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Shows the first converted isolate before the conversion goes on: each field's local value
    /// and its CALNEVIO value, and the antibiotic results. OK continues; Cancel stops the
    /// conversion.
    /// </summary>
    internal class SampleIsolateDisplay : FormTemplate
    {
        private readonly Label IsolateCountLabel = new Label { Dock = DockStyle.Top, Height = 24, TextAlign = ContentAlignment.MiddleLeft };
        private readonly DataGridView FieldsDataGridView = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, RowHeadersVisible = false };
        private readonly DataGridView AntibioticsDataGridView = new DataGridView { Dock = DockStyle.Bottom, Height = 150, ReadOnly = true, AllowUserToAddRows = false, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, RowHeadersVisible = false, ColumnHeadersVisible = false };
        private readonly FlowLayoutPanel ButtonPanel = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
        private readonly Button OkButton = new Button { DialogResult = DialogResult.OK };
        private readonly Button Cancel_Button = new Button { DialogResult = DialogResult.Cancel };

        /// <summary>The table of the sample's fields: field name, local value, CALNEVIO value.</summary>
        public static DataTable CreateSampleDataTable()
        {
            var table = new DataTable();
            table.Columns.Add(new DataColumn("FieldName", typeof(string)) { MaxLength = 50 });
            table.Columns.Add(new DataColumn("LocalVal", typeof(string)) { MaxLength = 100 });
            table.Columns.Add(new DataColumn("CalnevioVal", typeof(string)) { MaxLength = 100 });
            return table;
        }

        /// <summary>The table of the sample's antibiotic results, three "code = result" per row.</summary>
        public static DataTable CreateSampleAntibioticDataTable()
        {
            var table = new DataTable();
            for (int column = 0; column < 3; column++)
                table.Columns.Add(new DataColumn($"Antibiotic{column}", typeof(string)));
            return table;
        }

        public SampleIsolateDisplay(long importedIsolateCount, DataTable sampleDataTable, DataTable sampleAntibioticDataTable)
        {
            ClientSize = new Size(640, 480);
            ButtonPanel.Controls.Add(Cancel_Button);
            ButtonPanel.Controls.Add(OkButton);
            Controls.Add(FieldsDataGridView);
            Controls.Add(IsolateCountLabel);
            Controls.Add(AntibioticsDataGridView);
            Controls.Add(ButtonPanel);
            AcceptButton = OkButton;
            CancelButton = Cancel_Button;
            IsolateCountLabel.Text = TorroTec_Resources.Resources.NumberOfIsolates + " = " + importedIsolateCount;
            FieldsDataGridView.DataSource = sampleDataTable;
            AntibioticsDataGridView.DataSource = sampleAntibioticDataTable;
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.Isolate;
            OkButton.Text = TorroTec_Resources.Resources.Continue1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel;
        }
    }
}
