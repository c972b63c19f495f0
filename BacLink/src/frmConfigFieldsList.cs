/*
 * Edits the global field array in place through a list on the left and a detail panel on the
 * right. Load fills the date-format and type combos, then UpdateLocalFieldList fills the list and
 * selects the first row. Each selection change runs UpdateCodeDescriptors, which sets
 * m_CurrentFieldNumber and loads that field into the editors. The editing handlers and the code
 * list and dictionary buttons reach their array element through m_CurrentFieldNumber, so a row
 * must have been selected first. The move buttons work from the list's SelectedIndex instead,
 * swapping array elements and list rows together so that list row i stays paired with element i +
 * 1.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace BacLink;

/// <summary>
/// Editor for the fields of the new output file. Every handler writes straight into
/// Globals.BacLinkFields as the user edits. Closing the form is the only exit, so there is no step
/// that applies or cancels the changes.
/// </summary>
[DesignerGenerated()]
internal class frmConfigFieldsList : TorroTec.FormTemplate
{
    /// <summary>
    /// Only builds the controls and attaches their handlers; the field data is first read in the
    /// Load handler, after the form has been created.
    /// </summary>
    [DebuggerNonUserCode()]
    public frmConfigFieldsList()
    {

        // This call is required by the Windows Form Designer.
        InitializeComponent();
    }

    // Form overrides dispose to clean up the component list.

    [DebuggerNonUserCode()]
    protected override void Dispose(bool Disposing)
    {
        // Disposing is true on an explicit Dispose call; on the finalizer path only the base class
        // cleanup runs, because managed objects may already be gone.
        if (Disposing)
        {
            // components is created at the top of InitializeComponent, so it is null only if that
            // method never got that far.
            if (components is not null)
            {
                components.Dispose();
            }
        }

        // Runs in both paths so the form's own window and child controls are released.
        base.Dispose(Disposing);
    }

    // Required by the Windows Form Designer
    private System.ComponentModel.IContainer components;
    public System.Windows.Forms.Button cmdCodeDict;

    /// <summary>
    /// Mirrors ImportField.IncludeInExport of the current field through
    /// ChkFieldOptions_0_CheckedChanged.
    /// </summary>
    public System.Windows.Forms.CheckBox _chkFieldOptions_0;

    /// <summary>
    /// Mirrors ImportField.IncludeInDisplay of the current field through
    /// ChkFieldOptions_1_CheckedChanged.
    /// </summary>
    public System.Windows.Forms.CheckBox _chkFieldOptions_1;

    /// <summary>
    /// Holds the entries from MainModule.LoadDateFormats; whatever sits in the last entry is stored
    /// as "TODAY" rather than as its text.
    /// </summary>
    public System.Windows.Forms.ComboBox cmbDateFormats;

    /// <summary>
    /// Shown for free-setup fields and partially configurable standard fields; its content is
    /// clamped to 1..255 in txtFieldLength_Validating.
    /// </summary>
    public System.Windows.Forms.TextBox txtFieldLength;

    public System.Windows.Forms.ComboBox cmbFieldType;

    public System.Windows.Forms.TextBox txtFieldName;

    public System.Windows.Forms.TextBox txtFieldDescription;

    public System.Windows.Forms.Button cmdCodeList;

    /// <summary>
    /// Shows the source of the code dictionary: the Table resource, a file name or None.
    /// </summary>
    public System.Windows.Forms.Label _lblCodeListType_1;

    /// <summary>
    /// Shows the source of the code list, or the Date resource for date fields.
    /// </summary>
    public System.Windows.Forms.Label _lblCodeListType_0;

    public System.Windows.Forms.Label lblDateFormat;

    /// <summary>
    /// Read-only counterpart of cmbFieldType; UpdateCodeDescriptors shows one or the other.
    /// </summary>
    public System.Windows.Forms.Label lblFieldType;

    public System.Windows.Forms.Label lblFieldDescription;

    public System.Windows.Forms.Label lblFieldLength;

    public System.Windows.Forms.Label lblFieldName;

    public System.Windows.Forms.Label _Label1_5;

    public System.Windows.Forms.Label _Label1_2;

    public System.Windows.Forms.Label _Label1_4;

    public System.Windows.Forms.Label _Label1_3;

    public System.Windows.Forms.GroupBox fraFieldLabels;

    public System.Windows.Forms.Button ModifyListButton;

    public System.Windows.Forms.Button cmdPrintFields;

    /// <summary>
    /// Row i displays BacLinkFields[i + 1]; the move and description handlers rely on this offset
    /// of one.
    /// </summary>
    public System.Windows.Forms.ListBox lstLocalDataFields;

    public System.Windows.Forms.Button cmdMoveDown;

    public System.Windows.Forms.Button cmdMoveUp;

    public System.Windows.Forms.GroupBox fraLocalDataFields;

    public System.Windows.Forms.Button cmdAction;

    public System.Windows.Forms.Label _Label1_7;

    public System.Windows.Forms.Label _Label1_1;

    public System.Windows.Forms.Label _Label1_0;

    public System.Windows.Forms.ToolTip ToolTip1;

    /// <summary>
    /// Passed as the module tag to SystemErrorHandler by most catch blocks here;
    /// txtFieldLength_Validating passes the literal form name instead.
    /// </summary>
    private const string MODULE_NAME = "frmDataFields";

    /// <summary>
    /// 1-based index into Globals.BacLinkFields, always the list's SelectedIndex + 1. Element 0 of
    /// that array is never shown. When nothing is selected it keeps its last value.
    /// </summary>
    private int m_CurrentFieldNumber;

    /// <summary>
    /// Each handler is attached right after its control is created and before its properties are
    /// set, and Load is attached last, just before layout resumes.
    /// </summary>
    [DebuggerStepThrough()]
    private void InitializeComponent()
    {
        components = new System.ComponentModel.Container();
        fraFieldLabels = new System.Windows.Forms.GroupBox();
        cmdCodeDict = new System.Windows.Forms.Button();
        cmdCodeDict.Click += new EventHandler(cmdCodeDict_Click);
        _chkFieldOptions_0 = new System.Windows.Forms.CheckBox();
        _chkFieldOptions_0.CheckedChanged += new EventHandler(ChkFieldOptions_0_CheckedChanged);
        _chkFieldOptions_1 = new System.Windows.Forms.CheckBox();
        _chkFieldOptions_1.CheckedChanged += new EventHandler(ChkFieldOptions_1_CheckedChanged);
        cmbDateFormats = new System.Windows.Forms.ComboBox();
        cmbDateFormats.Leave += new EventHandler(cmbDateFormats_Leave);
        txtFieldLength = new System.Windows.Forms.TextBox();
        txtFieldLength.Enter += new EventHandler(txtFieldLength_Enter);
        txtFieldLength.Validating += new System.ComponentModel.CancelEventHandler(txtFieldLength_Validating);
        cmbFieldType = new System.Windows.Forms.ComboBox();
        cmbFieldType.SelectedIndexChanged += new EventHandler(cmbFieldType_SelectedIndexChanged);
        txtFieldName = new System.Windows.Forms.TextBox();
        txtFieldName.Leave += new EventHandler(txtFieldName_Leave);
        txtFieldDescription = new System.Windows.Forms.TextBox();
        txtFieldDescription.KeyPress += new System.Windows.Forms.KeyPressEventHandler(txtFieldDescription_KeyPress);
        txtFieldDescription.Leave += new EventHandler(txtFieldDescription_Leave);
        cmdCodeList = new System.Windows.Forms.Button();
        cmdCodeList.Click += new EventHandler(cmdCodeList_Click);
        _lblCodeListType_1 = new System.Windows.Forms.Label();
        _lblCodeListType_0 = new System.Windows.Forms.Label();
        lblDateFormat = new System.Windows.Forms.Label();
        lblFieldType = new System.Windows.Forms.Label();
        lblFieldDescription = new System.Windows.Forms.Label();
        lblFieldLength = new System.Windows.Forms.Label();
        lblFieldName = new System.Windows.Forms.Label();
        _Label1_5 = new System.Windows.Forms.Label();
        _Label1_2 = new System.Windows.Forms.Label();
        _Label1_4 = new System.Windows.Forms.Label();
        _Label1_3 = new System.Windows.Forms.Label();
        fraLocalDataFields = new System.Windows.Forms.GroupBox();
        ModifyListButton = new System.Windows.Forms.Button();
        ModifyListButton.Click += new EventHandler(ModifyListButton_Click);
        cmdPrintFields = new System.Windows.Forms.Button();
        cmdPrintFields.Click += new EventHandler(cmdPrintFields_Click);
        lstLocalDataFields = new System.Windows.Forms.ListBox();
        lstLocalDataFields.SelectedIndexChanged += new EventHandler(lstLocalDataFields_SelectedIndexChanged);
        cmdMoveDown = new System.Windows.Forms.Button();
        cmdMoveDown.Click += new EventHandler(cmdMoveDown_Click);
        cmdMoveUp = new System.Windows.Forms.Button();
        cmdMoveUp.Click += new EventHandler(cmdMoveUp_Click);
        cmdAction = new System.Windows.Forms.Button();
        cmdAction.Click += new EventHandler(cmdAction_Click);
        _Label1_7 = new System.Windows.Forms.Label();
        _Label1_1 = new System.Windows.Forms.Label();
        _Label1_0 = new System.Windows.Forms.Label();
        ToolTip1 = new System.Windows.Forms.ToolTip(components);
        fraFieldLabels.SuspendLayout();
        fraLocalDataFields.SuspendLayout();
        SuspendLayout();
        // 
        // fraFieldLabels
        // 
        fraFieldLabels.BackColor = System.Drawing.SystemColors.Control;
        fraFieldLabels.Controls.Add(cmdCodeDict);
        fraFieldLabels.Controls.Add(_chkFieldOptions_0);
        fraFieldLabels.Controls.Add(_chkFieldOptions_1);
        fraFieldLabels.Controls.Add(cmbDateFormats);
        fraFieldLabels.Controls.Add(txtFieldLength);
        fraFieldLabels.Controls.Add(cmbFieldType);
        fraFieldLabels.Controls.Add(txtFieldName);
        fraFieldLabels.Controls.Add(txtFieldDescription);
        fraFieldLabels.Controls.Add(cmdCodeList);
        fraFieldLabels.Controls.Add(_lblCodeListType_1);
        fraFieldLabels.Controls.Add(_lblCodeListType_0);
        fraFieldLabels.Controls.Add(lblDateFormat);
        fraFieldLabels.Controls.Add(lblFieldType);
        fraFieldLabels.Controls.Add(lblFieldDescription);
        fraFieldLabels.Controls.Add(lblFieldLength);
        fraFieldLabels.Controls.Add(lblFieldName);
        fraFieldLabels.Controls.Add(_Label1_5);
        fraFieldLabels.Controls.Add(_Label1_2);
        fraFieldLabels.Controls.Add(_Label1_4);
        fraFieldLabels.Controls.Add(_Label1_3);
        fraFieldLabels.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        fraFieldLabels.ForeColor = System.Drawing.SystemColors.ControlText;
        fraFieldLabels.Location = new System.Drawing.Point(430, 87);
        fraFieldLabels.Name = "fraFieldLabels";
        fraFieldLabels.Padding = new System.Windows.Forms.Padding(0);
        fraFieldLabels.RightToLeft = System.Windows.Forms.RightToLeft.No;
        fraFieldLabels.Size = new System.Drawing.Size(348, 420);
        fraFieldLabels.TabIndex = 5;
        fraFieldLabels.TabStop = false;
        // 
        // cmdCodeDict
        // 
        cmdCodeDict.BackColor = System.Drawing.SystemColors.Control;
        cmdCodeDict.Cursor = System.Windows.Forms.Cursors.Default;
        cmdCodeDict.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        cmdCodeDict.ForeColor = System.Drawing.SystemColors.ControlText;
        cmdCodeDict.Location = new System.Drawing.Point(14, 207);
        cmdCodeDict.Name = "cmdCodeDict";
        cmdCodeDict.RightToLeft = System.Windows.Forms.RightToLeft.No;
        cmdCodeDict.Size = new System.Drawing.Size(198, 32);
        cmdCodeDict.TabIndex = 28;
        cmdCodeDict.Text = "Code &dictionary";
        cmdCodeDict.UseVisualStyleBackColor = true;
        // 
        // _chkFieldOptions_0
        // 
        _chkFieldOptions_0.BackColor = System.Drawing.SystemColors.Control;
        _chkFieldOptions_0.Cursor = System.Windows.Forms.Cursors.Default;
        _chkFieldOptions_0.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _chkFieldOptions_0.ForeColor = System.Drawing.SystemColors.ControlText;
        _chkFieldOptions_0.Location = new System.Drawing.Point(14, 273);
        _chkFieldOptions_0.Name = "_chkFieldOptions_0";
        _chkFieldOptions_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _chkFieldOptions_0.Size = new System.Drawing.Size(285, 22);
        _chkFieldOptions_0.TabIndex = 27;
        _chkFieldOptions_0.Text = "Export to new file";
        _chkFieldOptions_0.UseVisualStyleBackColor = true;
        // 
        // _chkFieldOptions_1
        // 
        _chkFieldOptions_1.BackColor = System.Drawing.SystemColors.Control;
        _chkFieldOptions_1.Cursor = System.Windows.Forms.Cursors.Default;
        _chkFieldOptions_1.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _chkFieldOptions_1.ForeColor = System.Drawing.SystemColors.ControlText;
        _chkFieldOptions_1.Location = new System.Drawing.Point(14, 298);
        _chkFieldOptions_1.Name = "_chkFieldOptions_1";
        _chkFieldOptions_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _chkFieldOptions_1.Size = new System.Drawing.Size(285, 22);
        _chkFieldOptions_1.TabIndex = 26;
        _chkFieldOptions_1.Text = "Display in field list";
        _chkFieldOptions_1.UseVisualStyleBackColor = true;
        // 
        // cmbDateFormats
        // 
        cmbDateFormats.BackColor = System.Drawing.SystemColors.Window;
        cmbDateFormats.Cursor = System.Windows.Forms.Cursors.Default;
        cmbDateFormats.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        cmbDateFormats.ForeColor = System.Drawing.SystemColors.WindowText;
        cmbDateFormats.Location = new System.Drawing.Point(110, 117);
        cmbDateFormats.Name = "cmbDateFormats";
        cmbDateFormats.RightToLeft = System.Windows.Forms.RightToLeft.No;
        cmbDateFormats.Size = new System.Drawing.Size(142, 22);
        cmbDateFormats.TabIndex = 24;
        cmbDateFormats.Text = "cmbDateFormats";
        // 
        // txtFieldLength
        // 
        txtFieldLength.AcceptsReturn = true;
        txtFieldLength.BackColor = System.Drawing.SystemColors.Window;
        txtFieldLength.Cursor = System.Windows.Forms.Cursors.IBeam;
        txtFieldLength.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        txtFieldLength.ForeColor = System.Drawing.SystemColors.WindowText;
        txtFieldLength.Location = new System.Drawing.Point(110, 93);
        txtFieldLength.MaxLength = 0;
        txtFieldLength.Name = "txtFieldLength";
        txtFieldLength.RightToLeft = System.Windows.Forms.RightToLeft.No;
        txtFieldLength.Size = new System.Drawing.Size(132, 20);
        txtFieldLength.TabIndex = 10;
        txtFieldLength.Text = "txtFieldLength";
        // 
        // cmbFieldType
        // 
        cmbFieldType.BackColor = System.Drawing.SystemColors.Window;
        cmbFieldType.Cursor = System.Windows.Forms.Cursors.Default;
        cmbFieldType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
        cmbFieldType.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        cmbFieldType.ForeColor = System.Drawing.SystemColors.WindowText;
        cmbFieldType.Location = new System.Drawing.Point(110, 68);
        cmbFieldType.Name = "cmbFieldType";
        cmbFieldType.RightToLeft = System.Windows.Forms.RightToLeft.No;
        cmbFieldType.Size = new System.Drawing.Size(182, 22);
        cmbFieldType.TabIndex = 11;
        // 
        // txtFieldName
        // 
        txtFieldName.AcceptsReturn = true;
        txtFieldName.BackColor = System.Drawing.SystemColors.Window;
        txtFieldName.Cursor = System.Windows.Forms.Cursors.IBeam;
        txtFieldName.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        txtFieldName.ForeColor = System.Drawing.SystemColors.WindowText;
        txtFieldName.Location = new System.Drawing.Point(110, 47);
        txtFieldName.MaxLength = 0;
        txtFieldName.Name = "txtFieldName";
        txtFieldName.RightToLeft = System.Windows.Forms.RightToLeft.No;
        txtFieldName.Size = new System.Drawing.Size(182, 20);
        txtFieldName.TabIndex = 13;
        txtFieldName.Text = "txtFieldName";
        // 
        // txtFieldDescription
        // 
        txtFieldDescription.AcceptsReturn = true;
        txtFieldDescription.BackColor = System.Drawing.SystemColors.Window;
        txtFieldDescription.Cursor = System.Windows.Forms.Cursors.IBeam;
        txtFieldDescription.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        txtFieldDescription.ForeColor = System.Drawing.SystemColors.WindowText;
        txtFieldDescription.Location = new System.Drawing.Point(110, 24);
        txtFieldDescription.MaxLength = 0;
        txtFieldDescription.Name = "txtFieldDescription";
        txtFieldDescription.RightToLeft = System.Windows.Forms.RightToLeft.No;
        txtFieldDescription.Size = new System.Drawing.Size(182, 20);
        txtFieldDescription.TabIndex = 12;
        txtFieldDescription.Text = "txtFieldDescription";
        // 
        // cmdCodeList
        // 
        cmdCodeList.BackColor = System.Drawing.SystemColors.Control;
        cmdCodeList.Cursor = System.Windows.Forms.Cursors.Default;
        cmdCodeList.Enabled = false;
        cmdCodeList.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        cmdCodeList.ForeColor = System.Drawing.SystemColors.ControlText;
        cmdCodeList.Location = new System.Drawing.Point(14, 163);
        cmdCodeList.Name = "cmdCodeList";
        cmdCodeList.RightToLeft = System.Windows.Forms.RightToLeft.No;
        cmdCodeList.Size = new System.Drawing.Size(198, 32);
        cmdCodeList.TabIndex = 14;
        cmdCodeList.Text = "Code &list";
        cmdCodeList.UseVisualStyleBackColor = true;
        // 
        // _lblCodeListType_1
        // 
        _lblCodeListType_1.BackColor = System.Drawing.SystemColors.Control;
        _lblCodeListType_1.Cursor = System.Windows.Forms.Cursors.Default;
        _lblCodeListType_1.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _lblCodeListType_1.ForeColor = System.Drawing.SystemColors.ControlText;
        _lblCodeListType_1.Location = new System.Drawing.Point(218, 210);
        _lblCodeListType_1.Name = "_lblCodeListType_1";
        _lblCodeListType_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _lblCodeListType_1.Size = new System.Drawing.Size(120, 22);
        _lblCodeListType_1.TabIndex = 30;
        _lblCodeListType_1.Text = "None";
        // 
        // _lblCodeListType_0
        // 
        _lblCodeListType_0.BackColor = System.Drawing.SystemColors.Control;
        _lblCodeListType_0.Cursor = System.Windows.Forms.Cursors.Default;
        _lblCodeListType_0.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _lblCodeListType_0.ForeColor = System.Drawing.SystemColors.ControlText;
        _lblCodeListType_0.Location = new System.Drawing.Point(218, 168);
        _lblCodeListType_0.Name = "_lblCodeListType_0";
        _lblCodeListType_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _lblCodeListType_0.Size = new System.Drawing.Size(120, 22);
        _lblCodeListType_0.TabIndex = 29;
        _lblCodeListType_0.Text = "None";
        // 
        // lblDateFormat
        // 
        lblDateFormat.BackColor = System.Drawing.SystemColors.Control;
        lblDateFormat.Cursor = System.Windows.Forms.Cursors.Default;
        lblDateFormat.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        lblDateFormat.ForeColor = System.Drawing.SystemColors.ControlText;
        lblDateFormat.Location = new System.Drawing.Point(12, 120);
        lblDateFormat.Name = "lblDateFormat";
        lblDateFormat.RightToLeft = System.Windows.Forms.RightToLeft.No;
        lblDateFormat.Size = new System.Drawing.Size(152, 22);
        lblDateFormat.TabIndex = 25;
        lblDateFormat.Text = "Date format";
        // 
        // lblFieldType
        // 
        lblFieldType.BackColor = System.Drawing.SystemColors.Control;
        lblFieldType.Cursor = System.Windows.Forms.Cursors.Default;
        lblFieldType.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        lblFieldType.ForeColor = System.Drawing.SystemColors.ControlText;
        lblFieldType.Location = new System.Drawing.Point(85, 70);
        lblFieldType.Name = "lblFieldType";
        lblFieldType.RightToLeft = System.Windows.Forms.RightToLeft.No;
        lblFieldType.Size = new System.Drawing.Size(152, 22);
        lblFieldType.TabIndex = 22;
        lblFieldType.Text = "Type";
        // 
        // lblFieldDescription
        // 
        lblFieldDescription.BackColor = System.Drawing.SystemColors.Control;
        lblFieldDescription.Cursor = System.Windows.Forms.Cursors.Default;
        lblFieldDescription.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        lblFieldDescription.ForeColor = System.Drawing.SystemColors.ControlText;
        lblFieldDescription.Location = new System.Drawing.Point(87, 27);
        lblFieldDescription.Name = "lblFieldDescription";
        lblFieldDescription.RightToLeft = System.Windows.Forms.RightToLeft.No;
        lblFieldDescription.Size = new System.Drawing.Size(152, 22);
        lblFieldDescription.TabIndex = 19;
        lblFieldDescription.Text = "Description";
        // 
        // lblFieldLength
        // 
        lblFieldLength.BackColor = System.Drawing.SystemColors.Control;
        lblFieldLength.Cursor = System.Windows.Forms.Cursors.Default;
        lblFieldLength.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        lblFieldLength.ForeColor = System.Drawing.SystemColors.ControlText;
        lblFieldLength.Location = new System.Drawing.Point(87, 93);
        lblFieldLength.Name = "lblFieldLength";
        lblFieldLength.RightToLeft = System.Windows.Forms.RightToLeft.No;
        lblFieldLength.Size = new System.Drawing.Size(152, 22);
        lblFieldLength.TabIndex = 21;
        lblFieldLength.Text = "Length";
        // 
        // lblFieldName
        // 
        lblFieldName.BackColor = System.Drawing.SystemColors.Control;
        lblFieldName.Cursor = System.Windows.Forms.Cursors.Default;
        lblFieldName.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        lblFieldName.ForeColor = System.Drawing.SystemColors.ControlText;
        lblFieldName.Location = new System.Drawing.Point(87, 50);
        lblFieldName.Name = "lblFieldName";
        lblFieldName.RightToLeft = System.Windows.Forms.RightToLeft.No;
        lblFieldName.Size = new System.Drawing.Size(152, 22);
        lblFieldName.TabIndex = 20;
        lblFieldName.Text = "Name";
        // 
        // _Label1_5
        // 
        _Label1_5.BackColor = System.Drawing.SystemColors.Control;
        _Label1_5.Cursor = System.Windows.Forms.Cursors.Default;
        _Label1_5.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _Label1_5.ForeColor = System.Drawing.SystemColors.ControlText;
        _Label1_5.Location = new System.Drawing.Point(12, 95);
        _Label1_5.Name = "_Label1_5";
        _Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _Label1_5.Size = new System.Drawing.Size(152, 22);
        _Label1_5.TabIndex = 9;
        _Label1_5.Text = "Length";
        // 
        // _Label1_2
        // 
        _Label1_2.BackColor = System.Drawing.SystemColors.Control;
        _Label1_2.Cursor = System.Windows.Forms.Cursors.Default;
        _Label1_2.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _Label1_2.ForeColor = System.Drawing.SystemColors.ControlText;
        _Label1_2.Location = new System.Drawing.Point(12, 49);
        _Label1_2.Name = "_Label1_2";
        _Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _Label1_2.Size = new System.Drawing.Size(154, 22);
        _Label1_2.TabIndex = 8;
        _Label1_2.Text = "Name";
        // 
        // _Label1_4
        // 
        _Label1_4.BackColor = System.Drawing.SystemColors.Control;
        _Label1_4.Cursor = System.Windows.Forms.Cursors.Default;
        _Label1_4.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _Label1_4.ForeColor = System.Drawing.SystemColors.ControlText;
        _Label1_4.Location = new System.Drawing.Point(12, 72);
        _Label1_4.Name = "_Label1_4";
        _Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _Label1_4.Size = new System.Drawing.Size(152, 22);
        _Label1_4.TabIndex = 7;
        _Label1_4.Text = "Type";
        // 
        // _Label1_3
        // 
        _Label1_3.BackColor = System.Drawing.SystemColors.Control;
        _Label1_3.Cursor = System.Windows.Forms.Cursors.Default;
        _Label1_3.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _Label1_3.ForeColor = System.Drawing.SystemColors.ControlText;
        _Label1_3.Location = new System.Drawing.Point(12, 27);
        _Label1_3.Name = "_Label1_3";
        _Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _Label1_3.Size = new System.Drawing.Size(152, 22);
        _Label1_3.TabIndex = 6;
        _Label1_3.Text = "Description";
        // 
        // fraLocalDataFields
        // 
        fraLocalDataFields.BackColor = System.Drawing.SystemColors.Control;
        fraLocalDataFields.Controls.Add(ModifyListButton);
        fraLocalDataFields.Controls.Add(cmdPrintFields);
        fraLocalDataFields.Controls.Add(lstLocalDataFields);
        fraLocalDataFields.Controls.Add(cmdMoveDown);
        fraLocalDataFields.Controls.Add(cmdMoveUp);
        fraLocalDataFields.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        fraLocalDataFields.ForeColor = System.Drawing.SystemColors.ControlText;
        fraLocalDataFields.Location = new System.Drawing.Point(10, 87);
        fraLocalDataFields.Name = "fraLocalDataFields";
        fraLocalDataFields.Padding = new System.Windows.Forms.Padding(0);
        fraLocalDataFields.RightToLeft = System.Windows.Forms.RightToLeft.No;
        fraLocalDataFields.Size = new System.Drawing.Size(413, 420);
        fraLocalDataFields.TabIndex = 0;
        fraLocalDataFields.TabStop = false;
        fraLocalDataFields.Text = "Data fields in the &new file";
        // 
        // ModifyListButton
        // 
        ModifyListButton.BackColor = System.Drawing.SystemColors.Control;
        ModifyListButton.Cursor = System.Windows.Forms.Cursors.Default;
        ModifyListButton.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        ModifyListButton.ForeColor = System.Drawing.SystemColors.ControlText;
        ModifyListButton.Location = new System.Drawing.Point(243, 25);
        ModifyListButton.Name = "ModifyListButton";
        ModifyListButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        ModifyListButton.Size = new System.Drawing.Size(163, 32);
        ModifyListButton.TabIndex = 16;
        ModifyListButton.Text = "Modify list";
        ModifyListButton.UseVisualStyleBackColor = true;
        // 
        // cmdPrintFields
        // 
        cmdPrintFields.BackColor = System.Drawing.SystemColors.Control;
        cmdPrintFields.Cursor = System.Windows.Forms.Cursors.Default;
        cmdPrintFields.Enabled = false;
        cmdPrintFields.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        cmdPrintFields.ForeColor = System.Drawing.SystemColors.ControlText;
        cmdPrintFields.Location = new System.Drawing.Point(243, 67);
        cmdPrintFields.Name = "cmdPrintFields";
        cmdPrintFields.RightToLeft = System.Windows.Forms.RightToLeft.No;
        cmdPrintFields.Size = new System.Drawing.Size(163, 32);
        cmdPrintFields.TabIndex = 15;
        cmdPrintFields.Text = "Print";
        cmdPrintFields.UseVisualStyleBackColor = true;
        // 
        // lstLocalDataFields
        // 
        lstLocalDataFields.BackColor = System.Drawing.SystemColors.Window;
        lstLocalDataFields.Cursor = System.Windows.Forms.Cursors.Default;
        lstLocalDataFields.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        lstLocalDataFields.ForeColor = System.Drawing.SystemColors.WindowText;
        lstLocalDataFields.ItemHeight = 14;
        lstLocalDataFields.Location = new System.Drawing.Point(10, 23);
        lstLocalDataFields.Name = "lstLocalDataFields";
        lstLocalDataFields.RightToLeft = System.Windows.Forms.RightToLeft.No;
        lstLocalDataFields.Size = new System.Drawing.Size(222, 382);
        lstLocalDataFields.TabIndex = 1;
        // 
        // cmdMoveDown
        // 
        cmdMoveDown.BackColor = System.Drawing.SystemColors.Control;
        cmdMoveDown.Cursor = System.Windows.Forms.Cursors.Default;
        cmdMoveDown.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        cmdMoveDown.ForeColor = System.Drawing.SystemColors.ControlText;
        cmdMoveDown.Location = new System.Drawing.Point(243, 185);
        cmdMoveDown.Name = "cmdMoveDown";
        cmdMoveDown.RightToLeft = System.Windows.Forms.RightToLeft.No;
        cmdMoveDown.Size = new System.Drawing.Size(165, 32);
        cmdMoveDown.TabIndex = 3;
        cmdMoveDown.Text = "Move do&wn";
        cmdMoveDown.UseVisualStyleBackColor = true;
        // 
        // cmdMoveUp
        // 
        cmdMoveUp.BackColor = System.Drawing.SystemColors.Control;
        cmdMoveUp.Cursor = System.Windows.Forms.Cursors.Default;
        cmdMoveUp.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        cmdMoveUp.ForeColor = System.Drawing.SystemColors.ControlText;
        cmdMoveUp.Location = new System.Drawing.Point(243, 142);
        cmdMoveUp.Name = "cmdMoveUp";
        cmdMoveUp.RightToLeft = System.Windows.Forms.RightToLeft.No;
        cmdMoveUp.Size = new System.Drawing.Size(164, 32);
        cmdMoveUp.TabIndex = 2;
        cmdMoveUp.Text = "Move &up";
        cmdMoveUp.UseVisualStyleBackColor = true;
        // 
        // cmdAction
        // 
        cmdAction.BackColor = System.Drawing.SystemColors.Control;
        cmdAction.Cursor = System.Windows.Forms.Cursors.Default;
        cmdAction.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        cmdAction.ForeColor = System.Drawing.SystemColors.ControlText;
        cmdAction.Location = new System.Drawing.Point(644, 9);
        cmdAction.Name = "cmdAction";
        cmdAction.RightToLeft = System.Windows.Forms.RightToLeft.No;
        cmdAction.Size = new System.Drawing.Size(127, 32);
        cmdAction.TabIndex = 4;
        cmdAction.Text = "&OK";
        cmdAction.UseVisualStyleBackColor = true;
        // 
        // _Label1_7
        // 
        _Label1_7.BackColor = System.Drawing.SystemColors.Control;
        _Label1_7.Cursor = System.Windows.Forms.Cursors.Default;
        _Label1_7.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _Label1_7.ForeColor = System.Drawing.SystemColors.ControlText;
        _Label1_7.Location = new System.Drawing.Point(19, 35);
        _Label1_7.Name = "_Label1_7";
        _Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _Label1_7.Size = new System.Drawing.Size(502, 22);
        _Label1_7.TabIndex = 23;
        _Label1_7.Text = "Make any necessary changes.";
        // 
        // _Label1_1
        // 
        _Label1_1.BackColor = System.Drawing.SystemColors.Control;
        _Label1_1.Cursor = System.Windows.Forms.Cursors.Default;
        _Label1_1.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _Label1_1.ForeColor = System.Drawing.SystemColors.ControlText;
        _Label1_1.Location = new System.Drawing.Point(19, 59);
        _Label1_1.Name = "_Label1_1";
        _Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _Label1_1.Size = new System.Drawing.Size(500, 23);
        _Label1_1.TabIndex = 18;
        _Label1_1.Text = "If you want to add or remove fields, select 'Modify list'.";
        // 
        // _Label1_0
        // 
        _Label1_0.BackColor = System.Drawing.SystemColors.Control;
        _Label1_0.Cursor = System.Windows.Forms.Cursors.Default;
        _Label1_0.Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        _Label1_0.ForeColor = System.Drawing.SystemColors.ControlText;
        _Label1_0.Location = new System.Drawing.Point(20, 10);
        _Label1_0.Name = "_Label1_0";
        _Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No;
        _Label1_0.Size = new System.Drawing.Size(262, 22);
        _Label1_0.TabIndex = 17;
        _Label1_0.Text = "Your data fields appear below.";
        // 
        // frmConfigFieldsList
        // 
        AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 14.0F);
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        BackColor = System.Drawing.SystemColors.Control;
        ClientSize = new System.Drawing.Size(784, 514);
        Controls.Add(fraFieldLabels);
        Controls.Add(fraLocalDataFields);
        Controls.Add(cmdAction);
        Controls.Add(_Label1_7);
        Controls.Add(_Label1_1);
        Controls.Add(_Label1_0);
        Cursor = System.Windows.Forms.Cursors.Default;
        Font = new System.Drawing.Font("Arial", 8.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte("0"));
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
        Location = new System.Drawing.Point(23, 39);
        MaximizeBox = false;
        MinimizeBox = false;
        Name = "frmConfigFieldsList";
        ShowInTaskbar = false;
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
        Text = "Data fields";
        fraFieldLabels.ResumeLayout(false);
        fraFieldLabels.PerformLayout();
        fraLocalDataFields.ResumeLayout(false);
        Load += new EventHandler(frmConfigFieldsList_Load);
        ResumeLayout(false);
    }

    /// <summary>
    /// Replaces the designer captions with localized resource strings through the FormTemplate
    /// hook.
    /// </summary>
    protected override void ApplyTranslations()
    {
        cmdCodeDict.Text = Resources.Codedictionary1;
        _chkFieldOptions_0.Text = Resources.ExportToNewFile;
        _chkFieldOptions_1.Text = Resources.DisplayInFieldList;
        cmdCodeList.Text = Resources.CodeList1;
        // Both code-source labels start at None; UpdateCodeDescriptors replaces them per field.
        _lblCodeListType_1.Text = Resources.None;
        _lblCodeListType_0.Text = Resources.None;
        lblDateFormat.Text = Resources.DateFormat;
        // lblFieldType, lblFieldDescription, lblFieldLength and lblFieldName are value displays
        // that UpdateCodeDescriptors overwrites, so their resource text is seen only until a field
        // is selected; the _Label1_ captions keep theirs.
        lblFieldType.Text = Resources.Type;
        lblFieldDescription.Text = Resources.Description;
        lblFieldLength.Text = Resources.Length;
        lblFieldName.Text = Resources.Name;
        _Label1_5.Text = Resources.Length;
        _Label1_2.Text = Resources.Name;
        _Label1_4.Text = Resources.Type;
        _Label1_3.Text = Resources.Description;
        fraLocalDataFields.Text = Resources.DataFieldsNewFile1;
        ModifyListButton.Text = Resources.ModifyList;
        cmdPrintFields.Text = Resources.Print;
        cmdMoveDown.Text = Resources.MoveDown1;
        cmdMoveUp.Text = Resources.MoveUp1;
        cmdAction.Text = Resources.OK1;
        _Label1_7.Text = Resources.MakeAnyNecessaryChanges;
        _Label1_1.Text = Resources.AddRemoveFieldsModifyList;
        _Label1_0.Text = Resources.YourDataFieldsAppearBelow;
        Text = Resources.DataFields;
    }

    /// <summary>
    /// Rebuilds the list from BacLinkFields[1..UBound], so list row i shows array element i + 1.
    /// Selecting row 0 fires SelectedIndexChanged, which loads that field into the editors. If the
    /// array holds no fields, nothing is selected and the editors keep their old content.
    /// </summary>
    private void UpdateLocalFieldList()
    {
        ListBox loc_ListBox;
        int loc_ColNum;

        {
            // Clearing drops the selection to -1; any SelectedIndexChanged this raises reaches
            // UpdateCodeDescriptors, which returns at once for -1.
            loc_ListBox = lstLocalDataFields;
            loc_ListBox.Items.Clear();
            // UBound of the first dimension is Length - 1, which equals the field count because
            // element 0 is skipped. Example: an array of length 4 gives nRHS 3 and rows 0..2 for
            // elements 1..3.
            int nRHS = Information.UBound(Globals.BacLinkFields, 1);
            loc_ColNum = 1;
            while (loc_ColNum <= nRHS)
            {
                // Uses the same DynamicTranslator.DataField text as the group caption in
                // UpdateCodeDescriptors, so the list row and the caption match.
                _ = loc_ListBox.Items.Add(DynamicTranslator.DataField(Globals.BacLinkFields[loc_ColNum].ExportField.Description));
                // The checked addition throws OverflowException instead of wrapping.
                loc_ColNum = checked(loc_ColNum + 1);
            }
            if (Information.UBound(Globals.BacLinkFields, 1) > 0)
            {
                // The selection is -1 after Clear, so this always changes it and the editors are
                // always reloaded for row 0.
                loc_ListBox.SelectedIndex = 0;
            }
        }
    }

    /// <summary>
    /// The last entry of the date-format combo stands for "TODAY" (the computer's local date
    /// format); every other entry is taken as typed. A format is stored only if DefineDateFormat
    /// accepts it. The specimen-date and birth-date fields also copy it into BaclinkConfig, so both
    /// places stay in step.
    /// </summary>
    private void cmbDateFormats_Leave(object eventSender, EventArgs eventArgs)
    {
        Type_ImportDate loc_ImportDate;
        // The ref local writes straight into the array element at m_CurrentFieldNumber.
        ref Type_ImportExportFields loc_ImportExportField = ref Globals.BacLinkFields[m_CurrentFieldNumber];
        string loc_Formatted;

        // A new Type_ImportDate for each call, so no result from an earlier check carries over.
        loc_ImportDate = new Type_ImportDate();
        // If the combo has no items, Count - 1 and an empty selection are both -1, so any typed
        // text is taken as "TODAY".
        if (cmbDateFormats.SelectedIndex == cmbDateFormats.Items.Count - 1)
        {
            // show computer local date formatting
            loc_Formatted = "TODAY";
        }
        else
        {
            loc_Formatted = Strings.Trim(cmbDateFormats.Text);
        }

        bool testConfig = false;
        // DefineDateFormat fills loc_ImportDate, and its ValidFormat decides below whether the
        // format is stored.
        ImportRoutines.DefineDateFormat(loc_Formatted, ref loc_ImportDate, testConfig);
        // This runs before the validity check, so an invalid entry stays visible (trimmed) while
        // focus returns to the combo.
        cmbDateFormats.Text = loc_Formatted;
        if (loc_ImportDate.ValidFormat)
        {
            loc_ImportExportField.ImportField.DateField.DateFormat = loc_Formatted;
            // The check compares array positions. The special handling applies only while the
            // current field sits at the index held in Globals.FieldNumber.SpecimenDate or
            // DateOfBirth.
            if (m_CurrentFieldNumber == Globals.FieldNumber.SpecimenDate)
            {
                Globals.BaclinkConfig.SpecimenDate.DateFormat = loc_Formatted;
            }
            else if (m_CurrentFieldNumber == Globals.FieldNumber.DateOfBirth)
            {
                Globals.BaclinkConfig.BirthDate.DateFormat = loc_Formatted;
            }

        }
        else
        {

            // On an invalid format the field's stored format is left as it was.
            _ = Interaction.MsgBox(cmbDateFormats.Text + "\r" + "\r" + Resources.YouHaveNotEnteredAValidDateFormat);
            // Focus is put back on the combo, so the next time it loses focus this handler runs
            // and checks the entry again.
            cmbDateFormats.Focus();
        }
    }

    /// <summary>
    /// Index 0 is text and index 1 is date. This order matches the two items added in the Load
    /// handler and the "TEXT"/"DATE" mapping in UpdateCodeDescriptors. Date fields get a fixed,
    /// disabled length of 8, which is shown in both the label and the text box. This handler writes
    /// only dbType. When UpdateCodeDescriptors sets SelectedIndex, this handler can run too; the
    /// visibility settings at the end of UpdateCodeDescriptors then override the ones made here.
    /// </summary>
    private void cmbFieldType_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
    {
        switch (cmbFieldType.SelectedIndex)
        {
            // Text fields show the editable length box and hide the fixed length label.
            case 0:
                {
                    lblFieldLength.Visible = false;
                    txtFieldLength.Visible = true;
                    txtFieldLength.Enabled = true;
                    Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbType = "TEXT";
                    break;
                }
            // Example: choosing Date shows "8" in both length controls and disables the box, but
            // dbLength itself is not changed here.
            case 1:
                {
                    txtFieldLength.Visible = false;
                    lblFieldLength.Visible = true;
                    lblFieldLength.Text = 8.ToString();
                    var withBlock = txtFieldLength;
                    withBlock.Text = Conversions.ToString(8);
                    withBlock.Enabled = false;
                    Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbType = "DATE";
                    break;
                }
        }

        // With no selection (-1), neither case runs, dbType is untouched, and the date-format
        // controls are hidden.
        lblDateFormat.Visible = cmbFieldType.SelectedIndex == 1;
        cmbDateFormats.Visible = cmbFieldType.SelectedIndex == 1;
    }

    /// <summary>
    /// Only closes the form. All edits are already in the global field array.
    /// </summary>
    private void cmdAction_Click(object eventSender, EventArgs eventArgs)
    {
        try
        {
            {
                // Close ends the form; nothing is saved here because the edits already sit in the
                // global array.
                Close();
            }
            return;
        }
        catch
        {
            bool userDialog = false;
            // Reports the error through the shared handler, tagged with this method's name and
            // MODULE_NAME.
            MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "cmdAction_Click", MODULE_NAME, false, ref userDialog);
        }
    }

    /// <summary>
    /// The child form can add or remove fields, so the list is rebuilt afterwards and the first row
    /// is selected again.
    /// </summary>
    private void ModifyListButton_Click(object eventSender, EventArgs eventArgs)
    {
        // The using block disposes the dialog once ShowModalChild returns.
        using (var modifyFieldListForm = new ModifyFieldListForm())
        {
            FormHelper.ShowModalChild(this, modifyFieldListForm, false);
        }
        // The rebuild clears the list and selects row 0, so the editors reload the first field
        // rather than the one selected before.
        UpdateLocalFieldList();
    }

    /// <summary>
    /// Swaps the selected field (array index Selected + 1) with the one above it (array index
    /// Selected), both in the array and in the list. Row 0 cannot move up. A selected field whose
    /// name is TestMethod or TestGuideline is never moved.
    /// </summary>
    private void cmdMoveUp_Click(object eventSender, EventArgs eventArgs)
    {
        try
        {
            var loc_ListBox = lstLocalDataFields;
            int loc_Selected = loc_ListBox.SelectedIndex;
            // -1 (no selection) and row 0 (already at the top) fall through with no change.
            if (loc_Selected >= 1)
            {
                // Row Selected maps to array index Selected + 1; the checked addition throws on
                // overflow instead of wrapping.
                string dbName = (Globals.BacLinkFields[checked(loc_Selected + 1)].ExportField.dbName ?? "");
                if (dbName != (CommonFields.Microbiology.TestMethod ?? ""))
                {
                    string dbName2 = (Globals.BacLinkFields[checked(loc_Selected + 1)].ExportField.dbName ?? "");
                    if (dbName2 != (CommonFields.Microbiology.TestGuideline ?? ""))
                    {
                        // Example: with row 2 selected, array elements 3 and 2 swap, the row 2
                        // text moves to row 1, and row 1 becomes selected.
                        Type_ImportExportFields tempField = Globals.BacLinkFields[loc_Selected + 1];
                        Globals.BacLinkFields[loc_Selected + 1] = Globals.BacLinkFields[loc_Selected];
                        Globals.BacLinkFields[loc_Selected] = tempField;
                        // Reuses the displayed text rather than translating again; NullSafeString
                        // converts the list item to a string.
                        string tempFieldDesc = DatabaseHelper.NullSafeString(lstLocalDataFields.Items[loc_Selected]);
                        lstLocalDataFields.Items.RemoveAt(loc_Selected);
                        lstLocalDataFields.Items.Insert(loc_Selected - 1, tempFieldDesc);
                        // Setting the selection runs UpdateCodeDescriptors, which sets
                        // m_CurrentFieldNumber to Selected, the slot the moved field now occupies.
                        loc_ListBox.SelectedIndex = loc_Selected - 1;
                    }
                }
            }

            return;
        }
        catch
        {
            bool userDialog = false;
            MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "cmdMoveUp_Click", MODULE_NAME, false, ref userDialog);
        }
    }

    /// <summary>
    /// Finds the lowest array index held by TestMethod or TestGuideline; 0 means neither is
    /// present. The loop starts at 1 because element 0 is unused.
    /// </summary>
    private void cmdMoveDown_Click(object eventSender, EventArgs eventArgs)
    {
        try
        {
            int skipMoveLessThan = 0;
            // Same upper bound as UBound in UpdateLocalFieldList: Length - 1.
            for (int i = 1, loopTo = Conversions.ToInteger(Globals.BacLinkFields.Length - 1); i <= loopTo; i++)
            {
                string dbName = Globals.BacLinkFields[i].ExportField.dbName ?? "";
                if (dbName != (CommonFields.Microbiology.TestMethod ?? "") && dbName != (CommonFields.Microbiology.TestGuideline ?? ""))
                {
                    continue;
                }
                // i only increases, so the first match found is the lowest and later matches leave
                // skipMoveLessThan unchanged.
                if (skipMoveLessThan == 0)
                {
                    skipMoveLessThan = i;
                }
                else
                {
                    skipMoveLessThan = Math.Min(i, skipMoveLessThan);
                }
            }

            var loc_ListBox = lstLocalDataFields;
            int loc_Selected = loc_ListBox.SelectedIndex;
            // -1 means no row is selected, and nothing moves.
            if (loc_ListBox.SelectedIndex >= 0)
            {
                // With no such field, any row except the last can move down. Otherwise the field
                // below (array index Selected + 2) must sit before that lowest index. Example:
                // TestMethod at array index 5. Row 2 (array 3) may swap with array 4. Row 3 (array
                // 4) may not, because 3 is not below 5 - 2 and the field below is TestMethod
                // itself.
                if ((skipMoveLessThan == 0 && loc_Selected != loc_ListBox.Items.Count - 1) || (skipMoveLessThan > 0 && loc_Selected < skipMoveLessThan - 2))
                {
                    // Example: with row 1 selected, array elements 2 and 3 swap and row 2 becomes
                    // selected, so m_CurrentFieldNumber becomes 3. The second case can never be
                    // the last row: skipMoveLessThan is at most Length - 1, so Selected is at most
                    // Length - 4, while the last row is Length - 2.
                    Type_ImportExportFields tempField = Globals.BacLinkFields[loc_Selected + 1];
                    Globals.BacLinkFields[loc_Selected + 1] = Globals.BacLinkFields[loc_Selected + 2];
                    Globals.BacLinkFields[loc_Selected + 2] = tempField;
                    string tempFieldDesc = DatabaseHelper.NullSafeString(lstLocalDataFields.Items[loc_Selected]);
                    lstLocalDataFields.Items.RemoveAt(loc_Selected);
                    lstLocalDataFields.Items.Insert(loc_Selected + 1, tempFieldDesc);
                    // As in cmdMoveUp_Click, this selection change reloads the editors for the
                    // field that moved.
                    loc_ListBox.SelectedIndex = loc_Selected + 1;
                }
            }

            return;
        }
        catch
        {
            bool userDialog = false;
            MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "cmdMoveDown_Click", MODULE_NAME, false, ref userDialog);
        }
    }

    private void cmdPrintFields_Click(object eventSender, EventArgs eventArgs)
    {
        System.Windows.Forms.MessageBox.Show("Printing not yet enabled.");
    }

    /// <summary>
    /// Order matters here. The date formats and the two field types must be loaded before
    /// UpdateLocalFieldList selects the first row, because UpdateCodeDescriptors sets SelectedIndex
    /// on both combos.
    /// </summary>
    private void frmConfigFieldsList_Load(object eventSender, EventArgs eventArgs)
    {
        // Opens the form neither minimized nor maximized, whatever state it had before.
        WindowState = FormWindowState.Normal;
        // Replaces the translated group caption with the laboratory name.
        fraLocalDataFields.Text = Globals.BaclinkConfig.LaboratoryName;

        {
            ComboBox loc_ComboBox = cmbDateFormats;
            // LoadDateFormats takes the combo by ref, so the result is assigned back to the field.
            MainModule.LoadDateFormats(ref loc_ComboBox, false);
            cmbDateFormats = loc_ComboBox;
        }

        // Throws ArgumentOutOfRangeException if LoadDateFormats added no entries.
        cmbDateFormats.SelectedIndex = 0;

        string loc_Example;
        loc_Example = "a, b, c, ...";
        // The tooltips show an example of the input format for a code list and for a code
        // dictionary.
        ToolTip1.SetToolTip(cmdCodeList, Resources.Example + ":  " + loc_Example);

        loc_Example = "a=A, b=B, c=C, ...";
        ToolTip1.SetToolTip(cmdCodeDict, Resources.Example + ":  " + loc_Example);

        System.Windows.Forms.ComboBox loc_FieldTypeComboBox = cmbFieldType;
        // The Text/Date order must match case 0/1 in cmbFieldType_SelectedIndexChanged.
        _ = loc_FieldTypeComboBox.Items.Add(Resources.Text);
        _ = loc_FieldTypeComboBox.Items.Add(Resources.Date_);
        // Moves the read-only labels onto the text boxes' left edge, so a label and its editor
        // occupy the same place when UpdateCodeDescriptors switches between them. Example: labels
        // at 85 or 87 move to 110.
        lblFieldDescription.Left = txtFieldDescription.Left;
        lblFieldName.Left = txtFieldDescription.Left;
        lblFieldLength.Left = txtFieldDescription.Left;
        lblFieldType.Left = txtFieldDescription.Left;
        // Must stay last, since it selects row 0 and runs UpdateCodeDescriptors, which needs both
        // combos filled.
        UpdateLocalFieldList();
    }

    /// <summary>
    /// Also raised by the SelectedIndex assignments in UpdateLocalFieldList and the move handlers,
    /// so the editors follow every selection change.
    /// </summary>
    private void lstLocalDataFields_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
    {
        UpdateCodeDescriptors();
    }

    /// <summary>
    /// Loads the selected field into the editors and decides which parts can be edited.
    /// m_CurrentFieldNumber is set first. Setting Checked or SelectedIndex below fires handlers
    /// that write back into BacLinkFields[m_CurrentFieldNumber], so they must reach the newly
    /// selected field.
    /// </summary>
    private void UpdateCodeDescriptors()
    {
        bool loc_ShowCodeList;
        bool loc_ShowCodeDict = false;
        bool loc_ShowFreeSetup;
        // Same as SelectedIndex >= 0. With no selection, the method returns and
        // m_CurrentFieldNumber keeps its last value.
        if (lstLocalDataFields.SelectedIndex + 1 > 0)
        {
            m_CurrentFieldNumber = lstLocalDataFields.SelectedIndex + 1;
        }
        else
        {
            return;
        }

        // The ref local lets the default filling below write straight into the global array
        // element.
        ref Type_ImportExportFields loc_ImportExportField = ref Globals.BacLinkFields[m_CurrentFieldNumber];
        // The group box caption names the selected field.
        fraFieldLabels.Text = DynamicTranslator.DataField(loc_ImportExportField.ExportField.Description);

        // show lookup and display data
        lblFieldName.Text = loc_ImportExportField.ExportField.dbName;
        lblFieldDescription.Text = DynamicTranslator.DataField(loc_ImportExportField.ExportField.Description);
        lblFieldLength.Text = loc_ImportExportField.ExportField.dbLength.ToString(CultureInfo.CurrentCulture);
        // Labels and text boxes get the same values; the visibility block at the end decides which
        // of each pair is shown.
        txtFieldName.Text = loc_ImportExportField.ExportField.dbName;
        txtFieldDescription.Text = DynamicTranslator.DataField(loc_ImportExportField.ExportField.Description);
        txtFieldLength.Text = loc_ImportExportField.ExportField.dbLength.ToString(CultureInfo.CurrentCulture);

        // Any dbType other than "TEXT" or "DATE" is shown as text.
        switch (loc_ImportExportField.ExportField.dbType ?? "")
        {
            case "TEXT":
                {
                    cmbFieldType.SelectedIndex = 0;
                    lblFieldType.Text = Resources.Text;
                    break;
                }
            case "DATE":
                {
                    cmbFieldType.SelectedIndex = 1;
                    lblFieldType.Text = Resources.Date_;
                    break;
                }
            default:
                {
                    // Setting SelectedIndex runs cmbFieldType_SelectedIndexChanged only if the
                    // index actually changes, and that handler then writes "TEXT" or "DATE" into
                    // dbType. An unrecognised dbType may therefore be replaced by "TEXT".
                    cmbFieldType.SelectedIndex = 0;
                    lblFieldType.Text = Resources.Text;
                    break;
                }
        }

        // Date fields never get a code list or code dictionary. Only names starting with "X_" get
        // the free setup (editable description, name, length and type).
        if (loc_ImportExportField.ExportField.dbType == "DATE")
        {
            loc_ShowFreeSetup = loc_ImportExportField.ExportField.dbName.StartsWith("X_");
            loc_ShowCodeList = false;
            // In this branch the dictionary label is not set, so it keeps the previous field's
            // text, while the dictionary button is disabled.
            _lblCodeListType_0.Text = Resources.Date_;
        }
        else
        {
            string dbName = loc_ImportExportField.ExportField.dbName ?? "";
            // Fields with built-in codes get neither a code list nor a dictionary.
            if (dbName == (CommonFields.Origin.Sex ?? "") ||
                dbName == (CommonFields.Origin.Age ?? "") ||
                dbName == (CommonFields.Location.WardType ?? "") ||
                dbName == (CommonFields.Origin.PatientType ?? "") ||
                dbName == (CommonFields.Hidden.SpecimenTypeNumeric ?? "") ||
                dbName == (CommonFields.Specimen.Reason ?? "") ||
                dbName == (CommonFields.Hidden.OrganismType ?? "") ||
                dbName == (CommonFields.Microbiology.BetaLactamase ?? "") ||
                dbName == (CommonFields.Microbiology.ESBL ?? "") ||
                dbName == (CommonFields.Microbiology.InducibleClindamycinResistance ?? "") ||
                dbName == (CommonFields.Microbiology.MRSA ?? "") ||
                dbName == (CommonFields.Microbiology.VRE ?? "") ||
                dbName == (CommonFields.Microbiology.MrsaScreeningTest ?? "") ||
                dbName == (CommonFields.Microbiology.TestMethod ?? "") ||
                dbName == (CommonFields.Microbiology.CarbapenemResistance ?? "") ||
                dbName == (CommonFields.Microbiology.BLNAR ?? "") ||
                dbName == (CommonFields.Microbiology.AmpC ?? "") ||
                dbName == (CommonFields.Microbiology.TestGuideline ?? ""))
            {
                // Every option stays off for these fields.
                loc_ShowCodeList = false;
                loc_ShowCodeDict = false;
                loc_ShowFreeSetup = false;
            }
            else if (dbName == (CommonFields.Microbiology.Organism ?? "") ||
                     dbName == (CommonFields.Specimen.SpecimenType ?? "") ||
                     dbName == (CommonFields.Hidden.Origin ?? "") ||
                     dbName == (CommonFields.Location.Department ?? ""))
            {
                // These fields get a dictionary but no code list and no free setup.
                loc_ShowCodeList = false;
                loc_ShowCodeDict = true;
                loc_ShowFreeSetup = false;
            }
            else if (dbName == (CommonFields.Location.Ward ?? ""))
            {
                // Ward is the only field here that gets both the code list and the dictionary.
                loc_ShowCodeList = true;
                loc_ShowCodeDict = true;
                loc_ShowFreeSetup = false;
            }
            else
            {
                // Any other field always gets a code list. It gets a dictionary only if its code
                // list has a type, and free setup only with the X_ prefix. Example: "X_ABC" gives
                // Left "X_", which is true, and "XABC" gives "XA", which is false.
                loc_ShowCodeList = true;
                loc_ShowCodeDict = Conversions.ToBoolean(!string.IsNullOrEmpty(loc_ImportExportField.ExportField.CodeList.DictListType));
                loc_ShowFreeSetup = Strings.Left(loc_ImportExportField.ExportField.dbName, 2) == "X_";
            }

            // An unrecognised list type leaves the label as it was.
            string dictListType = loc_ImportExportField.ExportField.CodeList.DictListType ?? "";
            if (dictListType == "TABLE")
            {
                _lblCodeListType_0.Text = Resources.Table;
            }
            else if (dictListType == "FILE")
            {
                // FILE shows only the file name, not the path.
                _lblCodeListType_0.Text = loc_ImportExportField.ExportField.CodeList.DictFileName;
            }
            else if (dictListType == "")
            {
                _lblCodeListType_0.Text = Resources.None;
            }

            // initialize codedictionary to codeList settings
            if (!string.IsNullOrEmpty(loc_ImportExportField.ExportField.CodeList.DictListType) && string.IsNullOrEmpty(loc_ImportExportField.ExportField.CodeDictionary.DictListType))
            {
                // Selecting a field whose code list has a type but whose dictionary has none
                // copies the type here and changes the global array. On later selections the
                // dictionary type is no longer empty, so this block runs only once per field.
                loc_ShowCodeDict = true;
                loc_ImportExportField.ExportField.CodeDictionary.DictListType = loc_ImportExportField.ExportField.CodeList.DictListType;
                // Only FILE dictionaries get the defaults below; any other type, such as TABLE,
                // has only its type copied.
                if (loc_ImportExportField.ExportField.CodeDictionary.DictListType == "FILE")
                {
                    if (string.IsNullOrEmpty(loc_ImportExportField.ExportField.CodeDictionary.DictFilePath))
                    {
                        // Each default below fills only an empty or unset value, so values set
                        // earlier are kept.
                        loc_ImportExportField.ExportField.CodeDictionary.DictFilePath = Globals.ApplicationPath;
                    }

                    if (string.IsNullOrEmpty(loc_ImportExportField.ExportField.CodeDictionary.DictFileName))
                    {
                        string fileExtension = ".txt";
                        // Example: dbName "X_ABC" with laboratory code "LAB" gives
                        // "CodeDict_X_ABC_LAB.txt".
                        loc_ImportExportField.ExportField.CodeDictionary.DictFileName = string.Format(
                            "CodeDict_{0}_{1}{2}",
                            loc_ImportExportField.ExportField.dbName,
                            Globals.BaclinkConfig.LaboratoryCode,
                            fileExtension);
                    }

                    // A field number of zero or less counts as unset and is taken from the code
                    // list.
                    if (loc_ImportExportField.ExportField.CodeDictionary.DictFieldNumber <= 0)
                    {
                        loc_ImportExportField.ExportField.CodeDictionary.DictFieldNumber = loc_ImportExportField.ExportField.CodeList.DictFieldNumber;
                    }

                    if (string.IsNullOrEmpty(loc_ImportExportField.ExportField.CodeDictionary.DictFileFormat))
                    {
                        // The delimiter is set only together with the format, so an existing
                        // format keeps its own delimiter.
                        loc_ImportExportField.ExportField.CodeDictionary.DictFileFormat = DictionaryFileFormats.Text_Tab;
                        loc_ImportExportField.ExportField.CodeDictionary.DictFieldDelimiter = '\t';
                    }

                    if (string.IsNullOrEmpty(loc_ImportExportField.ExportField.CodeDictionary.DictFieldNameCalnevioCode))
                    {
                        // The maximum length comes from the code list together with the header
                        // name, and only when the header name was empty.
                        loc_ImportExportField.ExportField.CodeDictionary.DictFieldNameCalnevioCode = "CALNEVIO code";
                        loc_ImportExportField.ExportField.CodeDictionary.DictFieldNameCalnevioCodeMaxLength = loc_ImportExportField.ExportField.CodeList.DictFieldNameCalnevioCodeMaxLength;
                    }

                    if (string.IsNullOrEmpty(loc_ImportExportField.ExportField.CodeDictionary.DictFieldNameLocalCode))
                    {
                        loc_ImportExportField.ExportField.CodeDictionary.DictFieldNameLocalCode = "Local code";
                    }

                    if (string.IsNullOrEmpty(loc_ImportExportField.ExportField.CodeDictionary.DictFieldNameDescription))
                    {
                        loc_ImportExportField.ExportField.CodeDictionary.DictFieldNameDescription = "Description";
                    }
                }

                var formMode = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
                var tempCodeList = new DictionaryInfoEntry[1];
                // This is called only in the same pass that fills the defaults, with the field's
                // name, its new dictionary settings and a one-element entry array.
                CodeFileLibrary.SaveUserCodesToTempFile(formMode, Globals.BacLinkFields, loc_ImportExportField.ExportField.dbName, loc_ImportExportField.ExportField.CodeDictionary, tempCodeList);
            }

            // Read again because the block above may have just filled CodeDictionary.DictListType.
            dictListType = loc_ImportExportField.ExportField.CodeDictionary.DictListType ?? "";
            if (dictListType == "TABLE")
            {
                _lblCodeListType_1.Text = Resources.Table;
            }
            else if (dictListType == "FILE")
            {
                _lblCodeListType_1.Text = loc_ImportExportField.ExportField.CodeDictionary.DictFileName;
            }
            else if (dictListType == "")
            {
                _lblCodeListType_1.Text = Resources.None;
            }

        }

        // A stored "TODAY" maps to the last combo entry, matching cmbDateFormats_Leave.
        lblDateFormat.Visible = loc_ImportExportField.ExportField.dbType == "DATE";
        cmbDateFormats.Visible = loc_ImportExportField.ExportField.dbType == "DATE";
        if (loc_ImportExportField.ImportField.DateField.DateFormat == "TODAY")
        {
            // Setting SelectedIndex or Text from code does not raise Leave, so
            // cmbDateFormats_Leave does not run again here.
            cmbDateFormats.SelectedIndex = cmbDateFormats.Items.Count - 1;
        }
        else
        {
            cmbDateFormats.Text = loc_ImportExportField.ImportField.DateField.DateFormat;
        }

        _chkFieldOptions_0.Checked = loc_ImportExportField.ImportField.IncludeInExport;
        _chkFieldOptions_1.Checked = loc_ImportExportField.ImportField.IncludeInDisplay;
        // Export and display cannot be switched for TestMethod and TestGuideline.
        _chkFieldOptions_0.Enabled = (Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbName ?? "") != (CommonFields.Microbiology.TestMethod ?? "") && (Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbName ?? "") != (CommonFields.Microbiology.TestGuideline ?? "");
        _chkFieldOptions_1.Enabled = (Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbName ?? "") != (CommonFields.Microbiology.TestMethod ?? "") && (Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbName ?? "") != (CommonFields.Microbiology.TestGuideline ?? "");
        // Both flags are assigned on every branch above before they are used here.
        cmdCodeList.Enabled = loc_ShowCodeList;
        cmdCodeDict.Enabled = loc_ShowCodeDict;

        // ' show appropriate config fields
        lblFieldDescription.Visible = !loc_ShowFreeSetup;
        lblFieldName.Visible = !loc_ShowFreeSetup;
        // Fields in PartiallyConfigurableStandardFields get an editable length without free setup.
        // Example: such a field without the X_ prefix shows labels for description, name and type,
        // plus the length text box.
        lblFieldLength.Visible = !loc_ShowFreeSetup && !CommonFields.PartiallyConfigurableStandardFields.Contains(Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbName);
        lblFieldType.Visible = !loc_ShowFreeSetup;
        txtFieldDescription.Visible = loc_ShowFreeSetup;
        txtFieldName.Visible = loc_ShowFreeSetup;
        txtFieldLength.Visible = loc_ShowFreeSetup || CommonFields.PartiallyConfigurableStandardFields.Contains(Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbName);
        // This runs after the type combo's handler, so its settings for the length box are the
        // ones that last.
        cmbFieldType.Visible = loc_ShowFreeSetup;
    }

    /// <summary>
    /// Enter commits the description at once. Double quotes become apostrophes. Empty text reverts
    /// to the stored description. List row m_CurrentFieldNumber - 1 is updated to match. Unlike
    /// Leave, this does not set CalnevioDescription.
    /// </summary>
    private void txtFieldDescription_KeyPress(object eventSender, System.Windows.Forms.KeyPressEventArgs eventArgs)
    {
        // Keys.Return is 13, the code of the character typed by the Enter key.
        int KeyAscii = Strings.Asc(eventArgs.KeyChar);
        if (KeyAscii == (int)Keys.Return)
        {
            var loc_TextBox = txtFieldDescription;
            // Example: Ward "A" becomes Ward 'A'.
            loc_TextBox.Text = loc_TextBox.Text.Replace("\"", "'");
            if (!string.IsNullOrEmpty(loc_TextBox.Text))
            {
                // Stored as typed. The revert branch shows the translated display text instead.
                Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.Description = loc_TextBox.Text;
            }
            else
            {
                loc_TextBox.Text = DynamicTranslator.DataField(Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.Description);
            }

            // Row m_CurrentFieldNumber - 1 undoes the + 1 applied in UpdateCodeDescriptors.
            lstLocalDataFields.Items[m_CurrentFieldNumber - 1] = loc_TextBox.Text;
        }
        
        // KeyAscii is not changed above, so the key passes through. Handled is set only for a
        // character code of 0.
        eventArgs.KeyChar = Strings.Chr(KeyAscii);
        if (KeyAscii == 0)
        {
            eventArgs.Handled = true;
        }
    }

    /// <summary>
    /// Non-empty text updates both the export description and the import CalnevioDescription. Empty
    /// text reverts to the stored value.
    /// </summary>
    private void txtFieldDescription_Leave(object eventSender, EventArgs eventArgs)
    {
        var loc_TextBox = txtFieldDescription;
        // Unlike KeyPress, this does not swap double quotes; they are already swapped if the user
        // pressed Enter first.
        if (!string.IsNullOrEmpty(loc_TextBox.Text))
        {
            Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.Description = loc_TextBox.Text;
            Globals.BacLinkFields[m_CurrentFieldNumber].ImportField.CalnevioDescription = loc_TextBox.Text;
        }
        else
        {
            loc_TextBox.Text = DynamicTranslator.DataField(Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.Description);
        }

        // The row is updated on both branches, so after a revert it shows the translated stored
        // description.
        lstLocalDataFields.Items[m_CurrentFieldNumber - 1] = loc_TextBox.Text;
    }

    private void txtFieldLength_Enter(object eventSender, EventArgs eventArgs)
    {
        // Select numbers
        txtFieldLength.SelectionStart = 0;
        // Example: "10" gets SelectionLength 2, so typing replaces the whole value.
        txtFieldLength.SelectionLength = Strings.Len(txtFieldLength.Text);
    }

    /// <summary>
    /// Val reads only the leading number, and the sign is dropped. Examples: "-12" gives 12,
    /// "12abc" gives 12, "abc" or "" gives the default 10, and "300" gives 255 with a message.
    /// "0.4" is neither 0 nor at least 1, so it also gives 255 with a message. Values in range are
    /// rounded to even: "2.5" gives 2.
    /// </summary>
    private void txtFieldLength_Validating(object eventSender, System.ComponentModel.CancelEventArgs eventArgs)
    {
        try
        {
            // The ref local writes dbLength straight into the global array element.
            ref TorroTec.DataField loc_DataField = ref Globals.BacLinkFields[m_CurrentFieldNumber].ExportField;
            double loc_InputValue = Math.Abs(Conversion.Val(txtFieldLength.Text));
            // Text without a leading number gives 0 from Val and gets the default length.
            if (loc_InputValue == 0d)
            {
                loc_DataField.dbLength = 10;
            }
            else if (1d <= loc_InputValue && loc_InputValue <= 255d)
            {
                // Example: "254.6" rounds to 255. "255.4" is above 255, so it takes the else
                // branch and gives 255 with a message.
                loc_DataField.dbLength = (int)Math.Round(Math.Abs(Conversion.Val(txtFieldLength.Text)));
            }
            else
            {
                _ = Interaction.MsgBox(Resources.TheMaximumLengthIs255Characters);
                loc_DataField.dbLength = 255;
                // Focus returns to the box so the user can correct the clamped value.
                txtFieldLength.Focus();
            }

            // Shows the stored value in the current culture. Example: "12abc" becomes "12".
            txtFieldLength.Text = loc_DataField.dbLength.ToString(CultureInfo.CurrentCulture);
            return;
        }
        catch (Exception ex)
        {
            bool userDialog = false;
            MainModule.SystemErrorHandler(ex, "txtFieldLength_Validating", "frmConfigFieldsList", false, ref userDialog);
            // Validation is cancelled only when the error handler reports a user dialog.
            eventArgs.Cancel = userDialog;
        }
    }

    /// <summary>
    /// Double quotes become apostrophes, and the name then passes through ValidateDBaseFieldName.
    /// Empty input keeps the old name. The box always ends up showing the stored name.
    /// </summary>
    private void txtFieldName_Leave(object eventSender, EventArgs eventArgs)
    {
        var loc_TextBox = txtFieldName;
        loc_TextBox.Text = loc_TextBox.Text.Replace("\"", "'");
        if (!string.IsNullOrEmpty(loc_TextBox.Text))
        {
            // The list shows descriptions, so a rename does not change lstLocalDataFields. If the
            // name no longer starts with X_, free setup is hidden the next time
            // UpdateCodeDescriptors loads this field.
            Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbName = modDatabaseRoutines.ValidateDBaseFieldName(loc_TextBox.Text);
        }

        loc_TextBox.Text = Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbName;
    }

    private void cmdCodeList_Click(object sender, EventArgs e)
    {
        try
        {
            // A selection means UpdateCodeDescriptors has set m_CurrentFieldNumber, which the
            // dialog receives as the array index.
            if (lstLocalDataFields.SelectedIndex >= 0)
            {
                // load codelist
                using (var configurationForm = new CodeListDictionaryConfiguration(CodeListDictionaryConfiguration.FormModes.CodeList, m_CurrentFieldNumber))
                {
                    FormHelper.ShowModalChild(this, configurationForm, false);
                }
                // Refreshes the labels and buttons, because the dialog may have changed the list
                // type.
                UpdateCodeDescriptors();
            }
        }
        catch
        {
            bool loc_UserDialog = false;
            MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "cmdCodeList_Click", MODULE_NAME, false, ref loc_UserDialog);
        }
    }

    private void cmdCodeDict_Click(object sender, EventArgs e)
    {
        // Starts as the default value. Only the four branches below replace it, and those are the
        // only ones that use it.
        DictionaryInfo loc_Dictionary = default;
        bool continueConfig = false;
        try
        {
            if (lstLocalDataFields.SelectedIndex >= 0)
            {
                string dbName = Globals.BacLinkFields[m_CurrentFieldNumber].ExportField.dbName ?? "";
                // Ward, specimen type, organism and antibiotic edit the shared dictionaries held
                // in BaclinkConfig. All other fields use the per-field configuration dialog.
                if (dbName == (CommonFields.Location.Ward ?? "") ||
                    dbName == (CommonFields.Specimen.SpecimenType ?? "") ||
                    dbName == (CommonFields.Microbiology.Organism ?? "") ||
                    dbName == "ANTIBIOTIC")
                {
                    if (dbName == (CommonFields.Location.Ward ?? ""))
                    {
                        loc_Dictionary = Globals.BaclinkConfig.LocationDictionary;
                    }
                    else if (dbName == (CommonFields.Specimen.SpecimenType ?? ""))
                    {
                        loc_Dictionary = Globals.BaclinkConfig.SpecimenDictionary;
                    }
                    else if (dbName == (CommonFields.Microbiology.Organism ?? ""))
                    {
                        loc_Dictionary = Globals.BaclinkConfig.OrganismDictionary;
                    }
                    else if (dbName == "ANTIBIOTIC")
                    {
                        loc_Dictionary = Globals.BaclinkConfig.AntibioticDictionary;
                    }

                    // only during config, check if userdictionary exists
                    bool loc_FileCheckOutput1 = false;
                    bool loc_FileCheckOutput2 = false;
                    // Checks the dictionary's path and file name. The two ref flags are filled by
                    // FileExists and not read afterwards.
                    if (!modDatabaseRoutines.FileExists(loc_Dictionary.DictFilePath, loc_Dictionary.DictFileName, ref loc_FileCheckOutput1, ref loc_FileCheckOutput2))
                    {
                        var formMode = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
                        // If the user dictionary file is missing, it is created first. If creation
                        // fails, the handler stops without opening the editor or refreshing.
                        if (!CodeFileLibrary.CreateUserCodeFile(ref loc_Dictionary, ref formMode, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage)))
                        {
                            // Returning here also skips the UpdateCodeDescriptors refresh at the
                            // end.
                            return;
                        }
                    }

                    {
                        // ImportCodesFromFile fills these empty starting values through its ref
                        // parameters.
                        var loc_OldNewCodes = Array.Empty<string>();
                        var loc_OldNewList = Array.Empty<DictionaryInfoEntry>();
                        var formMode = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
                        int loc_OldNewCount = 0;
                        bool loc_QueryContinue = true;

                        // updates codedictionary
                        ImportRoutines.ImportCodesFromFile(formMode, ref loc_Dictionary, ref loc_OldNewCodes, ref loc_OldNewList, ref loc_OldNewCount, ref loc_QueryContinue, ref continueConfig);

                        // only necessary for config, update dynamic translations
                        if (continueConfig)
                        {
                            // Dictionaries are updated only when the import reports that
                            // configuration should continue.
                            ImportRoutines.UpdateDictionaries(ref loc_Dictionary);
                        }

                        // get codedictionary with codelist entries
                        using (var editor = new TorroTec.CodeDictionaryEditor(
                            loc_Dictionary, Globals.TempFiles, Globals.TemporaryFilesPath,
                            Globals.ApplicationCodePath, loc_OldNewCodes.Skip(1).ToArray(),
                            MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode)))
                        {
                            // The editor gets loc_OldNewCodes without its first entry; if the
                            // array is still empty, Skip(1) gives an empty array instead of
                            // failing.
                            FormHelper.ShowModalChild(this, editor, false);
                        }
                    }
                }
                else
                {
                    // Every other field opens the configuration dialog in dictionary mode for the
                    // current array index.
                    using (var configurationForm = new CodeListDictionaryConfiguration(CodeListDictionaryConfiguration.FormModes.CodeDictionary, m_CurrentFieldNumber))
                    {
                        FormHelper.ShowModalChild(this, configurationForm, false);
                    }
                }

                // update codedescriptors
                UpdateCodeDescriptors();
            }

            return;
        }
        catch
        {
            bool loc_UserDialog = false;
            MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, "cmdCodeDict_Click", MODULE_NAME, false, ref loc_UserDialog);
        }
    }

    /// <summary>
    /// Also fires when UpdateCodeDescriptors loads a field, which writes the same value back.
    /// </summary>
    private void ChkFieldOptions_0_CheckedChanged(object sender, EventArgs e)
    {
        ref Type_ImportNormalFields importField = ref Globals.BacLinkFields[m_CurrentFieldNumber].ImportField;
        // Only Checked counts as true, so an indeterminate state stores false.
        importField.IncludeInExport = _chkFieldOptions_0.CheckState == CheckState.Checked;
    }

    private void ChkFieldOptions_1_CheckedChanged(object sender, EventArgs e)
    {
        ref Type_ImportNormalFields importField = ref Globals.BacLinkFields[m_CurrentFieldNumber].ImportField;
        // Same rule as the export option: only Checked stores true.
        importField.IncludeInDisplay = _chkFieldOptions_1.CheckState == CheckState.Checked;
    }
}
