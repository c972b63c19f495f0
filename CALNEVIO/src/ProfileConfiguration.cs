/*
 * Lets the user view and change the resistance profiles kept in the shared Globals arrays: names,
 * primary and total drug counts, and a two-dimensional table of indexes into the lab drug list.
 * Profiles sit in 1-based array slots, while grid rows are 0-based, so the click handlers add one
 * to the selected row index to reach a slot. That mapping holds while filled names run
 * contiguously from slot 1, which Add (first free slot) and DeleteProfile (shift down) keep. After
 * every add, edit, delete or automatic configuration, GenerateProfilesTable rebuilds the grid from
 * the arrays, so the arrays are the only source of truth.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;
using Microsoft.VisualBasic;
using System.Data;
using System.Linq;
using System.Text;

namespace CALNEVIO;

internal partial class ProfileConfiguration : FormTemplate
{
    /// <summary>
    /// Stays false until the grid has a bound table, so ProfileGridResized does not touch
    /// Columns[0] and Columns[1] before those columns exist.
    /// </summary>
    private bool Initialized
    {
        get;
        set;
    }

    /// <summary>
    /// Holds the 0-based grid row from SelectionChanged, but the click handlers raise it in place
    /// to a 1-based array slot before using it.
    /// </summary>
    private int SelectedProfileIndex;

    [System.Diagnostics.DebuggerNonUserCode()]
    public ProfileConfiguration()
    {
        InitializeComponent();
    }

    /// <summary>
    /// Replaces the fixed English texts set by the designer with localized resource strings.
    /// </summary>
    protected override void ApplyTranslations()
    {
        Text = Resources.AntibioticProfilesOptional;
        InstructionsLabel.Text = Resources.TheAnalysisResistanceProfilesUsesTheBelowAntibioticsToClassify;
        DeleteButton.Text = Resources.Delete1;
        AddButton.Text = Resources.Add1;
        OkButton.Text = Resources.OK1;
        EditButton.Text = Resources.Edit1;
        ProfileAutoconfigurationButton.Text = Resources.AutomaticConfiguration;
    }

    private void ProfileConfiguration_LoadHandler(object eventSender, EventArgs eventArgs)
    {
        // The table is bound before Initialized is set, so the manual resize call below finds both
        // columns.
        ProfilesDataGrid.DataSource = GenerateProfilesTable();
        Initialized = true;
        ProfileGridResized(ProfilesDataGrid, new EventArgs());
        if (ProfilesDataGrid.Rows.Count > 0)
        {
            // Selecting the first row raises SelectionChanged, which records the index and sets
            // whether Delete is enabled.
            ProfilesDataGrid.Rows[0].Selected = true;
        }
    }

    private void ProfileGridResized(object s, EventArgs e)
    {
        if (Initialized)
        {
            var localdataGrid = (DoubleBufferedDataGridView)s;
            int gridWidth = localdataGrid.GetUsableGridWidth();
            // Gives one fifth of the usable width to organism groups and the rest to antibiotics.
            // For example, 853 gives 170 and 683, because the remainder of the integer division
            // goes to the second column.
            int organismGroupsWidth = gridWidth / 5;
            int antibioticsWidth = gridWidth - organismGroupsWidth;
            if (localdataGrid.Columns[0].Width != organismGroupsWidth) localdataGrid.Columns[0].Width = organismGroupsWidth;
            if (localdataGrid.Columns[1].Width != antibioticsWidth) localdataGrid.Columns[1].Width = antibioticsWidth;
        }
    }

    private void ProfilesDataGrid_DoubleClick(object sender, EventArgs e)
    {
        EditButton.PerformClick();
    }

    private void DataGridView1_SelectionChanged(object sender, EventArgs e)
    {
        if (ProfilesDataGrid.SelectedRows.Count > 0)
        {
            SelectedProfileIndex = ProfilesDataGrid.SelectedRows[0].Index;
            // The first twenty rows (slots 1 to 20) cannot be deleted. Row 20, which is slot 21,
            // is the first one that can be.
            DeleteButton.Enabled = SelectedProfileIndex > 19;
        }
    }

    private DataTable GenerateProfilesTable()
    {
        var argdt = new DataTable();
        var cols = argdt.Columns;
        cols.Add(Resources.OrganismGroups, typeof(string));
        cols.Add(Resources.Antibiotics, typeof(string));
        // Slot 0 is never read. Slots with an empty name are skipped, so they produce no row.
        var loopTo = Information.UBound(Globals.s_profileNames, 1);
        for (int IP = 1; IP <= loopTo; IP++)
        {
            if (!string.IsNullOrEmpty(Globals.s_profileNames[IP]))
            {
                DataRow rw = argdt.NewRow();
                var sB = new StringBuilder();
                rw[0] = DynamicTranslator.Organism(Globals.s_profileNames[IP]);
                // Primary drugs come first, each followed by two spaces. s_profileDrugs holds
                // indexes into s_labDrugs, not drug codes.
                for (int Z = 1, loopTo1 = Globals.s_numProfileDrugsPrimary[IP]; Z <= loopTo1; Z++)
                {
                    sB.Append(Globals.s_labDrugs[Globals.s_profileDrugs[IP, Z]].DrugCodeDisplay + "  ");
                }

                // Secondary drugs are placed in parentheses without a trailing separator. For
                // example, primary A and B with total 3 and C as the third drug gives "A  B  (C)".
                if (Globals.s_numProfileDrugsTotal[IP] > Globals.s_numProfileDrugsPrimary[IP])
                {
                    sB.Append("(");
                    for (int Z = Globals.s_numProfileDrugsPrimary[IP] + 1, loopTo2 = Globals.s_numProfileDrugsTotal[IP]; Z <= loopTo2; Z++)
                    {
                        sB.Append(Globals.s_labDrugs[Globals.s_profileDrugs[IP, Z]].DrugCodeDisplay);
                        if (Z != Globals.s_numProfileDrugsTotal[IP])
                            sB.Append("  ");
                    }

                    sB.Append(")");
                }

                rw[1] = sB.ToString();
                argdt.Rows.Add(rw);
            }
        }

        return argdt;
    }

    private void DeleteProfile(int profileIndex)
    {
        // Shifts every slot after profileIndex down by one, copying the name, both counts and the
        // whole drug row. With 5 slots and index 2, slot 3 moves to 2 and slot 4 moves to 3.
        for (int p = profileIndex, loopTo = Enumerable.Count(Globals.s_profileNames) - 2; p <= loopTo; p++)
        {
            int o = p + 1;
            Globals.s_profileNames[p] = Globals.s_profileNames[o];
            Globals.s_numProfileDrugsPrimary[p] = Globals.s_numProfileDrugsPrimary[o];
            Globals.s_numProfileDrugsTotal[p] = Globals.s_numProfileDrugsTotal[o];
            for (int Z = 0, loopTo1 = Globals.s_profileDrugs.GetUpperBound(1); Z <= loopTo1; Z++)
            {
                Globals.s_profileDrugs[p, Z] = Globals.s_profileDrugs[o, Z];
            }
        }

        // Only the name and counts of the vacated last slot are cleared. Its drug row is left as
        // is, but it is not read, because the empty name is skipped and the counts are zero.
        int last = Enumerable.Count(Globals.s_profileNames) - 1;
        Globals.s_profileNames[last] = string.Empty;
        Globals.s_numProfileDrugsPrimary[last] = 0;
        Globals.s_numProfileDrugsTotal[last] = 0;
    }

    private void cmdEdit_Click(object sender, EventArgs e)
    {
        SelectedProfileIndex += 1;
        if (SelectedProfileIndex > 0)
        {
            Globals.s_currentProfileNumber = SelectedProfileIndex;
            // The child form gets a copy of the drug table and a secondary count of total minus
            // primary, so the globals stay unchanged if the user cancels.
            using (var form = new EditAntibioticProfile(Globals.s_profileNames[Globals.s_currentProfileNumber], Enumerable.ToArray(Globals.s_labDrugs), Globals.s_currentProfileNumber, (int[,])Globals.s_profileDrugs.Clone(), Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber], Globals.s_numProfileDrugsTotal[Globals.s_currentProfileNumber] - Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber]))
            {
                if (FormHelper.ShowModalChild(this, form, false, FormStartPosition.CenterParent) == DialogResult.OK)
                {
                    // The edited drug table and the counts for this slot are written back by
                    // reference only on OK.
                    form.RetrieveFormOptions(ref Globals.s_profileDrugs, ref Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber], ref Globals.s_numProfileDrugsTotal[Globals.s_currentProfileNumber]);
                }
            }
        }

        ProfilesDataGrid.DataSource = GenerateProfilesTable(); // table will be redisplayed in either case to match array
    }

    private void cmdAdd_Click(object sender, EventArgs e)
    {
        // The search starts at slot 1. A result of -1 means every slot already has a name.
        int n = Array.IndexOf(Globals.s_profileNames, string.Empty, 1);
        if (n == -1)
        {
            Interaction.MsgBox(Resources.YouHaveExceededTheMaximumNumberOfProfiles, Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
        }
        else
        {
            string v = Interaction.InputBox(Resources.WhatIsTheNameOfTheNewProfile);
            if (string.IsNullOrWhiteSpace(v))
            {
                MessageBox.Show(Resources.YouMustEnterANewNameForTheProfile);
            }
            else
            {
                bool found = false;
                for (int p = 1, loopTo = Information.UBound(Globals.s_profileNames, 1); p <= loopTo; p++)
                {
                    // A name counts as a duplicate when either the lowercase forms match or a
                    // text-mode comparison finds them equal.
                    if ((modDatabaseTools.SmartLowerCase(Globals.s_profileNames[p]) ?? "") == (modDatabaseTools.SmartLowerCase(v) ?? "") || Microsoft.VisualBasic.Strings.StrComp(Globals.s_profileNames[p], v, Microsoft.VisualBasic.CompareMethod.Text) == 0)
                    {
                        Interaction.MsgBox(Resources.ThisProfileHasAlreadyBeenDefined, Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                        found = true;
                        break;
                    }
                }

                if (!found)
                {
                    // The new profile starts with no drugs, so it shows in the grid with an empty
                    // antibiotics cell.
                    Globals.s_profileNames[n] = v;
                    Globals.s_numProfileDrugsPrimary[n] = 0;
                    Globals.s_numProfileDrugsTotal[n] = 0;
                    SelectedProfileIndex = ProfilesDataGrid.Rows.Count + 1;
                }
            }
        }

        // These steps run whether or not a profile was added, so the grid is rebuilt even after a
        // rejected name.
        ProfilesDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
        SelectedProfileIndex += 1;
        ProfilesDataGrid.DataSource = GenerateProfilesTable();
    }

    private void cmdDelete_Click(object sender, EventArgs e)
    {
        ProfilesDataGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
        SelectedProfileIndex += 1;
        if (MessageBox.Show(Resources.DoYouWantToDeleteThisProfile, "", MessageBoxButtons.OKCancel) == DialogResult.OK)
        {
            // The slot passed in is the selected row plus one. After the deletion, the index is
            // stepped back by one before it is stored as the current profile.
            DeleteProfile(SelectedProfileIndex);
            SelectedProfileIndex -= 1;
            Globals.s_currentProfileNumber = SelectedProfileIndex;
        }

        ProfilesDataGrid.DataSource = GenerateProfilesTable();
    }

    private void cmdOK_Click(object eventSender, EventArgs eventArgs)
    {
        Close();
    }

    private void ProfileAutoconfigurationButton_Click(object sender, EventArgs e)
    {
        using (var form = new ProfileConfigurationForm(ProfileConfigurationForm.Mode.SingleLab, null, false))
        {
            // if OK then re-initialize the form
            if (FormHelper.ShowModalChild(this, form, false, FormStartPosition.CenterParent) == DialogResult.OK)
            {
                // Clearing the flag keeps resize events from touching columns while the load
                // handler rebinds the grid. The handler then resizes the columns and selects the
                // first row again.
                Initialized = false;
                ProfileConfiguration_LoadHandler(sender, e);
            }
        }
    }
}
