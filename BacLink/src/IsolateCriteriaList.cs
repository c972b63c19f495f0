/*
 * Lets the user pick a data field from a list and define, clear or clear all isolate selection
 * criteria. The criteria live in the shared 1-based Globals.Criteria array, whose slot 0 is
 * unused. On load, the export definitions in Globals.BacLinkFields are copied into a local field
 * array, and ReloadCriteria draws one list row per field, matching criteria to fields by dbName.
 * Editing hands the field arrays to a modal DefineIsolateCriteria dialog; afterwards
 * RemoveCriterion runs on OK and ReloadCriteria redraws the list with the same row selected. The
 * OK button writes the all-or-any radio choice to the export configuration, and Load reads it back
 * on the next opening.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace BacLink;

/// <summary>
/// Dialog over the global criteria array; it keeps no criteria of its own, so every change made
/// here is visible to the rest of the program at once.
/// </summary>
[DesignerGenerated]
internal class IsolateCriteriaList : FormTemplate
{
    /// <summary>
    /// Owns the tooltip so that Dispose can release it together with the form.
    /// </summary>
    private System.ComponentModel.IContainer components;

    public System.Windows.Forms.ToolTip ToolTip1;

    /// <summary>
    /// Load replaces its text with the three specimen codes and the lab department, and
    /// EditCriterion unchecks it when a specimen-type criterion names one of those codes.
    /// </summary>
    public System.Windows.Forms.CheckBox chkExcludeQC;

    /// <summary>
    /// Double-clicking a row opens the editor exactly as the Define criteria button does.
    /// </summary>
    public System.Windows.Forms.ListBox SelectionCriteriaListBox;

    public System.Windows.Forms.GroupBox Frame1;

    public System.Windows.Forms.Button ClearAllButton;

    public System.Windows.Forms.Button CloseButton;

    public System.Windows.Forms.Button EditButton;

    public System.Windows.Forms.Button ClearItemButton;

    public System.Windows.Forms.Label Label1;

    /// <summary>
    /// Checked by Load when FilterOrCriteria is false; its partner decides what CloseButton_Click
    /// stores.
    /// </summary>
    internal System.Windows.Forms.RadioButton optIsolatesAll;

    internal System.Windows.Forms.RadioButton optIsolatesOne;

    /// <summary>
    /// Passed to MainModule.SystemErrorHandler so that reported errors name this form.
    /// </summary>
    private const string ModuleName = "IsolateCriteriaList";

    /// <summary>
    /// 1-based field number; list box row r maps to field r + 1.
    /// </summary>
    private int _currentFieldNumber;

    /// <summary>
    /// Indexed by field number and filled in Load from Globals.BacLinkFields; each criterion's
    /// VariableFieldNumber indexes into it, so it must be loaded before ReloadCriteria or
    /// RemoveCriterion runs.
    /// </summary>
    private DataField[] _isolateCriteriaDataFields;

    /// <summary>
    /// Builds the controls only; the fields and criteria rows are filled later by the Load handler.
    /// </summary>
    [DebuggerNonUserCode]
    public IsolateCriteriaList()
    {
        InitializeComponent();
    }

    /// <summary>
    /// Disposes the component container (and with it the tooltip) only on an explicit dispose, then
    /// lets the base form release the rest.
    /// </summary>
    [DebuggerNonUserCode]
    protected override void Dispose(bool Disposing)
    {
        if (Disposing && components != null)
        {
            components.Dispose();
        }

        base.Dispose(Disposing);
    }

    /// <summary>
    /// Creates and places the controls and wires the click, double-click and Load handlers;
    /// AcceptButton is set to EditButton, so pressing Enter opens the criteria editor for the
    /// selected row.
    /// </summary>
    [DebuggerStepThrough]
    private void InitializeComponent()
    {
        components = new System.ComponentModel.Container();
        ToolTip1 = new System.Windows.Forms.ToolTip(components);
        Frame1 = new System.Windows.Forms.GroupBox();
        optIsolatesOne = new System.Windows.Forms.RadioButton();
        optIsolatesAll = new System.Windows.Forms.RadioButton();
        chkExcludeQC = new System.Windows.Forms.CheckBox();
        SelectionCriteriaListBox = new System.Windows.Forms.ListBox();
        SelectionCriteriaListBox.DoubleClick += new System.EventHandler(SelectionCriteriaListBox_DoubleClick);
        ClearAllButton = new System.Windows.Forms.Button();
        ClearAllButton.Click += new System.EventHandler(ClearAllButton_Click);
        CloseButton = new System.Windows.Forms.Button();
        CloseButton.Click += new System.EventHandler(CloseButton_Click);
        EditButton = new System.Windows.Forms.Button();
        EditButton.Click += new System.EventHandler(EditButton_Click);
        ClearItemButton = new System.Windows.Forms.Button();
        ClearItemButton.Click += new System.EventHandler(ClearItemButton_Click);
        Label1 = new System.Windows.Forms.Label();
        Frame1.SuspendLayout();
        SuspendLayout();
        Frame1.BackColor = System.Drawing.SystemColors.Control;
        Frame1.Controls.Add(optIsolatesOne);
        Frame1.Controls.Add(optIsolatesAll);
        Frame1.Controls.Add(chkExcludeQC);
        Frame1.Controls.Add(SelectionCriteriaListBox);
        Frame1.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        Frame1.ForeColor = System.Drawing.SystemColors.ControlText;
        Frame1.Location = new System.Drawing.Point(10, 43);
        Frame1.Name = "Frame1";
        Frame1.Padding = new System.Windows.Forms.Padding(0);
        Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No;
        Frame1.Size = new System.Drawing.Size(770, 417);
        Frame1.TabIndex = 0;
        Frame1.TabStop = false;
        optIsolatesOne.AutoSize = true;
        optIsolatesOne.Location = new System.Drawing.Point(10, 392);
        optIsolatesOne.Name = "optIsolatesOne";
        optIsolatesOne.Size = new System.Drawing.Size(331, 18);
        optIsolatesOne.TabIndex = 9;
        optIsolatesOne.TabStop = true;
        optIsolatesOne.Text = "Include isolates that satisfy at least one of the selection criteria.";
        optIsolatesOne.UseVisualStyleBackColor = true;
        optIsolatesAll.AutoSize = true;
        optIsolatesAll.Location = new System.Drawing.Point(10, 367);
        optIsolatesAll.Name = "optIsolatesAll";
        optIsolatesAll.Size = new System.Drawing.Size(285, 18);
        optIsolatesAll.TabIndex = 8;
        optIsolatesAll.TabStop = true;
        optIsolatesAll.Text = "Include isolates that satisfy all of the selection criteria.";
        optIsolatesAll.UseVisualStyleBackColor = true;
        chkExcludeQC.BackColor = System.Drawing.SystemColors.Control;
        chkExcludeQC.Cursor = System.Windows.Forms.Cursors.Default;
        chkExcludeQC.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        chkExcludeQC.ForeColor = System.Drawing.SystemColors.ControlText;
        chkExcludeQC.Location = new System.Drawing.Point(10, 330);
        chkExcludeQC.Name = "chkExcludeQC";
        chkExcludeQC.RightToLeft = System.Windows.Forms.RightToLeft.No;
        chkExcludeQC.Size = new System.Drawing.Size(632, 37);
        chkExcludeQC.TabIndex = 6;
        chkExcludeQC.Text = "Exclude specimen type";
        chkExcludeQC.UseVisualStyleBackColor = true;
        SelectionCriteriaListBox.BackColor = System.Drawing.SystemColors.Window;
        SelectionCriteriaListBox.Cursor = System.Windows.Forms.Cursors.Default;
        SelectionCriteriaListBox.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        SelectionCriteriaListBox.ForeColor = System.Drawing.SystemColors.WindowText;
        SelectionCriteriaListBox.ItemHeight = 14;
        SelectionCriteriaListBox.Location = new System.Drawing.Point(13, 25);
        SelectionCriteriaListBox.Name = "SelectionCriteriaListBox";
        SelectionCriteriaListBox.RightToLeft = System.Windows.Forms.RightToLeft.No;
        SelectionCriteriaListBox.Size = new System.Drawing.Size(745, 298);
        SelectionCriteriaListBox.TabIndex = 1;
        ClearAllButton.BackColor = System.Drawing.SystemColors.Control;
        ClearAllButton.Cursor = System.Windows.Forms.Cursors.Default;
        ClearAllButton.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        ClearAllButton.ForeColor = System.Drawing.SystemColors.ControlText;
        ClearAllButton.Location = new System.Drawing.Point(433, 468);
        ClearAllButton.Name = "ClearAllButton";
        ClearAllButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        ClearAllButton.Size = new System.Drawing.Size(223, 32);
        ClearAllButton.TabIndex = 4;
        ClearAllButton.Text = "Clear &all criteria";
        ClearAllButton.UseVisualStyleBackColor = true;
        CloseButton.BackColor = System.Drawing.SystemColors.Control;
        CloseButton.Cursor = System.Windows.Forms.Cursors.Default;
        CloseButton.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        CloseButton.ForeColor = System.Drawing.SystemColors.ControlText;
        CloseButton.Location = new System.Drawing.Point(658, 468);
        CloseButton.Name = "CloseButton";
        CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        CloseButton.Size = new System.Drawing.Size(122, 32);
        CloseButton.TabIndex = 5;
        CloseButton.Text = "&OK";
        CloseButton.UseVisualStyleBackColor = true;
        EditButton.BackColor = System.Drawing.SystemColors.Control;
        EditButton.Cursor = System.Windows.Forms.Cursors.Default;
        EditButton.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        EditButton.ForeColor = System.Drawing.SystemColors.ControlText;
        EditButton.Location = new System.Drawing.Point(10, 468);
        EditButton.Name = "EditButton";
        EditButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        EditButton.Size = new System.Drawing.Size(200, 32);
        EditButton.TabIndex = 2;
        EditButton.Text = "&Define criteria";
        EditButton.UseVisualStyleBackColor = true;
        ClearItemButton.BackColor = System.Drawing.SystemColors.Control;
        ClearItemButton.Cursor = System.Windows.Forms.Cursors.Default;
        ClearItemButton.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        ClearItemButton.ForeColor = System.Drawing.SystemColors.ControlText;
        ClearItemButton.Location = new System.Drawing.Point(212, 468);
        ClearItemButton.Name = "ClearItemButton";
        ClearItemButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        ClearItemButton.Size = new System.Drawing.Size(219, 32);
        ClearItemButton.TabIndex = 3;
        ClearItemButton.Text = "Clear this criterion";
        ClearItemButton.UseVisualStyleBackColor = true;
        Label1.BackColor = System.Drawing.SystemColors.Control;
        Label1.Cursor = System.Windows.Forms.Cursors.Default;
        Label1.Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        Label1.ForeColor = System.Drawing.SystemColors.ControlText;
        Label1.Location = new System.Drawing.Point(20, 10);
        Label1.Name = "Label1";
        Label1.RightToLeft = System.Windows.Forms.RightToLeft.No;
        Label1.Size = new System.Drawing.Size(742, 42);
        Label1.TabIndex = 9;
        Label1.Text = "To define selection criteria, choose a data field and click on 'Define criteria'.";
        AcceptButton = EditButton;
        AutoScaleDimensions = new System.Drawing.SizeF(6f, 14f);
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        BackColor = System.Drawing.SystemColors.Control;
        ClientSize = new System.Drawing.Size(784, 510);
        Controls.Add(Frame1);
        Controls.Add(ClearAllButton);
        Controls.Add(CloseButton);
        Controls.Add(EditButton);
        Controls.Add(ClearItemButton);
        Controls.Add(Label1);
        Cursor = System.Windows.Forms.Cursors.Default;
        Font = new System.Drawing.Font("Arial", 8f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
        Location = new System.Drawing.Point(49, 73);
        MaximizeBox = false;
        MinimizeBox = false;
        Name = "IsolateCriteriaList";
        ShowInTaskbar = false;
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
        Text = "Isolates";
        Frame1.ResumeLayout(false);
        Frame1.PerformLayout();
        Load += new System.EventHandler(IsolateCriteriaList_Load);
        ResumeLayout(false);
    }

    /// <summary>
    /// Opens the criteria editor for the selected field, then refreshes the list and keeps that
    /// field selected.
    /// </summary>
    private void EditCriterion()
    {
        int num;
        // Placeholders only; PutDataFieldInfoInArrays replaces all four with arrays sized to the
        // field array.
        string[] theFieldNames = Array.Empty<string>();
        string[] theFieldTypes = Array.Empty<string>();
        int[] theFieldLengths = Array.Empty<int>();
        string[] theFieldDescriptions = Array.Empty<string>();
        // Stays false unless RetrieveFormOptions reports that the dialog was closed with OK.
        bool OKButtonPushed = false;
        try
        {
            // Nothing is selected, so there is no field to edit.
            if (SelectionCriteriaListBox.SelectedIndex < 0)
            {
                return;
            }

            _currentFieldNumber = SelectionCriteriaListBox.SelectedIndex + 1;
            // The dialog receives parallel name, type, length and description arrays in which
            // index n describes field n.
            PutDataFieldInfoInArrays(ref _isolateCriteriaDataFields, ref theFieldNames, ref theFieldTypes,
                ref theFieldLengths, ref theFieldDescriptions);
            // RetrieveFormOptions is called inside the using block, after the modal dialog returns
            // and before the dialog is disposed.
            using (DefineIsolateCriteria defineIsolateCriteria = new DefineIsolateCriteria())
            {
                DefineIsolateCriteria obj = defineIsolateCriteria;
                // Passed by reference because InitializeForm takes it by ref; true tells the
                // dialog it is working at isolate level.
                bool isolateLevel = true;
                obj.InitializeForm(ref theFieldNames, ref theFieldTypes, ref theFieldLengths, ref theFieldDescriptions,
                    ref _currentFieldNumber, ref isolateLevel);
                // Blocks until the dialog closes, so the code below only sees the finished edit.
                FormHelper.ShowModalChild(this, defineIsolateCriteria, false, FormStartPosition.CenterParent);
                obj.RetrieveFormOptions(ref OKButtonPushed);
            }

            // After editing the specimen-type field, only the first specimen-type criterion is
            // checked. If its values contain any of the three specimen codes looked up at
            // positions 99, 74 and 75, the exclude box is unchecked.
            if (_currentFieldNumber > 0 && _isolateCriteriaDataFields[_currentFieldNumber].dbName == CommonFields.Specimen.SpecimenType)
            {
                // Scans from 1 to UBound, since slot 0 of Globals.Criteria holds no criterion.
                num = Information.UBound(Globals.Criteria, 1);
                for (int index = 1; index <= num; ++index)
                {
                    // Criteria with field number 0 or below, or tied to a field whose dbName is
                    // not the specimen type, are skipped.
                    if (Globals.Criteria[index].VariableFieldNumber <= 0 || !(_isolateCriteriaDataFields[Globals.Criteria[index].VariableFieldNumber].dbName == CommonFields.Specimen.SpecimenType)) continue;
                    // Strings.InStr is 1-based and returns 0 when the code is not found.
                    if (Strings.InStr(Globals.Criteria[index].TextValues,
                            Globals.CalnevioSpecimens[Enumerable.First(Globals.SpecimenTypeNumberListPositions[99])].SpecimenCode) ==
                        0 && Strings.InStr(Globals.Criteria[index].TextValues,
                            Globals.CalnevioSpecimens[Enumerable.First(Globals.SpecimenTypeNumberListPositions[74])].SpecimenCode) ==
                        0 && Strings.InStr(Globals.Criteria[index].TextValues,
                            Globals.CalnevioSpecimens[Enumerable.First(Globals.SpecimenTypeNumberListPositions[75])].SpecimenCode) ==
                        0)
                    {
                        // The first specimen-type criterion that names none of the three codes
                        // leaves the checkbox as it was.
                        break;
                    }

                    chkExcludeQC.CheckState = CheckState.Unchecked;
                    break;
                }
            }

            // On OK this removes the first criterion found for the field before the list is
            // rebuilt.
            if (OKButtonPushed)
            {
                // Uses the same dbName match as ReloadCriteria, so the lowest-indexed criterion
                // for this field is the one taken out.
                RemoveCriterion(ref _currentFieldNumber);
            }

            // Passing the edited field number reselects its row; for field 3 the reload selects
            // row 2.
            ReloadCriteria(ref _currentFieldNumber);
            SelectionCriteriaListBox.Focus();
        }
        catch (Exception ex)
        {
            bool cancel = false;
            // Errors are reported with cancel false and the form stays open.
            MainModule.SystemErrorHandler(ex, "EditCriterion", ModuleName, false, ref cancel);
        }
    }

    /// <summary>
    /// The output arrays get UBound + 1 slots, so field n stays at index n; slot 0 keeps its
    /// default value.
    /// </summary>
    private void PutDataFieldInfoInArrays(ref DataField[] theDataFields, ref string[] theFieldNames,
        ref string[] theFieldTypes, ref int[] theFieldLengths, ref string[] theFieldDescriptions)
    {
        // UBound gives the highest index, so a field array with indexes 0 to 5 yields arrays of
        // length 6.
        theFieldNames = new string[Information.UBound(theDataFields, 1) + 1];
        theFieldTypes = new string[Information.UBound(theDataFields, 1) + 1];
        theFieldLengths = new int[Information.UBound(theDataFields, 1) + 1];
        theFieldDescriptions = new string[Information.UBound(theDataFields, 1) + 1];
        int num = Information.UBound(theDataFields, 1);
        // Starts at 1, matching the 1-based field numbering used by the list and the criteria.
        for (int index = 1; index <= num; ++index)
        {
            ref DataField dataField = ref theDataFields[index];
            theFieldNames[index] = dataField.dbName;
            theFieldTypes[index] = dataField.dbType;
            theFieldLengths[index] = dataField.dbLength;
            theFieldDescriptions[index] = dataField.Description;
        }
    }

    /// <summary>
    /// Rebuilds the list box with one row per field from index 1, showing the current criterion
    /// beside a field that has one. Field 0 is never listed.
    /// </summary>
    private void ReloadCriteria(ref int theCurrentFieldNumber)
    {
        // Set only when a matching criterion is found, so its value is never read for a field
        // without one.
        string text1 = string.Empty;
        string selectionCriteriaListBoxLine = string.Empty;
        try
        {
            SelectionCriteriaListBox.Items.Clear();
            // One row is added per field from 1 to UBound, which keeps row r tied to field r + 1.
            int num2 = Information.UBound(_isolateCriteriaDataFields, 1);
            for (int index1 = 1; index1 <= num2; ++index1)
            {
                // Criteria start at index 1, so 0 can safely mean that no criterion was found.
                int foundIndex = 0;
                string dbType = _isolateCriteriaDataFields[index1].dbType;
                // Only TEXT and DATE fields are matched against the criteria.
                switch (dbType)
                {
                    case "TEXT":
                    case "DATE":
                        int num3 = Information.UBound(Globals.Criteria, 1);
                        for (int index2 = 1; index2 <= num3; ++index2)
                        {
                            // Matching is by dbName, and the first criterion found wins. A
                            // criterion with field number -1 belongs to no field and is skipped.
                            if (Globals.Criteria[index2].VariableFieldNumber != -1 && _isolateCriteriaDataFields[index1].dbName == _isolateCriteriaDataFields[Globals.Criteria[index2].VariableFieldNumber].dbName)
                            {
                                // The first match wins; later criteria for the same field are not
                                // shown.
                                foundIndex = index2;
                                break;
                            }
                        }

                        // A matched TEXT field with DisplayText "x" reads as " --> " plus the
                        // translated description plus "  =  x".
                        if (foundIndex != 0)
                        {
                            Criteria criteria = Globals.Criteria[foundIndex];
                            dbType = _isolateCriteriaDataFields[index1].dbType;
                            switch (dbType)
                            {
                                case "TEXT":
                                    text1 = criteria.DisplayText;
                                    // Excluding criteria get the IncludeExclude[1] label appended.
                                    if (criteria.ExcludeIsolate)
                                    {
                                        text1 = text1 + "  (" + Globals.IncludeExclude[1] + ")";
                                    }

                                    break;
                                // Date criteria show their DisplayText with no include or exclude
                                // marker.
                                case "DATE":
                                    text1 = criteria.DisplayText;
                                    break;
                            }

                            selectionCriteriaListBoxLine = " --> " +
                                                           DynamicTranslator.DataField(_isolateCriteriaDataFields[index1]
                                                               .Description) + "  =  " + text1;
                        }
                        else
                        {
                            selectionCriteriaListBoxLine = DynamicTranslator.DataField(_isolateCriteriaDataFields[index1].Description);
                        }

                        break;
                    default:
                        // Fields of other types are listed by description alone and never show a
                        // criterion.
                        selectionCriteriaListBoxLine = DynamicTranslator.DataField(_isolateCriteriaDataFields[index1].Description);
                        break;
                }
                SelectionCriteriaListBox.Items.Add(selectionCriteriaListBoxLine);
            }

            // 0 means no field is current, so the first row is selected if any field exists.
            // Otherwise field n becomes row n - 1.
            if (theCurrentFieldNumber == 0)
            {
                // UBound above 0 means at least field 1 exists, so row 0 is there to select.
                if (Information.UBound(_isolateCriteriaDataFields, 1) > 0)
                {
                    SelectionCriteriaListBox.SelectedIndex = 0;
                }
            }
            else
            {
                SelectionCriteriaListBox.SelectedIndex = theCurrentFieldNumber - 1;
            }

            // UBound 0 means only the unused slot 0 remains, so there is nothing to clear.
            ClearItemButton.Enabled = Information.UBound(Globals.Criteria, 1) != 0;
            // Both clear buttons are enabled or disabled together.
            ClearAllButton.Enabled = ClearItemButton.Enabled;
        }
        catch (Exception ex)
        {
            bool cancel = false;
            MainModule.SystemErrorHandler(ex, "ReloadCriteria", ModuleName, false, ref cancel);
        }
    }

    /// <summary>
    /// Removes the first matching criterion by shifting later entries down one and shrinking the
    /// array by one. For example, with UBound 3, removing entry 2 copies entry 3 into 2 and leaves
    /// UBound 2. If nothing matches, the array stays unchanged.
    /// </summary>
    private void RemoveCriterion(ref int currentVariableNumber)
    {
        // Stays 0 when no criterion matches; criteria indexes start at 1, so 0 cannot be a real
        // match.
        int resizedArrayIndex2 = 0;
        int num1;
        int num2;
        int num3;
        // -1 selects the criterion that has no field attached, not a list row.
        if (currentVariableNumber == -1)
        {
            // Only the lowest-indexed criterion without a field is removed.
            num1 = Information.UBound(Globals.Criteria, 1);
            for (int resizedArrayIndex1 = 1; resizedArrayIndex1 <= num1; ++resizedArrayIndex1)
            {
                if (Globals.Criteria[resizedArrayIndex1].VariableFieldNumber == -1)
                {
                    resizedArrayIndex2 = resizedArrayIndex1;
                    break;
                }
            }

            if (resizedArrayIndex2 == 0)
            {
                return;
            }

            // The loop runs up to UBound - 1 so that index + 1 never passes the last entry.
            num2 = Information.UBound(Globals.Criteria, 1) - 1;
            for (int index = resizedArrayIndex2; index <= num2; ++index)
            {
                Globals.Criteria[index] = Globals.Criteria[index + 1];
            }

            num3 = Information.UBound(Globals.Criteria, 1) - 1;
            // Resizing to length UBound drops the now-duplicated last slot and lowers UBound by
            // one.
            Array.Resize(ref Globals.Criteria, num3 + 1);
        }
        else
        {
            // The field number indexes the local field array directly, so it must lie between 0
            // and that array's UBound.
            string dbType = _isolateCriteriaDataFields[currentVariableNumber].dbType;
            // Criteria are only kept for TEXT and DATE fields, so other types have nothing to
            // remove.
            if (!(dbType == "TEXT" || dbType == "DATE")) return;
            num1 = Information.UBound(Globals.Criteria, 1);
            for (int resizedArrayIndex1 = 1; resizedArrayIndex1 <= num1; ++resizedArrayIndex1)
            {
                // The match rule is the same one ReloadCriteria uses, so the entry removed is the
                // one whose text the row showed.
                if (Globals.Criteria[resizedArrayIndex1].VariableFieldNumber == -1 ||
                    !(_isolateCriteriaDataFields[currentVariableNumber].dbName ==
                      _isolateCriteriaDataFields[Globals.Criteria[resizedArrayIndex1].VariableFieldNumber].dbName)) continue;
                resizedArrayIndex2 = resizedArrayIndex1;
                break;
            }

            if (resizedArrayIndex2 == 0)
            {
                return;
            }

            num2 = Information.UBound(Globals.Criteria, 1) - 1;
            for (int index = resizedArrayIndex2; index <= num2; ++index)
            {
                Globals.Criteria[index] = Globals.Criteria[index + 1];
            }

            num3 = Information.UBound(Globals.Criteria, 1) - 1;
            Array.Resize(ref Globals.Criteria, num3 + 1);
        }
    }

    private void ClearAllButton_Click(object eventSender, EventArgs eventArgs)
    {
        try
        {
            // A YesNo box returns only Yes or No; only Yes clears anything.
            switch (Interaction.MsgBox(Resources.DoYouWantToClearAllOfTheSelectionCriteria,
                        MsgBoxStyle.Question | MsgBoxStyle.YesNo))
            {
                case MsgBoxResult.Cancel:
                    break;
                case MsgBoxResult.Yes:
                    // A length of 1 keeps only slot 0, which leaves no criteria.
                    Array.Resize(ref Globals.Criteria, 1);
                    // 0 reselects the first row after the reload.
                    int theCurrentFieldNumber = 0;
                    ReloadCriteria(ref theCurrentFieldNumber);
                    break;
                case MsgBoxResult.No:
                    break;
            }
        }
        catch
        {
            bool cancel = false;
            // Failures here are reported through Information.Err under the name cmdClearAll_Click.
            MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "cmdClearAll_Click",
                ModuleName, false, ref cancel);
        }
    }

    /// <summary>
    /// The choice is stored only when OK is clicked; closing the form another way keeps the
    /// previous setting.
    /// </summary>
    private void CloseButton_Click(object eventSender, EventArgs eventArgs)
    {
        // True means an isolate needs to meet only one criterion; false means it must meet all of
        // them.
        Globals.BaclinkConfig.ExportFile.FilterOrCriteria = optIsolatesOne.Checked;
        Close();
    }

    private void ClearItemButton_Click(object eventSender, EventArgs eventArgs)
    {
        try
        {
            // The && short-circuits, so no prompt appears while nothing is selected, and any
            // answer other than No goes on to remove the criterion.
            if (SelectionCriteriaListBox.SelectedIndex >= 0 && Interaction.MsgBox(
                    Resources.DoYouWantToClearAllOfTheSelectionCriteria,
                    MsgBoxStyle.Question | MsgBoxStyle.YesNo) != MsgBoxResult.No)
            {
                // The same field number is passed to the reload so that the cleared row stays
                // selected.
                int theCurrentFieldNumber = SelectionCriteriaListBox.SelectedIndex + 1;
                // Field number n is row n - 1 plus one, matching the numbering of the list built
                // by ReloadCriteria.
                RemoveCriterion(ref theCurrentFieldNumber);
                ReloadCriteria(ref theCurrentFieldNumber);
                SelectionCriteriaListBox.Focus();
            }
        }
        catch
        {
            bool cancel = false;
            MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "cmdClearItem_Click",
                ModuleName, false, ref cancel);
        }
    }

    /// <summary>
    /// Shares EditCriterion with the list's double-click, so both paths return with the list
    /// redrawn and the row focused.
    /// </summary>
    private void EditButton_Click(object eventSender, EventArgs eventArgs)
    {
        EditCriterion();
    }

    /// <summary>
    /// Copies the export definition of every field into the local array. The text of the exclude
    /// box is also built from the three specimen codes and the lab department.
    /// </summary>
    private void IsolateCriteriaList_Load(object eventSender, EventArgs eventArgs)
    {
        try
        {
            // Sized to the full field array, so index 0 is filled here even though the 1-based
            // loops never read it.
            _isolateCriteriaDataFields = new DataField[Globals.BacLinkFields.Length];
            // Copies every index from 0, so field n here is the same entry as
            // Globals.BacLinkFields[n].
            for (int index = 0; index < Globals.BacLinkFields.Length; ++index)
            {
                Type_ImportExportFields bacLinkField = Globals.BacLinkFields[index];
                // Only six export properties are copied, which is all the list, the editor arrays
                // and the criteria matching read.
                DataField dataField = new()
                {
                    CodeDictionary = bacLinkField.ExportField.CodeDictionary,
                    CodeList = bacLinkField.ExportField.CodeList,
                    Description = bacLinkField.ExportField.Description,
                    dbLength = bacLinkField.ExportField.dbLength,
                    dbName = bacLinkField.ExportField.dbName,
                    dbType = bacLinkField.ExportField.dbType
                };
                _isolateCriteriaDataFields[index] = dataField;
            }

            // The resulting text has the form "Exclude:  Specimen type = 'a' , 'b' , 'c' ;
            // Department = 'lab'", with the three specimen codes looked up as in EditCriterion.
            string searchPhrase = Resources.Exclude + ":  " + Resources.SpecimenType;
            // Enumerable.First throws on an empty position list; the catch below then reports the
            // error, and the form is left without its rows.
            searchPhrase = searchPhrase + " = '" +
                           Globals.CalnevioSpecimens[Enumerable.First(Globals.SpecimenTypeNumberListPositions[99])]
                               .SpecimenCode + "' , '";
            searchPhrase = searchPhrase + Globals.CalnevioSpecimens[Enumerable.First(Globals.SpecimenTypeNumberListPositions[74])]
                .SpecimenCode + "' , '";
            searchPhrase = searchPhrase + Globals.CalnevioSpecimens[Enumerable.First(Globals.SpecimenTypeNumberListPositions[75])]
                .SpecimenCode + "' ; ";
            searchPhrase = searchPhrase + Resources.Department + " = 'lab'";
            // Restores the all/any choice stored by the OK button.
            if (!Globals.BaclinkConfig.ExportFile.FilterOrCriteria)
            {
                optIsolatesAll.Checked = true;
            }
            else
            {
                optIsolatesOne.Checked = true;
            }

            // The exclude box is made visible and gets the built phrase before the list is drawn.
            CheckBox checkBox = chkExcludeQC;
            checkBox.Visible = true;
            checkBox.Text = searchPhrase;
            // 0 makes ReloadCriteria select the first row when any field exists.
            int theCurrentFieldNumber = 0;
            ReloadCriteria(ref theCurrentFieldNumber);
        }
        catch (Exception ex)
        {
            bool cancel = false;
            MainModule.SystemErrorHandler(ex, "IsolateCriteriaList_Load", ModuleName, false, ref cancel);
        }
    }

    private void SelectionCriteriaListBox_DoubleClick(object eventSender, EventArgs eventArgs)
    {
        EditCriterion();
    }

    /// <summary>
    /// Called through FormTemplate; if it runs after Load, it replaces the specimen-code text that
    /// Load put in the exclude box with the generic resource text.
    /// </summary>
    protected override void ApplyTranslations()
    {
        optIsolatesAll.Text = Resources.IncludeIsolatesThatSatisfyAllOfTheSelectionCriteria;
        optIsolatesOne.Text = Resources.IncludeIsolatesThatSatisfyAtLeastOneOfTheSelectionCriteria;
        chkExcludeQC.Text = Resources.ExcludeSpecimenType;
        ClearAllButton.Text = Resources.ClearAllCriteria1;
        CloseButton.Text = Resources.OK1;
        EditButton.Text = Resources.DefineCriteria1;
        ClearItemButton.Text = Resources.ClearThisCriterion;
        // The instruction label stays in English, because it is set from a literal and not from
        // Resources.
        Label1.Text = "To define selection criteria, choose a data field and click on 'Define criteria'.";
        Text = Resources.Isolates;
    }
}
