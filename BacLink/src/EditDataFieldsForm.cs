/*
 * Lets the user review and edit the export field definitions held in the shared
 * Globals.BacLinkFields array, which is indexed from 1 so that list row i shows field i + 1. Load
 * fills the date-format and type combos and then rebuilds the list. Each selection change calls
 * UpdateCodeDescriptors, which records the field in _currentFieldNumber and copies its values into
 * the editor controls. Every edit handler writes straight back into the array element at
 * _currentFieldNumber as its control loses focus, validates or changes, so closing the form stores
 * nothing further. The code list and dictionary buttons open child dialogs and then reload the
 * editor, and the move buttons swap neighbouring array elements together with their list rows
 * while the TestMethod and TestGuideline fields stay fixed.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ExcelDataReader;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace BacLink
{
    /// <summary>
    /// Form built on FormTemplate; its ApplyTranslations override replaces the designer captions
    /// with localised resource strings.
    /// </summary>
    [DesignerGenerated()]
    internal class EditDataFieldsForm : FormTemplate
    {
        /// <summary>
        /// Container created in InitializeComponent that owns ToolTip1; Dispose releases it only
        /// when called with Disposing true.
        /// </summary>
        private IContainer components;
        public Button cmdCodeDict;
        /// <summary>
        /// Mirrors the field's ImportField.IncludeInExport flag: UpdateCodeDescriptors sets it from
        /// the record and its CheckedChanged handler writes it back.
        /// </summary>
        public CheckBox _chkFieldOptions_0;
        /// <summary>
        /// Mirrors ImportField.IncludeInDisplay in the same way as the export check box above.
        /// </summary>
        public CheckBox _chkFieldOptions_1;
        /// <summary>
        /// Editable date-format combo whose last item stands for the TODAY keyword, so the selected
        /// index, not the shown text, decides what is stored for that entry.
        /// </summary>
        public ComboBox cmbDateFormats;
        /// <summary>
        /// Shown for editable or partially configurable fields; its Validating handler turns any
        /// input into a stored length between 1 and 255.
        /// </summary>
        public TextBox txtFieldLength;
        public ComboBox cmbFieldType;
        public TextBox txtFieldName;
        public TextBox txtFieldDescription;
        public Button cmdCodeList;
        /// <summary>
        /// Shows where the field's code dictionary comes from: the Table caption, the dictionary
        /// file name, or None.
        /// </summary>
        public Label _lblCodeListType_1;
        /// <summary>
        /// Shows the field's code list source the same way, or the Date caption when the field is a
        /// date.
        /// </summary>
        public Label _lblCodeListType_0;
        public Label lblDateFormat;
        /// <summary>
        /// lblFieldType, lblFieldDescription, lblFieldLength and lblFieldName are read-only
        /// counterparts of the editing controls, shown in their place when the selected field is
        /// not editable.
        /// </summary>
        public Label lblFieldType;
        public Label lblFieldDescription;
        public Label lblFieldLength;
        public Label lblFieldName;
        /// <summary>
        /// The _Label1_ labels are fixed captions whose text comes only from the designer and
        /// ApplyTranslations.
        /// </summary>
        public Label _Label1_5;
        public Label _Label1_2;
        public Label _Label1_4;
        public Label _Label1_3;
        public GroupBox fraFieldLabels;
        public Button ModifyListButton;
        public Button cmdPrintFields;
        /// <summary>
        /// Row i of this list is Globals.BacLinkFields[i + 1]; each row's text is the translated
        /// export description.
        /// </summary>
        public ListBox lstLocalDataFields;
        public Button cmdMoveDown;
        public Button cmdMoveUp;
        public GroupBox fraLocalDataFields;
        public Button cmdAction;
        public Label _Label1_7;
        public Label _Label1_1;
        public Label _Label1_0;
        public ToolTip ToolTip1;
        /// <summary>
        /// 1-based index into Globals.BacLinkFields of the field being edited. It starts at 0, the
        /// slot the list never shows, is set only by UpdateCodeDescriptors, and is read by every
        /// edit handler.
        /// </summary>
        private int _currentFieldNumber;

        /// <summary>
        /// Only builds the controls; the field data is read later by the Load handler.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        public EditDataFieldsForm()
        {
            InitializeComponent();
        }

        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool Disposing)
        {
            // components is null only if InitializeComponent never ran; disposing it also disposes
            // the tooltip it owns.
            if (Disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(Disposing);
        }

        /// <summary>
        /// Creates and lays out all controls and wires each event handler as its control is
        /// created. cmdCodeList and cmdPrintFields start disabled, and the Load handler is attached
        /// last, just before layout resumes.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            components = new Container();
            fraFieldLabels = new GroupBox();
            cmdCodeDict = new Button();
            cmdCodeDict.Click += cmdCodeDict_Click;
            _chkFieldOptions_0 = new CheckBox();
            _chkFieldOptions_0.CheckedChanged += ChkFieldOptions_0_CheckedChanged;
            _chkFieldOptions_1 = new CheckBox();
            _chkFieldOptions_1.CheckedChanged += ChkFieldOptions_1_CheckedChanged;
            cmbDateFormats = new ComboBox();
            cmbDateFormats.Leave += cmbDateFormats_Leave;
            txtFieldLength = new TextBox();
            txtFieldLength.Enter += txtFieldLength_Enter;
            txtFieldLength.Validating += txtFieldLength_Validating;
            cmbFieldType = new ComboBox();
            cmbFieldType.SelectedIndexChanged += cmbFieldType_SelectedIndexChanged;
            txtFieldName = new TextBox();
            txtFieldName.Leave += txtFieldName_Leave;
            txtFieldDescription = new TextBox();
            txtFieldDescription.KeyPress += txtFieldDescription_KeyPress;
            txtFieldDescription.Leave += txtFieldDescription_Leave;
            cmdCodeList = new Button();
            cmdCodeList.Click += cmdCodeList_Click;
            _lblCodeListType_1 = new Label();
            _lblCodeListType_0 = new Label();
            lblDateFormat = new Label();
            lblFieldType = new Label();
            lblFieldDescription = new Label();
            lblFieldLength = new Label();
            lblFieldName = new Label();
            _Label1_5 = new Label();
            _Label1_2 = new Label();
            _Label1_4 = new Label();
            _Label1_3 = new Label();
            fraLocalDataFields = new GroupBox();
            ModifyListButton = new Button();
            ModifyListButton.Click += ModifyListButton_Click;
            cmdPrintFields = new Button();
            cmdPrintFields.Click += cmdPrintFields_Click;
            lstLocalDataFields = new ListBox();
            lstLocalDataFields.SelectedIndexChanged += lstLocalDataFields_SelectedIndexChanged;
            cmdMoveDown = new Button();
            cmdMoveDown.Click += cmdMoveDown_Click;
            cmdMoveUp = new Button();
            cmdMoveUp.Click += cmdMoveUp_Click;
            cmdAction = new Button();
            cmdAction.Click += cmdAction_Click;
            _Label1_7 = new Label();
            _Label1_1 = new Label();
            _Label1_0 = new Label();
            ToolTip1 = new ToolTip(components);
            fraFieldLabels.SuspendLayout();
            fraLocalDataFields.SuspendLayout();
            SuspendLayout();
            //
            // fraFieldLabels
            //
            fraFieldLabels.BackColor = SystemColors.Control;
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
            fraFieldLabels.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            fraFieldLabels.ForeColor = SystemColors.ControlText;
            fraFieldLabels.Location = new Point(430, 87);
            fraFieldLabels.Name = "fraFieldLabels";
            fraFieldLabels.Padding = new Padding(0);
            fraFieldLabels.RightToLeft = RightToLeft.No;
            fraFieldLabels.Size = new Size(348, 420);
            fraFieldLabels.TabIndex = 5;
            fraFieldLabels.TabStop = false;
            //
            // cmdCodeDict
            //
            cmdCodeDict.BackColor = SystemColors.Control;
            cmdCodeDict.Cursor = Cursors.Default;
            cmdCodeDict.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            cmdCodeDict.ForeColor = SystemColors.ControlText;
            cmdCodeDict.Location = new Point(14, 207);
            cmdCodeDict.Name = "cmdCodeDict";
            cmdCodeDict.RightToLeft = RightToLeft.No;
            cmdCodeDict.Size = new Size(198, 32);
            cmdCodeDict.TabIndex = 28;
            cmdCodeDict.Text = "Code &dictionary";
            cmdCodeDict.UseVisualStyleBackColor = true;
            //
            // _chkFieldOptions_0
            //
            _chkFieldOptions_0.BackColor = SystemColors.Control;
            _chkFieldOptions_0.Cursor = Cursors.Default;
            _chkFieldOptions_0.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _chkFieldOptions_0.ForeColor = SystemColors.ControlText;
            _chkFieldOptions_0.Location = new Point(14, 273);
            _chkFieldOptions_0.Name = "_chkFieldOptions_0";
            _chkFieldOptions_0.RightToLeft = RightToLeft.No;
            _chkFieldOptions_0.Size = new Size(285, 22);
            _chkFieldOptions_0.TabIndex = 27;
            _chkFieldOptions_0.Text = "Export to new file";
            _chkFieldOptions_0.UseVisualStyleBackColor = true;
            //
            // _chkFieldOptions_1
            //
            _chkFieldOptions_1.BackColor = SystemColors.Control;
            _chkFieldOptions_1.Cursor = Cursors.Default;
            _chkFieldOptions_1.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _chkFieldOptions_1.ForeColor = SystemColors.ControlText;
            _chkFieldOptions_1.Location = new Point(14, 298);
            _chkFieldOptions_1.Name = "_chkFieldOptions_1";
            _chkFieldOptions_1.RightToLeft = RightToLeft.No;
            _chkFieldOptions_1.Size = new Size(285, 22);
            _chkFieldOptions_1.TabIndex = 26;
            _chkFieldOptions_1.Text = "Display in field list";
            _chkFieldOptions_1.UseVisualStyleBackColor = true;
            //
            // cmbDateFormats
            //
            cmbDateFormats.BackColor = SystemColors.Window;
            cmbDateFormats.Cursor = Cursors.Default;
            cmbDateFormats.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            cmbDateFormats.ForeColor = SystemColors.WindowText;
            cmbDateFormats.Location = new Point(110, 117);
            cmbDateFormats.Name = "cmbDateFormats";
            cmbDateFormats.RightToLeft = RightToLeft.No;
            cmbDateFormats.Size = new Size(142, 22);
            cmbDateFormats.TabIndex = 24;
            cmbDateFormats.Text = "cmbDateFormats";
            //
            // txtFieldLength
            //
            txtFieldLength.AcceptsReturn = true;
            txtFieldLength.BackColor = SystemColors.Window;
            txtFieldLength.Cursor = Cursors.IBeam;
            txtFieldLength.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            txtFieldLength.ForeColor = SystemColors.WindowText;
            txtFieldLength.Location = new Point(110, 93);
            txtFieldLength.MaxLength = 0;
            txtFieldLength.Name = "txtFieldLength";
            txtFieldLength.RightToLeft = RightToLeft.No;
            txtFieldLength.Size = new Size(132, 20);
            txtFieldLength.TabIndex = 10;
            txtFieldLength.Text = "txtFieldLength";
            //
            // cmbFieldType
            //
            cmbFieldType.BackColor = SystemColors.Window;
            cmbFieldType.Cursor = Cursors.Default;
            cmbFieldType.DropDownStyle = ComboBoxStyle.DropDownList;
            cmbFieldType.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            cmbFieldType.ForeColor = SystemColors.WindowText;
            cmbFieldType.Location = new Point(110, 68);
            cmbFieldType.Name = "cmbFieldType";
            cmbFieldType.RightToLeft = RightToLeft.No;
            cmbFieldType.Size = new Size(182, 22);
            cmbFieldType.TabIndex = 11;
            //
            // txtFieldName
            //
            txtFieldName.AcceptsReturn = true;
            txtFieldName.BackColor = SystemColors.Window;
            txtFieldName.Cursor = Cursors.IBeam;
            txtFieldName.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            txtFieldName.ForeColor = SystemColors.WindowText;
            txtFieldName.Location = new Point(110, 47);
            txtFieldName.MaxLength = 0;
            txtFieldName.Name = "txtFieldName";
            txtFieldName.RightToLeft = RightToLeft.No;
            txtFieldName.Size = new Size(182, 20);
            txtFieldName.TabIndex = 13;
            txtFieldName.Text = "txtFieldName";
            //
            // txtFieldDescription
            //
            txtFieldDescription.AcceptsReturn = true;
            txtFieldDescription.BackColor = SystemColors.Window;
            txtFieldDescription.Cursor = Cursors.IBeam;
            txtFieldDescription.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            txtFieldDescription.ForeColor = SystemColors.WindowText;
            txtFieldDescription.Location = new Point(110, 24);
            txtFieldDescription.MaxLength = 0;
            txtFieldDescription.Name = "txtFieldDescription";
            txtFieldDescription.RightToLeft = RightToLeft.No;
            txtFieldDescription.Size = new Size(182, 20);
            txtFieldDescription.TabIndex = 12;
            txtFieldDescription.Text = "txtFieldDescription";
            //
            // cmdCodeList
            //
            cmdCodeList.BackColor = SystemColors.Control;
            cmdCodeList.Cursor = Cursors.Default;
            cmdCodeList.Enabled = false;
            cmdCodeList.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            cmdCodeList.ForeColor = SystemColors.ControlText;
            cmdCodeList.Location = new Point(14, 163);
            cmdCodeList.Name = "cmdCodeList";
            cmdCodeList.RightToLeft = RightToLeft.No;
            cmdCodeList.Size = new Size(198, 32);
            cmdCodeList.TabIndex = 14;
            cmdCodeList.Text = "Code &list";
            cmdCodeList.UseVisualStyleBackColor = true;
            //
            // _lblCodeListType_1
            //
            _lblCodeListType_1.BackColor = SystemColors.Control;
            _lblCodeListType_1.Cursor = Cursors.Default;
            _lblCodeListType_1.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _lblCodeListType_1.ForeColor = SystemColors.ControlText;
            _lblCodeListType_1.Location = new Point(218, 210);
            _lblCodeListType_1.Name = "_lblCodeListType_1";
            _lblCodeListType_1.RightToLeft = RightToLeft.No;
            _lblCodeListType_1.Size = new Size(120, 22);
            _lblCodeListType_1.TabIndex = 30;
            _lblCodeListType_1.Text = "None";
            //
            // _lblCodeListType_0
            //
            _lblCodeListType_0.BackColor = SystemColors.Control;
            _lblCodeListType_0.Cursor = Cursors.Default;
            _lblCodeListType_0.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _lblCodeListType_0.ForeColor = SystemColors.ControlText;
            _lblCodeListType_0.Location = new Point(218, 168);
            _lblCodeListType_0.Name = "_lblCodeListType_0";
            _lblCodeListType_0.RightToLeft = RightToLeft.No;
            _lblCodeListType_0.Size = new Size(120, 22);
            _lblCodeListType_0.TabIndex = 29;
            _lblCodeListType_0.Text = "None";
            //
            // lblDateFormat
            //
            lblDateFormat.BackColor = SystemColors.Control;
            lblDateFormat.Cursor = Cursors.Default;
            lblDateFormat.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblDateFormat.ForeColor = SystemColors.ControlText;
            lblDateFormat.Location = new Point(12, 120);
            lblDateFormat.Name = "lblDateFormat";
            lblDateFormat.RightToLeft = RightToLeft.No;
            lblDateFormat.Size = new Size(152, 22);
            lblDateFormat.TabIndex = 25;
            lblDateFormat.Text = "Date format";
            //
            // lblFieldType
            //
            lblFieldType.BackColor = SystemColors.Control;
            lblFieldType.Cursor = Cursors.Default;
            lblFieldType.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblFieldType.ForeColor = SystemColors.ControlText;
            lblFieldType.Location = new Point(85, 70);
            lblFieldType.Name = "lblFieldType";
            lblFieldType.RightToLeft = RightToLeft.No;
            lblFieldType.Size = new Size(152, 22);
            lblFieldType.TabIndex = 22;
            lblFieldType.Text = "Type";
            //
            // lblFieldDescription
            //
            lblFieldDescription.BackColor = SystemColors.Control;
            lblFieldDescription.Cursor = Cursors.Default;
            lblFieldDescription.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblFieldDescription.ForeColor = SystemColors.ControlText;
            lblFieldDescription.Location = new Point(87, 27);
            lblFieldDescription.Name = "lblFieldDescription";
            lblFieldDescription.RightToLeft = RightToLeft.No;
            lblFieldDescription.Size = new Size(152, 22);
            lblFieldDescription.TabIndex = 19;
            lblFieldDescription.Text = "Description";
            //
            // lblFieldLength
            //
            lblFieldLength.BackColor = SystemColors.Control;
            lblFieldLength.Cursor = Cursors.Default;
            lblFieldLength.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblFieldLength.ForeColor = SystemColors.ControlText;
            lblFieldLength.Location = new Point(87, 93);
            lblFieldLength.Name = "lblFieldLength";
            lblFieldLength.RightToLeft = RightToLeft.No;
            lblFieldLength.Size = new Size(152, 22);
            lblFieldLength.TabIndex = 21;
            lblFieldLength.Text = "Length";
            //
            // lblFieldName
            //
            lblFieldName.BackColor = SystemColors.Control;
            lblFieldName.Cursor = Cursors.Default;
            lblFieldName.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblFieldName.ForeColor = SystemColors.ControlText;
            lblFieldName.Location = new Point(87, 50);
            lblFieldName.Name = "lblFieldName";
            lblFieldName.RightToLeft = RightToLeft.No;
            lblFieldName.Size = new Size(152, 22);
            lblFieldName.TabIndex = 20;
            lblFieldName.Text = "Name";
            //
            // _Label1_5
            //
            _Label1_5.BackColor = SystemColors.Control;
            _Label1_5.Cursor = Cursors.Default;
            _Label1_5.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _Label1_5.ForeColor = SystemColors.ControlText;
            _Label1_5.Location = new Point(12, 95);
            _Label1_5.Name = "_Label1_5";
            _Label1_5.RightToLeft = RightToLeft.No;
            _Label1_5.Size = new Size(152, 22);
            _Label1_5.TabIndex = 9;
            _Label1_5.Text = "Length";
            //
            // _Label1_2
            //
            _Label1_2.BackColor = SystemColors.Control;
            _Label1_2.Cursor = Cursors.Default;
            _Label1_2.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _Label1_2.ForeColor = SystemColors.ControlText;
            _Label1_2.Location = new Point(12, 49);
            _Label1_2.Name = "_Label1_2";
            _Label1_2.RightToLeft = RightToLeft.No;
            _Label1_2.Size = new Size(154, 22);
            _Label1_2.TabIndex = 8;
            _Label1_2.Text = "Name";
            //
            // _Label1_4
            //
            _Label1_4.BackColor = SystemColors.Control;
            _Label1_4.Cursor = Cursors.Default;
            _Label1_4.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _Label1_4.ForeColor = SystemColors.ControlText;
            _Label1_4.Location = new Point(12, 72);
            _Label1_4.Name = "_Label1_4";
            _Label1_4.RightToLeft = RightToLeft.No;
            _Label1_4.Size = new Size(152, 22);
            _Label1_4.TabIndex = 7;
            _Label1_4.Text = "Type";
            //
            // _Label1_3
            //
            _Label1_3.BackColor = SystemColors.Control;
            _Label1_3.Cursor = Cursors.Default;
            _Label1_3.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _Label1_3.ForeColor = SystemColors.ControlText;
            _Label1_3.Location = new Point(12, 27);
            _Label1_3.Name = "_Label1_3";
            _Label1_3.RightToLeft = RightToLeft.No;
            _Label1_3.Size = new Size(152, 22);
            _Label1_3.TabIndex = 6;
            _Label1_3.Text = "Description";
            //
            // fraLocalDataFields
            //
            fraLocalDataFields.BackColor = SystemColors.Control;
            fraLocalDataFields.Controls.Add(ModifyListButton);
            fraLocalDataFields.Controls.Add(cmdPrintFields);
            fraLocalDataFields.Controls.Add(lstLocalDataFields);
            fraLocalDataFields.Controls.Add(cmdMoveDown);
            fraLocalDataFields.Controls.Add(cmdMoveUp);
            fraLocalDataFields.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            fraLocalDataFields.ForeColor = SystemColors.ControlText;
            fraLocalDataFields.Location = new Point(10, 87);
            fraLocalDataFields.Name = "fraLocalDataFields";
            fraLocalDataFields.Padding = new Padding(0);
            fraLocalDataFields.RightToLeft = RightToLeft.No;
            fraLocalDataFields.Size = new Size(413, 420);
            fraLocalDataFields.TabIndex = 0;
            fraLocalDataFields.TabStop = false;
            fraLocalDataFields.Text = "Data fields in the &new file";
            //
            // ModifyListButton
            //
            ModifyListButton.BackColor = SystemColors.Control;
            ModifyListButton.Cursor = Cursors.Default;
            ModifyListButton.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            ModifyListButton.ForeColor = SystemColors.ControlText;
            ModifyListButton.Location = new Point(243, 25);
            ModifyListButton.Name = "ModifyListButton";
            ModifyListButton.RightToLeft = RightToLeft.No;
            ModifyListButton.Size = new Size(163, 32);
            ModifyListButton.TabIndex = 16;
            ModifyListButton.Text = "Modify list";
            ModifyListButton.UseVisualStyleBackColor = true;
            //
            // cmdPrintFields
            //
            cmdPrintFields.BackColor = SystemColors.Control;
            cmdPrintFields.Cursor = Cursors.Default;
            cmdPrintFields.Enabled = false;
            cmdPrintFields.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            cmdPrintFields.ForeColor = SystemColors.ControlText;
            cmdPrintFields.Location = new Point(243, 67);
            cmdPrintFields.Name = "cmdPrintFields";
            cmdPrintFields.RightToLeft = RightToLeft.No;
            cmdPrintFields.Size = new Size(163, 32);
            cmdPrintFields.TabIndex = 15;
            cmdPrintFields.Text = "Print";
            cmdPrintFields.UseVisualStyleBackColor = true;
            //
            // lstLocalDataFields
            //
            lstLocalDataFields.BackColor = SystemColors.Window;
            lstLocalDataFields.Cursor = Cursors.Default;
            lstLocalDataFields.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            lstLocalDataFields.ForeColor = SystemColors.WindowText;
            lstLocalDataFields.ItemHeight = 14;
            lstLocalDataFields.Location = new Point(10, 23);
            lstLocalDataFields.Name = "lstLocalDataFields";
            lstLocalDataFields.RightToLeft = RightToLeft.No;
            lstLocalDataFields.Size = new Size(222, 382);
            lstLocalDataFields.TabIndex = 1;
            //
            // cmdMoveDown
            //
            cmdMoveDown.BackColor = SystemColors.Control;
            cmdMoveDown.Cursor = Cursors.Default;
            cmdMoveDown.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            cmdMoveDown.ForeColor = SystemColors.ControlText;
            cmdMoveDown.Location = new Point(243, 185);
            cmdMoveDown.Name = "cmdMoveDown";
            cmdMoveDown.RightToLeft = RightToLeft.No;
            cmdMoveDown.Size = new Size(165, 32);
            cmdMoveDown.TabIndex = 3;
            cmdMoveDown.Text = "Move do&wn";
            cmdMoveDown.UseVisualStyleBackColor = true;
            //
            // cmdMoveUp
            //
            cmdMoveUp.BackColor = SystemColors.Control;
            cmdMoveUp.Cursor = Cursors.Default;
            cmdMoveUp.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            cmdMoveUp.ForeColor = SystemColors.ControlText;
            cmdMoveUp.Location = new Point(243, 142);
            cmdMoveUp.Name = "cmdMoveUp";
            cmdMoveUp.RightToLeft = RightToLeft.No;
            cmdMoveUp.Size = new Size(164, 32);
            cmdMoveUp.TabIndex = 2;
            cmdMoveUp.Text = "Move &up";
            cmdMoveUp.UseVisualStyleBackColor = true;
            //
            // cmdAction
            //
            cmdAction.BackColor = SystemColors.Control;
            cmdAction.Cursor = Cursors.Default;
            cmdAction.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            cmdAction.ForeColor = SystemColors.ControlText;
            cmdAction.Location = new Point(644, 9);
            cmdAction.Name = "cmdAction";
            cmdAction.RightToLeft = RightToLeft.No;
            cmdAction.Size = new Size(127, 32);
            cmdAction.TabIndex = 4;
            cmdAction.Text = "&OK";
            cmdAction.UseVisualStyleBackColor = true;
            //
            // _Label1_7
            //
            _Label1_7.BackColor = SystemColors.Control;
            _Label1_7.Cursor = Cursors.Default;
            _Label1_7.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _Label1_7.ForeColor = SystemColors.ControlText;
            _Label1_7.Location = new Point(19, 35);
            _Label1_7.Name = "_Label1_7";
            _Label1_7.RightToLeft = RightToLeft.No;
            _Label1_7.Size = new Size(502, 22);
            _Label1_7.TabIndex = 23;
            _Label1_7.Text = "Make any necessary changes.";
            //
            // _Label1_1
            //
            _Label1_1.BackColor = SystemColors.Control;
            _Label1_1.Cursor = Cursors.Default;
            _Label1_1.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _Label1_1.ForeColor = SystemColors.ControlText;
            _Label1_1.Location = new Point(19, 59);
            _Label1_1.Name = "_Label1_1";
            _Label1_1.RightToLeft = RightToLeft.No;
            _Label1_1.Size = new Size(500, 23);
            _Label1_1.TabIndex = 18;
            _Label1_1.Text = "If you want to add or remove fields, select 'Modify list'.";
            //
            // _Label1_0
            //
            _Label1_0.BackColor = SystemColors.Control;
            _Label1_0.Cursor = Cursors.Default;
            _Label1_0.Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            _Label1_0.ForeColor = SystemColors.ControlText;
            _Label1_0.Location = new Point(20, 10);
            _Label1_0.Name = "_Label1_0";
            _Label1_0.RightToLeft = RightToLeft.No;
            _Label1_0.Size = new Size(262, 22);
            _Label1_0.TabIndex = 17;
            _Label1_0.Text = "Your data fields appear below.";
            //
            // EditDataFieldsForm
            //
            AutoScaleDimensions = new SizeF(6f, 14f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            ClientSize = new Size(784, 514);
            Controls.Add(fraFieldLabels);
            Controls.Add(fraLocalDataFields);
            Controls.Add(cmdAction);
            Controls.Add(_Label1_7);
            Controls.Add(_Label1_1);
            Controls.Add(_Label1_0);
            Cursor = Cursors.Default;
            Font = new Font("Arial", 8f, FontStyle.Regular, GraphicsUnit.Point, 0);
            FormBorderStyle = FormBorderStyle.Sizable;
            Location = new Point(23, 39);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "EditDataFieldsForm";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Data fields";
            fraFieldLabels.ResumeLayout(false);
            fraFieldLabels.PerformLayout();
            fraLocalDataFields.ResumeLayout(false);
            Load += EditDataFieldsForm_Load;
            ResumeLayout(false);
        }

        /// <summary>
        /// Replaces every designer caption with its localised resource string. Both code source
        /// labels reset to None until UpdateCodeDescriptors next fills them.
        /// </summary>
        protected override void ApplyTranslations()
        {
            cmdCodeDict.Text = Resources.Codedictionary1;
            _chkFieldOptions_0.Text = Resources.ExportToNewFile;
            _chkFieldOptions_1.Text = Resources.DisplayInFieldList;
            cmdCodeList.Text = Resources.CodeList1;
            _lblCodeListType_1.Text = Resources.None;
            _lblCodeListType_0.Text = Resources.None;
            lblDateFormat.Text = Resources.DateFormat;
            lblFieldType.Text = Resources.Type;
            lblFieldDescription.Text = Resources.Description;
            lblFieldLength.Text = Resources.Length;
            lblFieldName.Text = Resources.Name;
            _Label1_5.Text = Resources.Length;
            _Label1_2.Text = Resources.Name;
            _Label1_4.Text = Resources.Type;
            _Label1_3.Text = Resources.Description;
            // The Load handler also assigns this frame caption, using the laboratory name.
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
        /// Rebuilds the list from elements 1 through the upper bound of Globals.BacLinkFields and
        /// selects the first row. That selection fires SelectedIndexChanged and loads field 1 into
        /// the editor.
        /// </summary>
        private void UpdateLocalFieldList()
        {
            ListBox List = lstLocalDataFields;
            // Clearing leaves no selection; if that raises a selection event,
            // UpdateCodeDescriptors returns early on index -1.
            List.Items.Clear();
            // UBound gives Length - 1, so an array of length 6 yields rows for fields 1 to 5, and
            // an array holding only slot 0 yields an empty list.
            int lastFieldNumber = Information.UBound(Globals.BacLinkFields, 1);      // List all the export fields that should be displayed.

            for (int i = 1, loopTo = lastFieldNumber; i <= loopTo; i++)
                List.Items.Add(DynamicTranslator.DataField(Globals.BacLinkFields[i].ExportField.Description));
            // Row 0 is selected only when rows exist, since index 0 would be out of range on an
            // empty list.
            if (lastFieldNumber > 0)
            {
                List.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Checks the date format when focus leaves the combo and stores it on the current field
        /// only if it is valid. An invalid entry shows a message and takes focus back, leaving the
        /// stored format unchanged.
        /// </summary>
        private void cmbDateFormats_Leave(object eventSender, EventArgs eventArgs)
        {
            var FormatChecked = new Type_ImportDate();
            string ImportFormat;
            // The last combo item is the TODAY entry, shown to the user in another form, so the
            // keyword itself is saved rather than its display text.
            if (cmbDateFormats.SelectedIndex == cmbDateFormats.Items.Count - 1)
            {
                ImportFormat = "TODAY";  // We need to save the 'TODAY' key word, not whatever we replaced it with for the user!
            }
            else
            {
                // Any other item, or typed text, is trimmed and used as entered.
                ImportFormat = Strings.Trim(cmbDateFormats.Text);
            }

            bool FormatOK = false;
            // DefineDateFormat parses ImportFormat into FormatChecked, whose ValidFormat flag
            // decides the branch below.
            ImportRoutines.DefineDateFormat(ImportFormat, ref FormatChecked, FormatOK);
            // A ref to the array slot itself, so the write below updates Globals.BacLinkFields
            // directly.
            ref Type_ImportExportFields argField = ref Globals.BacLinkFields[_currentFieldNumber];
            // Writing the text back shows the literal TODAY keyword when the last item was picked,
            // and the trimmed text otherwise.
            cmbDateFormats.Text = ImportFormat;

            if (FormatChecked.ValidFormat)
            {
                argField.ImportField.DateField.DateFormat = ImportFormat;
                // The specimen date and date of birth fields also keep their format in
                // BaclinkConfig, so for those two the format is stored in both places.
                switch (_currentFieldNumber)
                {
                    case var @case when @case == Globals.FieldNumber.SpecimenDate:
                        {
                            Globals.BaclinkConfig.SpecimenDate.DateFormat = ImportFormat;    // For the OGD need this
                            break;
                        }

                    case var case1 when case1 == Globals.FieldNumber.DateOfBirth:
                        {
                            Globals.BaclinkConfig.BirthDate.DateFormat = ImportFormat;      // For the OGD need this
                            break;
                        }
                }
            }
            else
            {
                // Puts the rejected text ahead of the message so the user sees what failed.
                Interaction.MsgBox(cmbDateFormats.Text + "\r\r" + Resources.YouHaveNotEnteredAValidDateFormat, MsgBoxStyle.OkOnly);
                cmbDateFormats.Focus();
            }
        }

        /// <summary>
        /// Index 0 is Text and 1 is Date, in the order Load adds them. The choice sets the field's
        /// dbType and decides whether the length box or a fixed length label shows.
        /// </summary>
        private void cmbFieldType_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            switch (cmbFieldType.SelectedIndex)
            {
                case 0: // Text
                    {
                        lblFieldLength.Visible = false;
                        txtFieldLength.Visible = true;
                        txtFieldLength.Enabled = true;
                        // Text fields have a length the user can set, so the box is shown and
                        // enabled.
                        Globals.BacLinkFields[_currentFieldNumber].ExportField.dbType = "TEXT";
                        break;
                    }

                case 1: // Date
                    {
                        txtFieldLength.Visible = false;
                        lblFieldLength.Visible = true;
                        // Date fields show a fixed length of 8, both in the label and in the
                        // disabled box.
                        lblFieldLength.Text = "8";
                        var withBlock = txtFieldLength;
                        withBlock.Text = 8.ToString();
                        withBlock.Enabled = false;
                        Globals.BacLinkFields[_currentFieldNumber].ExportField.dbType = "DATE";
                        break;
                    }
            }

            // Any index other than 1, including -1 for no selection, hides the date-format
            // controls.
            lblDateFormat.Visible = cmbFieldType.SelectedIndex == 1;           // Need date fomat for a date field
            cmbDateFormats.Visible = cmbFieldType.SelectedIndex == 1;
        }

        /// <summary>
        /// Only closes the form; the field edits were already written into Globals.BacLinkFields by
        /// the other handlers.
        /// </summary>
        private void cmdAction_Click(object eventSender, EventArgs eventArgs)
        {
            try
            {
                Close();
            }
            catch
            {
                // Need this for Access 97 library problems
                bool DisableLogging = false;
                // Passes the failure to MainModule.SystemErrorHandler and returns, so a failed
                // close leaves the form open.
                MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, nameof(cmdAction_Click), Name, false, ref DisableLogging);
                return;
            }
        }

        /// <summary>
        /// Opens the field-list dialog modally. After that dialog is disposed, the list is rebuilt
        /// from whatever Globals.BacLinkFields then holds, which also reselects row 0.
        /// </summary>
        private void ModifyListButton_Click(object eventSender, EventArgs eventArgs)
        {
            using (var modifyFieldListForm = new ModifyFieldListForm())
                FormHelper.ShowModalChild(this, modifyFieldListForm);
            UpdateLocalFieldList();                 // Update list and display first field selected
        }

        /// <summary>
        /// Order matters here. The date formats and both type items must be in their combos before
        /// UpdateLocalFieldList selects row 0, because UpdateCodeDescriptors then sets
        /// cmbFieldType.SelectedIndex to 0 or 1 and may select the last date format.
        /// </summary>
        private void EditDataFieldsForm_Load(object eventSender, EventArgs eventArgs)
        {
            WindowState = FormWindowState.Normal;
            fraLocalDataFields.Text = Globals.BaclinkConfig.LaboratoryName;
            string Description;
            var withDateformats = cmbDateFormats;
            // LoadDateFormats takes the combo by ref, so a local copy of the field is passed and
            // then assigned back.
            MainModule.LoadDateFormats(ref withDateformats);
            cmbDateFormats = withDateformats;
            // Selecting index 0 needs LoadDateFormats to have added at least one item; on an empty
            // combo this assignment throws.
            cmbDateFormats.SelectedIndex = 0; // This sets the grid field valiables
            Description = "a, b, c, ...";
            // The tooltips show sample syntax: a code list is a comma-separated set of codes, and
            // a dictionary is a set of code=value pairs.
            ToolTip1.SetToolTip(cmdCodeList, Resources.Example + ":  " + Description);
            Description = "a=A, b=B, c=C, ...";
            ToolTip1.SetToolTip(cmdCodeDict, Resources.Example + ":  " + Description);
            var withlocal_ExportedfileFieldTypes = cmbFieldType;
            // Item order must stay Text then Date, because the type handler and
            // UpdateCodeDescriptors both map index 0 to TEXT and index 1 to DATE.
            withlocal_ExportedfileFieldTypes.Items.Add(Resources.Text);   // Codes in axisNewFields decode the file types
            withlocal_ExportedfileFieldTypes.Items.Add(Resources.Date_);
            // Aligns the read-only labels with the text boxes they replace, so switching between
            // the two does not shift the layout.
            lblFieldDescription.Left = txtFieldDescription.Left;   // Just in case we changed the Arial font size calibration
            lblFieldName.Left = txtFieldDescription.Left;
            lblFieldLength.Left = txtFieldDescription.Left;
            lblFieldType.Left = txtFieldDescription.Left;
            UpdateLocalFieldList();                 // Up;date list and display first field selected
        }

        /// <summary>
        /// Every selection change reloads the editor, including changes made in code by the move
        /// buttons and by list rebuilds.
        /// </summary>
        private void lstLocalDataFields_SelectedIndexChanged(object eventSender, EventArgs eventArgs)
        {
            UpdateCodeDescriptors();
        }

        /// <summary>
        /// Loads the selected field into the editor and decides which code buttons and controls
        /// apply to it. Date fields get neither a code list nor a dictionary. A fixed set of
        /// standard names is locked. Organism, SpecimenType, Origin and Department get only a
        /// dictionary, and Ward gets both. Any other field gets a code list, a dictionary once it
        /// has a code list, and editing only when its name starts with X_.
        /// </summary>
        private void UpdateCodeDescriptors()
        {
            // We could update just the selected field but we will update all fields just in case they don't click on each new field
            bool EditableField, CodeListAvailable, DictionariesAvailable = false;

            // Get the currently selected field index

            if (lstLocalDataFields.SelectedIndex + 1 > 0)
            {
                // Set before any control is filled, because filling them can raise change handlers
                // (type combo, check boxes) that write back to the field at _currentFieldNumber.
                _currentFieldNumber = lstLocalDataFields.SelectedIndex + 1;
            }
            else              // We can't leave until nothing is selected anymore
            {
                return;
            }

            // A ref to the array slot, so the default dictionary settings filled in below persist
            // in Globals.BacLinkFields.
            ref Type_ImportExportFields argArgs = ref Globals.BacLinkFields[_currentFieldNumber];

            fraFieldLabels.Text = DynamicTranslator.DataField(argArgs.ExportField.Description);
            lblFieldName.Text = argArgs.ExportField.dbName;
            lblFieldDescription.Text = DynamicTranslator.DataField(argArgs.ExportField.Description);
            lblFieldLength.Text = argArgs.ExportField.dbLength.ToString();
            txtFieldName.Text = argArgs.ExportField.dbName;
            txtFieldDescription.Text = DynamicTranslator.DataField(argArgs.ExportField.Description);
            txtFieldLength.Text = argArgs.ExportField.dbLength.ToString();
            // Only standard Access types
            switch (argArgs.ExportField.dbType ?? "")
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
                        cmbFieldType.SelectedIndex = 0;
                        lblFieldType.Text = Resources.Text;
                        break;
                    }
            }

            // Deal with code dictionaries.  First check whether this is a date field
            if (argArgs.ExportField.dbType == "DATE")
            {
                // For example, a date field named X_DATE2 is editable, while a date field whose
                // name lacks the X_ prefix is shown only as read-only labels.
                EditableField = Strings.Left(argArgs.ExportField.dbName, 2) == "X_";       // Only editable multiuser fields (X_XXXX) are allowed for line listing dates
                CodeListAvailable = false;
                DictionariesAvailable = false;                       // Not possible for a date field
                _lblCodeListType_0.Text = Resources.Date_;
            }
            else
            {
                // If field name is Gender, Age, Ward Type or Patient Type_, Specimen Type number, Specimen Reason, Organism Type, or Antibiotic Status then list isn't editable
                switch (argArgs.ExportField.dbName ?? "")
                {
                    // These standard fields have fixed code sets, so neither code button nor text
                    // editing is offered for them.
                    case var case1 when case1 == (CommonFields.Origin.Sex ?? ""):
                    case var case2 when case2 == (CommonFields.Origin.Age ?? ""):
                    case var case3 when case3 == (CommonFields.Location.WardType ?? ""):
                    case var case4 when case4 == (CommonFields.Origin.PatientType ?? ""):
                    case var case5 when case5 == (CommonFields.Hidden.SpecimenTypeNumeric ?? ""):
                    case var case6 when case6 == (CommonFields.Specimen.Reason ?? ""):
                    case var case7 when case7 == (CommonFields.Hidden.OrganismType ?? ""):
                    case var case8 when case8 == (CommonFields.Microbiology.BetaLactamase ?? ""):
                    case var case9 when case9 == (CommonFields.Microbiology.ESBL ?? ""):
                    case var case10 when case10 == (CommonFields.Microbiology.InducibleClindamycinResistance ?? ""):
                    case var case11 when case11 == (CommonFields.Microbiology.MRSA ?? ""):
                    case var case12 when case12 == (CommonFields.Microbiology.VRE ?? ""):
                    case var case13 when case13 == (CommonFields.Microbiology.MrsaScreeningTest ?? ""):
                    case var case14 when case14 == (CommonFields.Microbiology.TestMethod ?? ""):
                    case var case15 when case15 == (CommonFields.Microbiology.CarbapenemResistance ?? ""):
                    case var case16 when case16 == (CommonFields.Microbiology.BLNAR ?? ""):
                    case var case17 when case17 == (CommonFields.Microbiology.AmpC ?? ""):
                    case var case18 when case18 == (CommonFields.Microbiology.TestGuideline ?? ""):
                        {
                            CodeListAvailable = false;
                            DictionariesAvailable = false;
                            EditableField = false;
                            break;
                        }
                    // CALNEVIO Code List  But CALNEVIO Code dictionary works good

                    case var case19 when case19 == (CommonFields.Microbiology.Organism ?? ""):
                    case var case20 when case20 == (CommonFields.Specimen.SpecimenType ?? ""):
                    case var case21 when case21 == (CommonFields.Hidden.Origin ?? ""):
                    case var case22 when case22 == (CommonFields.Location.Department ?? ""):
                        {
                            // Dictionary only: the code list button stays disabled for these four
                            // fields.
                            CodeListAvailable = false;
                            DictionariesAvailable = true;
                            EditableField = false;
                            break;
                        }
                    // CALNEVIO Code List and Code dictionary  But CALNEVIO Code dictionary won't work good

                    case var case23 when case23 == (CommonFields.Location.Ward ?? ""):
                        {
                            // Ward is the only field with both code buttons enabled while its name
                            // and description stay read-only.
                            CodeListAvailable = true;
                            DictionariesAvailable = true;
                            EditableField = false;
                            break;
                        }
                    // Enabled all

                    default:
                        {
                            CodeListAvailable = true;
                            // A dictionary is offered only once a code list type is set; the block
                            // below then seeds the dictionary from that list.
                            DictionariesAvailable = !string.IsNullOrEmpty(argArgs.ExportField.CodeList.DictListType);
                            EditableField = Strings.Left(argArgs.ExportField.dbName, 2) == "X_"; // Multiuser fields (X_XXXX) are only editable ones allowed
                            break;
                        }
                }

                // See what kind of code list is being used
                switch (argArgs.ExportField.CodeList.DictListType ?? "")
                {
                    // Code list source label: TABLE shows the Table caption, FILE shows the file
                    // name, and anything else, including null, shows None.
                    case "TABLE":
                        {
                            _lblCodeListType_0.Text = Resources.Table;
                            break;
                        }

                    case "FILE":
                        {
                            _lblCodeListType_0.Text = argArgs.ExportField.CodeList.DictFileName;
                            break;
                        }

                    default:
                        {
                            _lblCodeListType_0.Text = Resources.None;
                            break;
                        }
                }

                // If a default code list is being used, we can default to using a dictionary as well
                if (!string.IsNullOrEmpty(argArgs.ExportField.CodeList.DictListType) && string.IsNullOrEmpty(argArgs.ExportField.CodeDictionary.DictListType))
                {

                    // Get defaults for this field dictionary description in Bacl_StandFlds file or CALNEVIO code dictionary OR use the code lis method
                    DictionariesAvailable = true;
                    // Copies the list type into the dictionary. Because DictListType is then
                    // non-empty, later visits fail the outer test, so seeding does not repeat
                    // unless the dictionary type is cleared again.
                    argArgs.ExportField.CodeDictionary.DictListType = argArgs.ExportField.CodeList.DictListType;
                    if (argArgs.ExportField.CodeDictionary.DictListType == "FILE")
                    {
                        if (string.IsNullOrEmpty(argArgs.ExportField.CodeDictionary.DictFilePath))
                        {
                            // A blank dictionary path defaults to the application folder.
                            argArgs.ExportField.CodeDictionary.DictFilePath = Globals.ApplicationPath;
                        }

                        if (string.IsNullOrEmpty(argArgs.ExportField.CodeDictionary.DictFileName))
                        {
                            string ext = ".txt";
                            // The default name combines the field name and the laboratory code.
                            // For example, dbName X_SITE with laboratory code LAB1 gives
                            // CodeDict_X_SITE_LAB1.txt.
                            argArgs.ExportField.CodeDictionary.DictFileName = "CodeDict_" + argArgs.ExportField.dbName + "_" + Globals.BaclinkConfig.LaboratoryCode + ext;
                        }

                        // A field number of zero or below counts as unset and is copied from the
                        // code list.
                        if (argArgs.ExportField.CodeDictionary.DictFieldNumber <= 0)
                        {
                            argArgs.ExportField.CodeDictionary.DictFieldNumber = argArgs.ExportField.CodeList.DictFieldNumber;
                        }

                        if (string.IsNullOrEmpty(argArgs.ExportField.CodeDictionary.DictFileFormat))
                        {
                            // Format and delimiter are set together, so a tab-separated text file
                            // is assumed when no format is recorded.
                            argArgs.ExportField.CodeDictionary.DictFileFormat = DictionaryFileFormats.Text_Tab;
                            argArgs.ExportField.CodeDictionary.DictFieldDelimiter = '\t';
                        }

                        if (string.IsNullOrEmpty(argArgs.ExportField.CodeDictionary.DictFieldNameCalnevioCode))
                        {
                            argArgs.ExportField.CodeDictionary.DictFieldNameCalnevioCode = "CALNEVIO code";
                            // The maximum code length is copied only together with the default
                            // column name, so an existing column name keeps its own length.
                            argArgs.ExportField.CodeDictionary.DictFieldNameCalnevioCodeMaxLength = argArgs.ExportField.CodeList.DictFieldNameCalnevioCodeMaxLength;
                        }

                        if (string.IsNullOrEmpty(argArgs.ExportField.CodeDictionary.DictFieldNameLocalCode))
                        {
                            argArgs.ExportField.CodeDictionary.DictFieldNameLocalCode = "Local code";
                        }

                        if (string.IsNullOrEmpty(argArgs.ExportField.CodeDictionary.DictFieldNameDescription))
                        {
                            argArgs.ExportField.CodeDictionary.DictFieldNameDescription = "Description";
                        }
                    }

                    // Get codes from list and put them into temporary file
                    CodeListDictionaryConfiguration.FormModes modeby_val1 = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
                    var argfrmDictionary = new DictionaryInfoEntry[1];
                    // Writes the field's current codes to a temporary file in dictionary mode; the
                    // one-element array is passed in and its contents are not read back here.
                    CodeFileLibrary.SaveUserCodesToTempFile(modeby_val1, Globals.BacLinkFields, argArgs.ExportField.dbName, argArgs.ExportField.CodeDictionary, argfrmDictionary);
                }

                // See what kind of code dictionary is being used
                switch (argArgs.ExportField.CodeDictionary.DictListType ?? "")
                {
                    // Dictionary source label, using the same mapping as the code list label
                    // above.
                    case "TABLE":
                        {
                            _lblCodeListType_1.Text = Resources.Table;
                            break;
                        }

                    case "FILE":
                        {
                            _lblCodeListType_1.Text = argArgs.ExportField.CodeDictionary.DictFileName;
                            break;
                        }

                    default:
                        {
                            _lblCodeListType_1.Text = Resources.None;
                            break;
                        }
                }
            }

            // See whether we need to show date format
            lblDateFormat.Visible = argArgs.ExportField.dbType == "DATE";           // Need a date format for a date field
            // Date controls are shown only for DATE fields. This repeats what the type handler set
            // and also covers the case where the combo index did not change.
            cmbDateFormats.Visible = argArgs.ExportField.dbType == "DATE";
            if (argArgs.ImportField.DateField.DateFormat == "TODAY")  // Need this special case because we substituted TODAY for today's date in the combo (it should never happen)
            {
                // A stored TODAY keyword selects the last combo item, which matches how
                // cmbDateFormats_Leave saves that item.
                cmbDateFormats.SelectedIndex = cmbDateFormats.Items.Count - 1;
            }
            else
            {
                // Other formats are assigned as text, so a format that is not in the list still
                // appears in the editable combo.
                cmbDateFormats.Text = argArgs.ImportField.DateField.DateFormat;
            }

            // Setting these can raise CheckedChanged, which writes the same values back to the
            // field just selected.
            _chkFieldOptions_0.Checked = argArgs.ImportField.IncludeInExport;
            _chkFieldOptions_1.Checked = argArgs.ImportField.IncludeInDisplay;

            // Any field that cannot be exported or displayed cannot be changed
            _chkFieldOptions_0.Enabled = (argArgs.ExportField.dbName ?? "") != (CommonFields.Microbiology.TestMethod ?? "") && (argArgs.ExportField.dbName ?? "") !=  (CommonFields.Microbiology.TestGuideline ?? "");
            // TestMethod and TestGuideline keep their export and display flags fixed, so both
            // boxes are disabled for those fields.
            _chkFieldOptions_1.Enabled = (argArgs.ExportField.dbName ?? "") != (CommonFields.Microbiology.TestMethod ?? "") && (argArgs.ExportField.dbName ?? "") != (CommonFields.Microbiology.TestGuideline ?? "");

            // OK to leave here - be sure to reset some values first
            cmdCodeList.Enabled = CodeListAvailable;
            cmdCodeDict.Enabled = DictionariesAvailable;
            lblFieldDescription.Visible = !EditableField;        // If this field is not editable, just show the labels
            lblFieldName.Visible = !EditableField;
            // Fields in PartiallyConfigurableStandardFields are the exception: their length box
            // replaces the length label even when name and description stay read-only.
            lblFieldLength.Visible = !EditableField && !CommonFields.PartiallyConfigurableStandardFields.Contains(Globals.BacLinkFields[_currentFieldNumber].ExportField.dbName);
            lblFieldType.Visible = !EditableField;
            txtFieldDescription.Visible = EditableField;         // If this field is editable, show all
            txtFieldName.Visible = EditableField;
            txtFieldLength.Visible = EditableField || CommonFields.PartiallyConfigurableStandardFields.Contains(Globals.BacLinkFields[_currentFieldNumber].ExportField.dbName);
            cmbFieldType.Visible = EditableField;
        }

        /// <summary>
        /// Only the Enter key is acted on. It commits the description to ExportField.Description
        /// and refreshes the field's list row without waiting for focus to leave.
        /// </summary>
        private void txtFieldDescription_KeyPress(object eventSender, KeyPressEventArgs eventArgs)
        {
            int KeyAscii = Strings.Asc(eventArgs.KeyChar);
            if (KeyAscii == Strings.Asc("\r"))
            {
                // This is the return key used to signal end of data entry
                var descriptionBox = txtFieldDescription;
                // Double quotes become single quotes, so Site "A" is stored as Site 'A'.
                descriptionBox.Text = descriptionBox.Text.Replace("\"", "'");
                if (!string.IsNullOrEmpty(descriptionBox.Text))
                {
                    // Write to current field
                    Globals.BacLinkFields[_currentFieldNumber].ExportField.Description = descriptionBox.Text;
                }
                else
                {
                    // An emptied box is refilled from the stored description, so the stored
                    // description is never cleared.
                    descriptionBox.Text = DynamicTranslator.DataField(Globals.BacLinkFields[_currentFieldNumber].ExportField.Description);
                }

                // The list row is the field number minus one.
                lstLocalDataFields.Items[_currentFieldNumber - 1] = descriptionBox.Text;
            }

            eventArgs.KeyChar = Strings.Chr(KeyAscii);
            if (KeyAscii == 0)
            {
                eventArgs.Handled = true;
            }
        }

        /// <summary>
        /// Commits non-empty text to both ExportField.Description and
        /// ImportField.CalnevioDescription. Empty text is replaced by the stored description, and
        /// then the list row is updated to match.
        /// </summary>
        private void txtFieldDescription_Leave(object eventSender, EventArgs eventArgs)
        {
            var withBlock = txtFieldDescription;
            if (!string.IsNullOrEmpty(withBlock.Text))
            {
                Globals.BacLinkFields[_currentFieldNumber].ExportField.Description = withBlock.Text;
                Globals.BacLinkFields[_currentFieldNumber].ImportField.CalnevioDescription = withBlock.Text;
            }
            else
            {
                withBlock.Text = DynamicTranslator.DataField(Globals.BacLinkFields[_currentFieldNumber].ExportField.Description);
            }

            lstLocalDataFields.Items[_currentFieldNumber - 1] = withBlock.Text;
        }

        /// <summary>
        /// Selects the whole length on entry so that typing replaces it.
        /// </summary>
        private void txtFieldLength_Enter(object eventSender, EventArgs eventArgs)
        {
            txtFieldLength.SelectionStart = 0;
            txtFieldLength.SelectionLength = Strings.Len(txtFieldLength.Text);
        }

        /// <summary>
        /// Val reads the leading number of the text and Abs drops any sign. Empty or non-numeric
        /// text (0) stores 10. Values from 1 to 255 are stored rounded half to even (12.5 gives 12,
        /// 7.6 gives 8). Anything else, such as 300 or 0.4, shows a message and stores 255. The box
        /// is then rewritten with the stored length.
        /// </summary>
        private void txtFieldLength_Validating(object eventSender, CancelEventArgs eventArgs)
        {
            try
            {
                ref var ExportField = ref Globals.BacLinkFields[_currentFieldNumber].ExportField;

                // Limits for field length.  Only allow 1 - 255
                double NewLength = Math.Abs(Conversion.Val(txtFieldLength.Text));
                if (NewLength == 0d)
                {
                    ExportField.dbLength = 10;
                }
                else if (1d <= NewLength && NewLength <= 255d)
                {
                    ExportField.dbLength = (int)Math.Round(Math.Abs(Conversion.Val(txtFieldLength.Text)));
                }
                else
                {
                    Interaction.MsgBox(Resources.TheMaximumLengthIs255Characters, MsgBoxStyle.OkOnly);
                    ExportField.dbLength = 255;
                    txtFieldLength.Focus();
                }

                txtFieldLength.Text = ExportField.dbLength.ToString();
            }
            catch (Exception ex)
            {
                bool DisableLogging = false;
                MainModule.SystemErrorHandler(ex, nameof(txtFieldLength_Validating), Name, false, ref DisableLogging);
                // The handler's ref flag decides whether focus is held in the box after an error.
                eventArgs.Cancel = DisableLogging;
                return;
            }
        }

        /// <summary>
        /// Quotes become apostrophes, and a non-empty name is stored as returned by
        /// ValidateDBaseFieldName. The box is then reset from the stored name, so an empty entry
        /// restores the previous name and any change made by validation becomes visible.
        /// </summary>
        private void txtFieldName_Leave(object eventSender, EventArgs eventArgs)
        {
            var nameBox = txtFieldName;
            nameBox.Text = nameBox.Text.Replace("\"", "'");
            if (!string.IsNullOrEmpty(nameBox.Text))
            {
                Globals.BacLinkFields[_currentFieldNumber].ExportField.dbName = modDatabaseRoutines.ValidateDBaseFieldName(nameBox.Text);
            }

            nameBox.Text = Globals.BacLinkFields[_currentFieldNumber].ExportField.dbName;
        }

        /// <summary>
        /// Opens the code list dialog for the current field number and then reloads the editor, so
        /// the source labels and buttons reflect any change.
        /// </summary>
        private void cmdCodeList_Click(object sender, EventArgs e)
        {
            try
            {
                // Nothing opens without a selected row.
                if (lstLocalDataFields.SelectedIndex >= 0)
                {
                    using (var frmCodeList = new CodeListDictionaryConfiguration(CodeListDictionaryConfiguration.FormModes.CodeList, _currentFieldNumber))
                        FormHelper.ShowModalChild(this, frmCodeList);
                    UpdateCodeDescriptors();
                }
            }
            catch
            {
                bool DisableLogging = false;
                MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, nameof(cmdCodeList_Click), Name, false, ref DisableLogging);
                return;
            }
        }

        /// <summary>
        /// Ward, SpecimenType, Organism and the ANTIBIOTIC name use shared dictionaries kept in
        /// BaclinkConfig: the file is created if missing, its codes are imported, and
        /// CodeDictionaryEditor opens on them. Other fields open the configuration dialog in
        /// dictionary mode for the current field. Either way the editor is reloaded afterwards,
        /// unless creating the file failed.
        /// </summary>
        private void cmdCodeDict_Click(object sender, EventArgs e)
        {
            DictionaryInfo DictionaryInformation = new DictionaryInfo();
            bool NewDictionaryFieldSet = false;
            try
            {
                if (lstLocalDataFields.SelectedIndex >= 0)
                {
                    string FieldName = Globals.BacLinkFields[_currentFieldNumber].ExportField.dbName;

                    switch (FieldName ?? "")
                    {
                        case var case1 when case1 == (CommonFields.Location.Ward ?? ""):
                        case var case2 when case2 == (CommonFields.Specimen.SpecimenType ?? ""):
                        case var case3 when case3 == (CommonFields.Microbiology.Organism ?? ""):
                        case var case4 when case4 == "ANTIBIOTIC":
                            {
                                // Get default dictionary information
                                switch (FieldName ?? "")
                                {
                                    // The inner switch picks the configuration's dictionary for
                                    // the same four names, so one of its cases always matches.
                                    case var case5 when case5 == (CommonFields.Location.Ward ?? ""):
                                        {
                                            DictionaryInformation = Globals.BaclinkConfig.LocationDictionary;
                                            break;
                                        }

                                    case var case6 when case6 == (CommonFields.Specimen.SpecimenType ?? ""):
                                        {
                                            DictionaryInformation = Globals.BaclinkConfig.SpecimenDictionary;
                                            break;
                                        }

                                    case var case7 when case7 == (CommonFields.Microbiology.Organism ?? ""):
                                        {
                                            DictionaryInformation = Globals.BaclinkConfig.OrganismDictionary;
                                            break;
                                        }

                                    case var case8 when case8 == "ANTIBIOTIC":
                                        {
                                            DictionaryInformation = Globals.BaclinkConfig.AntibioticDictionary;
                                            break;
                                        }
                                }

                                // Make sure dictionary file exists
                                bool FileExists = false, FolderIsValid = false;  // Required parameters should always be boolean, not constant
                                // A false return from FileExists leads to creating a new
                                // dictionary file in the configured code page.
                                if (!modDatabaseRoutines.FileExists(DictionaryInformation.DictFilePath, DictionaryInformation.DictFileName, ref FileExists, ref FolderIsValid))
                                {
                                    CodeListDictionaryConfiguration.FormModes mode = CodeListDictionaryConfiguration.FormModes.CodeDictionary;
                                    if (!CodeFileLibrary.CreateUserCodeFile(ref DictionaryInformation, ref mode, System.Text.Encoding.GetEncoding(Globals.BaclinkConfig.DictionaryFileCodePage)))
                                    {
                                        // Returning here skips UpdateCodeDescriptors, leaving the
                                        // editor as it was.
                                        return;
                                    }
                                }      // No dictionary was defined.  We can't go if the user doesn' t define one, so we define one now instead of later

                                var DictPair = Array.Empty<DictionaryInfoEntry>();
                                var frmCodeDictionaryArgCodes = Array.Empty<string>();
                                int argCodeDictCount = 0;
                                bool argShowUserMessage = true;
                                // Reads the codes from the dictionary file into the arrays passed
                                // by ref; its NewDictionaryFieldSet flag gates the
                                // UpdateDictionaries call below.
                                ImportRoutines.ImportCodesFromFile(CodeListDictionaryConfiguration.FormModes.CodeDictionary, ref DictionaryInformation, ref frmCodeDictionaryArgCodes, ref DictPair, ref argCodeDictCount, ref argShowUserMessage, ref NewDictionaryFieldSet);
                                if (NewDictionaryFieldSet)
                                {
                                    ImportRoutines.UpdateDictionaries(ref DictionaryInformation);
                                }

                                // The first element of the imported code array is dropped before
                                // the codes reach the editor, so four imported entries give three.
                                using (var frmCodeDictionary = new CodeDictionaryEditor(DictionaryInformation, Globals.TempFiles, Globals.TemporaryFilesPath, Globals.ApplicationCodePath, frmCodeDictionaryArgCodes.Skip(1).ToArray(), MainModule.WindowsSystemDefaultOemEncoding(Globals.BaclinkConfig.CountryCode)))
                                    FormHelper.ShowModalChild(this, frmCodeDictionary);
                                break;
                            }

                        default:
                            {
                                // Other code dictionaries
                                using (var frmDictionary = new CodeListDictionaryConfiguration(CodeListDictionaryConfiguration.FormModes.CodeDictionary, _currentFieldNumber))
                                    FormHelper.ShowModalChild(this, frmDictionary);
                                break;
                            }
                    }

                    UpdateCodeDescriptors();
                }
            }
            catch
            {
                bool DisableLogging = false;
                MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, nameof(cmdCodeDict_Click), Name, false, ref DisableLogging);
                return;
            }
        }

        private void ChkFieldOptions_0_CheckedChanged(object sender, EventArgs e)
        {
            // Fires on every change, including the one UpdateCodeDescriptors makes when it loads a
            // field, so the stored flag follows the box.
            Globals.BacLinkFields[_currentFieldNumber].ImportField.IncludeInExport = _chkFieldOptions_0.CheckState == CheckState.Checked;
        }

        private void ChkFieldOptions_1_CheckedChanged(object sender, EventArgs e)
        {
            Globals.BacLinkFields[_currentFieldNumber].ImportField.IncludeInDisplay = _chkFieldOptions_1.CheckState == CheckState.Checked;
        }

        /// <summary>
        /// Swaps the selected field with the one above it in both the array and the list. Row n is
        /// field n + 1, so row 3 swaps fields 4 and 3 and moves to row 2. Row 0 cannot move, and
        /// the TestMethod and TestGuideline fields are never moved up.
        /// </summary>
        private void cmdMoveUp_Click(object eventSender, EventArgs eventArgs)
        {
            try
            {
                string ListItemContent;
                Type_ImportExportFields TempItem;
                int CurrentIndex;
                var withBlock = lstLocalDataFields;
                CurrentIndex = withBlock.SelectedIndex;

                // Still allow to move any non-locked fields
                if (CurrentIndex >= 1)            // It's actually 2 through n, but the listbox function starts at zero
                {
                    if ((Globals.BacLinkFields[CurrentIndex + 1].ExportField.dbName ?? "") != (CommonFields.Microbiology.TestMethod ?? "") && (Globals.BacLinkFields[CurrentIndex + 1].ExportField.dbName ?? "") !=  (CommonFields.Microbiology.TestGuideline ?? ""))
                    {
                        TempItem = Globals.BacLinkFields[CurrentIndex + 1];
                        Globals.BacLinkFields[CurrentIndex + 1] = Globals.BacLinkFields[CurrentIndex];
                        Globals.BacLinkFields[CurrentIndex] = TempItem;
                        ListItemContent = DatabaseHelper.NullSafeString(lstLocalDataFields.Items[CurrentIndex]);
                        lstLocalDataFields.Items.RemoveAt(CurrentIndex);
                        lstLocalDataFields.Items.Insert(CurrentIndex - 1, ListItemContent);
                        // Reselecting reloads the editor for the moved field, whose number is now
                        // one lower.
                        withBlock.SelectedIndex = CurrentIndex - 1;
                    }
                }
            }
            catch
            {
                bool DisableLogging = false;
                MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, nameof(cmdMoveUp_Click), Name, false, ref DisableLogging);
                return;
            }
        }

        /// <summary>
        /// Moves the selected field down one place unless that would take it past the end or into
        /// the block of locked fields. FirstLocked becomes the lowest array index holding
        /// TestMethod or TestGuideline, or 0 when neither is present.
        /// </summary>
        private void cmdMoveDown_Click(object eventSender, EventArgs eventArgs)
        {
            try
            {
                string ListItemContent;
                Type_ImportExportFields TempItem;
                int CurrentIndex;
                int FirstLocked = 0;
                for (int i = 1, loopTo = Globals.BacLinkFields.Length - 1; i <= loopTo; i++)
                {
                    switch (Globals.BacLinkFields[i].ExportField.dbName ?? "")
                    {
                        case var case1 when case1 == (CommonFields.Microbiology.TestMethod ?? ""):
                        case var case2 when case2 == (CommonFields.Microbiology.TestGuideline ?? ""):
                            {
                                if (FirstLocked == 0)
                                {
                                    FirstLocked = i;
                                }
                                else
                                {
                                    FirstLocked = Math.Min(i, FirstLocked);
                                }

                                break;
                            }
                    }
                }

                var withBlock = lstLocalDataFields;
                CurrentIndex = withBlock.SelectedIndex;

                // Still allow to move any non-locked fields
                if (withBlock.SelectedIndex >= 0)
                {
                    // Say the first locked field is at index 10 (row 9). Row 7 (field 8) may swap
                    // with field 9, but row 8 (field 9) may not, since 8 is not below 10 - 2, so
                    // other fields stay above the locked ones. With none locked, only the last row
                    // is refused.
                    if (System.Convert.ToBoolean(FirstLocked == 0 && CurrentIndex != withBlock.Items.Count - 1 || FirstLocked > 0 && CurrentIndex < FirstLocked - 2))
                    {
                        // Row r is field r + 1, so the swap is between fields r + 1 and r + 2.
                        TempItem = Globals.BacLinkFields[CurrentIndex + 1];
                        Globals.BacLinkFields[CurrentIndex + 1] = Globals.BacLinkFields[CurrentIndex + 2];
                        Globals.BacLinkFields[CurrentIndex + 2] = TempItem;
                        ListItemContent = DatabaseHelper.NullSafeString(lstLocalDataFields.Items[CurrentIndex]);
                        lstLocalDataFields.Items.RemoveAt(CurrentIndex);
                        lstLocalDataFields.Items.Insert(CurrentIndex + 1, ListItemContent);
                        // Reselecting moves the editor to the same field at its new row.
                        withBlock.SelectedIndex = CurrentIndex + 1;
                    }
                }
            }
            catch
            {
                bool DisableLogging = false;
                MainModule.SystemErrorHandler(Information.Err().Number, Information.Err().Description, nameof(cmdMoveDown_Click), Name, false, ref DisableLogging);
                return;
            }
        }

        private void cmdPrintFields_Click(object eventSender, EventArgs eventArgs)
        {
            MessageBox.Show("Printing not yet enabled.");
        }
    }
}
