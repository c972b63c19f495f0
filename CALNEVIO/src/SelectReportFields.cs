/*
 * Edits the temporary clinical report format kept in Globals. On load it binds a master list of
 * lab data fields and three destination lists (top left, top right, results) to DataTables built
 * from one-based index arrays. Each add or remove button finds its target list through its Tag,
 * which LoadData sets, so those clicks depend on the form having loaded. Selection handlers keep
 * at most one destination list selected, which is how move up and move down find the list to act
 * on. OK writes lists, options and font back to the format; Cancel closes without writing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Media;
using System.Windows.Forms;
using TorroTec;
using static TorroTec.DynamicTranslator;
using static TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO;

public partial class SelectReportFields : FormTemplate
{
    /// <summary>
    /// Column names shared by every table and by each ListBox's DisplayMember and ValueMember;
    /// FieldIndex becomes the primary key, so a destination list cannot hold the same field twice.
    /// </summary>
    private const string FieldDescription = "FieldDescription";
    private const string FieldIndex = "FieldIndex";

    /// <summary>
    /// Font for the destination lists, read from the format on load and replaced by the font
    /// dialog; it reaches Globals only when OK is clicked.
    /// </summary>
    private FontInfo _currentFontInfo;

    public SelectReportFields()
    {
        InitializeComponent();
    }

    /// <summary>
    /// Replaces the designer's fixed captions with translated resource strings.
    /// </summary>
    protected override void ApplyTranslations()
    {
        Text = DataFields;
        SelectDataFieldsGroupBox.Text = SelectDataFields;
        AntibioticResultsGroupBox.Text = AntibioticResults;
        ClinicalReportsOptionsGroupBox.Text = ClinicalReports;
        TopLeftFieldsGroupBox.Text = TopLeft;
        TopRightFieldsGroupBox.Text = TopRight;
        ResultsFieldsGroupBox.Text = Results;
        MoveUpButton.Text = MoveUp1;
        MoveDownButton.Text = MoveDown1;
        FontButton.Text = TorroTec.TorroTec_Resources.Resources.Font;
        MeasurementsAndInterpretationsRadioButton.Text = MeasurementsAndInterpretations;
        InterpretationsRadioButton.Text = Interpretations;
        ClinicalReportsConditionalAntibioticReportingCheckbox.Text = ConditionalAntibioticReporting;
        ClinicalReportsPrintClinicalMessageCheckbox.Text = PrintClinicalMessage;
        Cancel_Button.Text = Cancel1;
        OkButton.Text = OK1;
    }

    private void LoadData(object s, EventArgs e)
    {
        var dataFieldsThisList = DataFieldsListBox;
        dataFieldsThisList.DisplayMember = FieldDescription;
        dataFieldsThisList.ValueMember = FieldIndex;
        // A null array with an explicit upper bound lists fields 1 through
        // s_numLabDataFieldsWithoutAbx in order, each row's value being its lab data field index.
        dataFieldsThisList.DataSource = GenerateTableFromArray(null, Globals.s_numLabDataFieldsWithoutAbx);
        // Clearing the selection leaves SelectedValue null, so AddToListBox beeps until the user
        // picks a field.
        dataFieldsThisList.ClearSelected();

        var topLeftThisList = TopLeftFieldsListBox;
        topLeftThisList.DisplayMember = FieldDescription;
        topLeftThisList.ValueMember = FieldIndex;
        topLeftThisList.DataSource =
            GenerateTableFromArray(Globals.s_clinicalReportFormatTemporary.DataFieldsClinical1);
        topLeftThisList.ClearSelected();

        var topRightThisList = TopRightFieldsListBox;
        topRightThisList.DisplayMember = FieldDescription;
        topRightThisList.ValueMember = FieldIndex;
        topRightThisList.DataSource =
            GenerateTableFromArray(Globals.s_clinicalReportFormatTemporary.DataFieldsClinical2);
        topRightThisList.ClearSelected();

        var resultsThisList = ResultsFieldsListBox;
        resultsThisList.DisplayMember = FieldDescription;
        resultsThisList.ValueMember = FieldIndex;
        resultsThisList.DataSource = GenerateTableFromArray(Globals.s_clinicalReportFormatTemporary.DataFieldsResults);
        resultsThisList.ClearSelected();

        if (Globals.s_clinicalReportFormatTemporary.MeasurementsAndInterpretations)
            MeasurementsAndInterpretationsRadioButton.Checked = true;
        else
            InterpretationsRadioButton.Checked = true;

        ClinicalReportsConditionalAntibioticReportingCheckbox.Checked =
            Globals.s_clinicalReportFormatTemporary.ConditionalAntibioticReporting;
        ClinicalReportsPrintClinicalMessageCheckbox.Checked =
            Globals.s_clinicalReportFormatTemporary.PrintClinicalMessage;

        // Each arrow button points at the list it edits; AddToListBox and RemoveFromListBox cast
        // this Tag to a ListBox.
        TopLeftAddArrow.Tag = TopLeftFieldsListBox;
        TopLeftRemoveArrow.Tag = TopLeftFieldsListBox;
        TopRightAddArrow.Tag = TopRightFieldsListBox;
        TopRightRemoveArrow.Tag = TopRightFieldsListBox;
        ResultsAddArrow.Tag = ResultsFieldsListBox;
        ResultsRemoveArrow.Tag = ResultsFieldsListBox;

        _currentFontInfo = Globals.s_clinicalReportFormatTemporary.DataFieldsFont;
        FontButton.Font = _currentFontInfo.Font;
        TopLeftFieldsListBox.Font = _currentFontInfo.Font;
        TopRightFieldsListBox.Font = _currentFontInfo.Font;
        ResultsFieldsListBox.Font = _currentFontInfo.Font;
    }

    private void OkButton_Click(object sender, EventArgs e)
    {
        // Bound by ref so the assignments land on the Globals field itself, even if the format
        // type is a value type.
        ref var f = ref Globals.s_clinicalReportFormatTemporary;
        f.MeasurementsAndInterpretations = MeasurementsAndInterpretationsRadioButton.Checked;
        f.ConditionalAntibioticReporting = ClinicalReportsConditionalAntibioticReportingCheckbox.Checked;
        f.PrintClinicalMessage = ClinicalReportsPrintClinicalMessageCheckbox.Checked;
        f.DataFieldsFont = _currentFontInfo;
        f.DataFieldsClinical1 = GenerateOneBasedArrayFromDataTable((DataTable)TopLeftFieldsListBox.DataSource);
        f.DataFieldsClinical2 = GenerateOneBasedArrayFromDataTable((DataTable)TopRightFieldsListBox.DataSource);
        f.DataFieldsResults = GenerateOneBasedArrayFromDataTable((DataTable)ResultsFieldsListBox.DataSource);
        Close();
    }

    /// <summary>
    /// Edits live only in the bound DataTables, so closing here leaves the stored format as it was.
    /// </summary>
    private void Cancel_Button_Click(object sender, EventArgs e)
    {
        Close();
    }

    /// <summary>
    /// Copies the master list's selected field into the clicked button's list. If that key is
    /// already there, the existing row is selected and a beep plays; with nothing selected in the
    /// master list it only beeps. For example, field 7 added to a list of three rows becomes row 3
    /// and is selected.
    /// </summary>
    private void AddToListBox(object s, EventArgs e)
    {
        foreach (var listBox in new[] { TopLeftFieldsListBox, TopRightFieldsListBox, ResultsFieldsListBox })
            listBox.ClearSelected();

        if (DataFieldsListBox.SelectedValue != null)
        {
            var sourceKey = (int)DataFieldsListBox.SelectedValue;
            var thisListBox = (ListBox)((Button)s).Tag;
            var dt = (DataTable)thisListBox.DataSource;
            if (!dt.Rows.Contains(sourceKey))
            {
                var row = dt.NewRow();
                row[FieldDescription] = DataField(Globals.s_labDataFields[sourceKey].Description);
                row[FieldIndex] = sourceKey;
                dt.Rows.Add(row);
                thisListBox.SelectedIndex = dt.Rows.Count - 1;
            }
            else
            {
                thisListBox.SelectedIndex = dt.Rows.IndexOf(dt.Rows.Find(sourceKey));
                SystemSounds.Beep.Play();
            }
        }
        else { SystemSounds.Beep.Play(); }
    }

    /// <summary>
    /// Removes the selected row by its key; beeps when the button's list has no selection.
    /// </summary>
    private void RemoveFromListBox(object s, EventArgs e)
    {
        var thisListBox = (ListBox)((Button)s).Tag;
        if (thisListBox != null && thisListBox.SelectedIndex != -1)
        {
            var key = (int)thisListBox.SelectedValue;
            var dt = (DataTable)thisListBox.DataSource;
            dt.Rows.Remove(dt.Rows.Find(key));
        }
        else { SystemSounds.Beep.Play(); }
    }

    /// <summary>
    /// Acts on whichever destination list currently holds a selection, as found by
    /// FindSelectedListBox.
    /// </summary>
    private void MoveUpButton_Click(object sender, EventArgs e)
    {
        var thisListBox = FindSelectedListBox();
        if (thisListBox != null && thisListBox.SelectedIndex != -1)
        {
            var itemValue = (int)thisListBox.SelectedValue;
            MoveListItem(thisListBox, itemValue, true);
        }
        else { SystemSounds.Beep.Play(); }
    }

    private void MoveDownButton_Click(object s, EventArgs e)
    {
        var thisListBox = FindSelectedListBox();
        if (thisListBox != null && thisListBox.SelectedIndex != -1)
        {
            var itemValue = (int)thisListBox.SelectedValue;
            MoveListItem(thisListBox, itemValue, false);
        }
        else { SystemSounds.Beep.Play(); }
    }

    /// <summary>
    /// Entering the master list drops every destination selection, so move up and move down beep
    /// rather than act on a list the user has left.
    /// </summary>
    private void MainDataFields_Entered(object s, EventArgs e)
    {
        foreach (var listBox in new[] { TopLeftFieldsListBox, TopRightFieldsListBox, ResultsFieldsListBox })
            listBox.ClearSelected();
    }

    /// <summary>
    /// Runs on SelectedIndexChanged: when one destination list gains a selection the other two are
    /// cleared, keeping at most one selected. Returning on -1 stops the clears, which raise this
    /// event again, from cascading.
    /// </summary>
    private void ListBoxEntered(object s, EventArgs e)
    {
        var thisListBox = (ListBox)s;
        if (thisListBox.SelectedIndex == -1) return;
        foreach (var listBox in new[] { TopLeftFieldsListBox, TopRightFieldsListBox, ResultsFieldsListBox }
                     .Except(new[] { thisListBox }).ToArray()) listBox.ClearSelected();
    }

    /// <summary>
    /// The chosen font is applied to the button and all three destination lists at once; cancelling
    /// the dialog keeps the current font.
    /// </summary>
    private void FontButton_Click(object sender, EventArgs e)
    {
        using var font = new FontDialog();
        font.ShowEffects = true;
        font.Font = _currentFontInfo.Font;
        if (font.ShowDialog() == DialogResult.OK)
        {
            FontButton.Font = font.Font;
            TopLeftFieldsListBox.Font = font.Font;
            TopRightFieldsListBox.Font = font.Font;
            ResultsFieldsListBox.Font = font.Font;
            _currentFontInfo = FontInfo.FontInfoFromFont(font.Font);
        }
    }

    /// <summary>
    /// Index 0 of the array is skipped, as in GenerateOneBasedArrayFromDataTable. With the default
    /// upperBound the loop runs to the array's last index: {0, 5, 2} gives rows for field 5, then
    /// field 2. Descriptions come from s_labDataFields through DataField.
    /// </summary>
    private DataTable GenerateTableFromArray(int[] oneBasedArray,
        int upperBound = -1)
    {
        var dt = new DataTable();
        dt.Columns.Add(FieldDescription, typeof(string));
        dt.Columns.Add(FieldIndex, typeof(int));
        // The key makes Rows.Find and Rows.Contains work by field index, which add, remove and
        // move depend on.
        dt.PrimaryKey = new[] { dt.Columns[FieldIndex] };
        int limit;
        if (upperBound == -1)
            limit = oneBasedArray.Count() - 1;
        else
            limit = upperBound;
        for (int i = 1, loopTo = limit; i <= loopTo; i++)
        {
            var row = dt.NewRow();
            if (oneBasedArray == null)
            {
                row[0] = DataField(Globals.s_labDataFields[i].Description);
                row[1] = i;
            }
            else
            {
                row[0] = DataField(Globals.s_labDataFields[oneBasedArray[i]].Description);
                row[1] = oneBasedArray[i];
            }

            dt.Rows.Add(row);
        }

        return dt;
    }

    /// <summary>
    /// Reverses GenerateTableFromArray: the array has one more slot than rows and slot 0 stays 0,
    /// so rows 5, 2 give {0, 5, 2}.
    /// </summary>
    private int[] GenerateOneBasedArrayFromDataTable(DataTable dt)
    {
        var result = new int[dt.Rows.Count + 1];
        for (int i = 1, loopTo = dt.Rows.Count; i <= loopTo; i++)
            result[i] = (int)dt.Rows[i - 1][FieldIndex];
        return result;
    }

    /// <summary>
    /// A row cannot be moved in place, so its values are copied into a new row, the old row is
    /// removed and the copy is inserted at the neighbouring index. Removing first avoids a
    /// duplicate primary key. For rows 5, 2, 9, moving 2 up gives 2, 5, 9; moving past either end
    /// only beeps.
    /// </summary>
    private void MoveListItem(ListBox thisListBox, int itemValue, bool moveUp)
    {
        var dt = (DataTable)thisListBox.DataSource;
        var row = dt.Rows.Find(itemValue);
        var index = dt.Rows.IndexOf(row);
        if (moveUp) index -= 1;
        else index += 1;
        if (index >= 0 && index < dt.Rows.Count)
        {
            var swapRow = dt.NewRow();
            swapRow[FieldDescription] = row[FieldDescription];
            swapRow[FieldIndex] = row[FieldIndex];
            dt.Rows.Remove(row);
            dt.Rows.InsertAt(swapRow, index);
            // Reselects by value because removing and reinserting the row changes the list's
            // selection.
            thisListBox.SelectedValue = itemValue;
        }
        else
        {
            SystemSounds.Beep.Play();
        }
    }

    /// <summary>
    /// Returns the first destination list with a selection, or null if none; since ListBoxEntered
    /// keeps at most one selected, this is the list the user is working in.
    /// </summary>
    private ListBox FindSelectedListBox()
    {
        ListBox result = null;
        foreach (var thisListBox in new[] { TopLeftFieldsListBox, TopRightFieldsListBox, ResultsFieldsListBox })
            if (thisListBox.SelectedIndex != -1)
            {
                result = thisListBox;
                break;
            }

        return result;
    }
}
