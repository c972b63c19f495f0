namespace CALNEVIO
{
    partial class SelectOrganismsForm
    {
        private System.Windows.Forms.Label OrganismCodeLabel, SearchLabel, SelectedOrganismsLabel;
        private System.Windows.Forms.TextBox OrganismCodeTextBox, SearchTextBox;
        private System.Windows.Forms.ListBox OrganismListBox, AnalysisOrganismsListBox;
        private System.Windows.Forms.CheckBox ExtendedListCheckbox, OrganismGroupsCheckbox, GroupOrganismsCheckbox;
        private System.Windows.Forms.Button AddButton, RemoveButton, ClearListButton, OkButton, CancelFormButton;

        #region Windows Form Designer generated code

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            OrganismCodeLabel = new System.Windows.Forms.Label { Text = TorroTec.TorroTec_Resources.Resources.Organism, Location = new System.Drawing.Point(12, 12), Size = new System.Drawing.Size(90, 20) };
            OrganismCodeTextBox = new System.Windows.Forms.TextBox { Location = new System.Drawing.Point(105, 10), Size = new System.Drawing.Size(120, 24), Name = "OrganismCodeTextBox" };
            SearchLabel = new System.Windows.Forms.Label { Text = TorroTec.TorroTec_Resources.Resources.Search, Location = new System.Drawing.Point(235, 12), Size = new System.Drawing.Size(70, 20) };
            SearchTextBox = new System.Windows.Forms.TextBox { Location = new System.Drawing.Point(305, 10), Size = new System.Drawing.Size(130, 24), Name = "SearchTextBox" };
            OrganismListBox = new System.Windows.Forms.ListBox { Location = new System.Drawing.Point(12, 40), Size = new System.Drawing.Size(423, 340), Name = "OrganismListBox", HorizontalScrollbar = true };
            ExtendedListCheckbox = new System.Windows.Forms.CheckBox { Text = TorroTec.TorroTec_Resources.Resources.ExtendedList, Location = new System.Drawing.Point(12, 388), Size = new System.Drawing.Size(200, 24), Name = "ExtendedListCheckbox" };
            OrganismGroupsCheckbox = new System.Windows.Forms.CheckBox { Text = "Organism groups", Location = new System.Drawing.Point(220, 388), Size = new System.Drawing.Size(200, 24), Name = "OrganismGroupsCheckbox" };
            AddButton = new System.Windows.Forms.Button { Text = ">", Location = new System.Drawing.Point(445, 150), Size = new System.Drawing.Size(40, 30), Name = "AddButton" };
            RemoveButton = new System.Windows.Forms.Button { Text = "<", Location = new System.Drawing.Point(445, 190), Size = new System.Drawing.Size(40, 30), Name = "RemoveButton" };
            SelectedOrganismsLabel = new System.Windows.Forms.Label { Text = TorroTec.TorroTec_Resources.Resources.Organisms, Location = new System.Drawing.Point(495, 12), Size = new System.Drawing.Size(200, 20) };
            AnalysisOrganismsListBox = new System.Windows.Forms.ListBox { Location = new System.Drawing.Point(495, 40), Size = new System.Drawing.Size(330, 340), Name = "AnalysisOrganismsListBox", SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended, HorizontalScrollbar = true };
            GroupOrganismsCheckbox = new System.Windows.Forms.CheckBox { Text = "Group organisms", Location = new System.Drawing.Point(495, 388), Size = new System.Drawing.Size(200, 24), Name = "GroupOrganismsCheckbox" };
            ClearListButton = new System.Windows.Forms.Button { Text = TorroTec.TorroTec_Resources.Resources.ClearList, Location = new System.Drawing.Point(705, 386), Size = new System.Drawing.Size(120, 28), Name = "ClearListButton" };
            OkButton = new System.Windows.Forms.Button { Text = TorroTec.TorroTec_Resources.Resources.OK, Location = new System.Drawing.Point(599, 424), Size = new System.Drawing.Size(110, 30), Name = "OkButton", DialogResult = System.Windows.Forms.DialogResult.OK };
            CancelFormButton = new System.Windows.Forms.Button { Text = TorroTec.TorroTec_Resources.Resources.Cancel, Location = new System.Drawing.Point(715, 424), Size = new System.Drawing.Size(110, 30), Name = "CancelFormButton", DialogResult = System.Windows.Forms.DialogResult.Cancel };

            OrganismCodeTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(OrganismCodeTextBox_KeyPress);
            SearchTextBox.TextChanged += new System.EventHandler(SearchTextBox_TextChanged);
            OrganismListBox.SelectedIndexChanged += new System.EventHandler(OrganismListBox_SelectedIndexChanged);
            OrganismListBox.DoubleClick += new System.EventHandler(AddButton_Click);
            AnalysisOrganismsListBox.DoubleClick += new System.EventHandler(RemoveButton_Click);
            ExtendedListCheckbox.CheckedChanged += new System.EventHandler(ExtendedListCheckbox_CheckedChanged);
            OrganismGroupsCheckbox.CheckedChanged += new System.EventHandler(OrganismGroupsCheckbox_CheckedChanged);
            AddButton.Click += new System.EventHandler(AddButton_Click);
            RemoveButton.Click += new System.EventHandler(RemoveButton_Click);
            ClearListButton.Click += new System.EventHandler(ClearListButton_Click);

            Controls.AddRange(new System.Windows.Forms.Control[] { OrganismCodeLabel, OrganismCodeTextBox, SearchLabel, SearchTextBox, OrganismListBox,
                ExtendedListCheckbox, OrganismGroupsCheckbox, AddButton, RemoveButton, SelectedOrganismsLabel, AnalysisOrganismsListBox,
                GroupOrganismsCheckbox, ClearListButton, OkButton, CancelFormButton });
            CancelButton = CancelFormButton;
            ClientSize = new System.Drawing.Size(837, 466);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "SelectOrganismsForm";
            Text = TorroTec.TorroTec_Resources.Resources.Organisms;
            Load += new System.EventHandler(SelectOrganismsForm_Load);
        }

        #endregion
    }
}
