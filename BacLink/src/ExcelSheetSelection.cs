/*
 * Shows a list of worksheet names and returns the chosen one. The constructor fills the list and
 * preselects an entry. OK, Cancel, Enter, Escape or a double-click close the dialog, and
 * RetrieveFormOptions then reads back the selection.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// Chooses the worksheet of an Excel file to read. The sheet of the configuration is
    /// preselected when the file has it, else the first one.
    /// </summary>
    internal class ExcelSheetSelection : FormTemplate
    {
        private readonly ListBox SheetsListBox = new ListBox { Dock = DockStyle.Fill };
        private readonly FlowLayoutPanel ButtonPanel = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
        private readonly Button OkButton = new Button { DialogResult = DialogResult.OK };
        private readonly Button Cancel_Button = new Button { DialogResult = DialogResult.Cancel };

        public ExcelSheetSelection(List<string> sheetNames, string selectedSheetName)
        {
            ClientSize = new Size(320, 260);
            ButtonPanel.Controls.Add(Cancel_Button);
            ButtonPanel.Controls.Add(OkButton);
            Controls.Add(SheetsListBox);
            Controls.Add(ButtonPanel);
            AcceptButton = OkButton;
            CancelButton = Cancel_Button;
            foreach (string sheetName in sheetNames)
                SheetsListBox.Items.Add(sheetName);
            // IndexOf gives -1 when the name is absent, and a null name is compared as empty text;
            // for sheets {"Data", "Lab"} and a saved "X" this is -1, and Math.Max turns it into 0,
            // the first sheet.
            int selected = sheetNames.IndexOf(selectedSheetName ?? string.Empty);
            // An empty list gets no selection, since index 0 would be out of range there.
            if (SheetsListBox.Items.Count > 0)
                SheetsListBox.SelectedIndex = Math.Max(0, selected);
            SheetsListBox.DoubleClick += (s, e) => { DialogResult = DialogResult.OK; };
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.TableName;
            OkButton.Text = TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
        }

        /// <summary>The chosen sheet name.</summary>
        public string RetrieveFormOptions()
        {
            // With no selection, as in an empty list, this gives empty text rather than null.
            return SheetsListBox.SelectedItem as string ?? string.Empty;
        }
    }
}
