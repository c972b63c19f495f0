using System.Windows.Forms;
using TorroTec;
using static TorroTec.DynamicTranslator;
using static TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO;

public partial class SelectReportFields
{
    internal GroupBox SelectDataFieldsGroupBox;
    internal GroupBox AntibioticResultsGroupBox;
    internal Button OkButton;
    internal Button Cancel_Button;
    internal ListBox DataFieldsListBox;
    internal GroupBox TopLeftFieldsGroupBox;
    internal ListBox TopLeftFieldsListBox;
    internal Button TopLeftAddArrow;
    internal Button TopLeftRemoveArrow;
    internal GroupBox TopRightFieldsGroupBox;
    internal Button TopRightRemoveArrow;
    internal Button TopRightAddArrow;
    internal ListBox TopRightFieldsListBox;
    internal GroupBox ResultsFieldsGroupBox;
    internal Button ResultsRemoveArrow;
    internal Button ResultsAddArrow;
    internal ListBox ResultsFieldsListBox;
    internal Button FontButton;
    internal Button MoveDownButton;
    internal Button MoveUpButton;
    internal RadioButton MeasurementsAndInterpretationsRadioButton;
    internal RadioButton InterpretationsRadioButton;
    internal GroupBox ClinicalReportsOptionsGroupBox;
    internal CheckBox ClinicalReportsPrintClinicalMessageCheckbox;
    internal CheckBox ClinicalReportsConditionalAntibioticReportingCheckbox;

    [System.Diagnostics.DebuggerStepThrough]
    private void InitializeComponent()
    {
        SelectDataFieldsGroupBox = new GroupBox();
        MoveDownButton = new Button();
        MoveDownButton.Click += MoveDownButton_Click;
        MoveUpButton = new Button();
        MoveUpButton.Click += MoveUpButton_Click;
        DataFieldsListBox = new ListBox();
        DataFieldsListBox.Enter += MainDataFields_Entered;
        ResultsFieldsGroupBox = new GroupBox();
        ResultsRemoveArrow = new Button();
        ResultsRemoveArrow.Click += RemoveFromListBox;
        ResultsAddArrow = new Button();
        ResultsAddArrow.Click += AddToListBox;
        ResultsFieldsListBox = new ListBox();
        ResultsFieldsListBox.SelectedIndexChanged += ListBoxEntered;
        TopLeftFieldsGroupBox = new GroupBox();
        TopLeftRemoveArrow = new Button();
        TopLeftRemoveArrow.Click += RemoveFromListBox;
        TopLeftAddArrow = new Button();
        TopLeftAddArrow.Click += AddToListBox;
        TopLeftFieldsListBox = new ListBox();
        TopLeftFieldsListBox.SelectedIndexChanged += ListBoxEntered;
        TopRightFieldsGroupBox = new GroupBox();
        TopRightRemoveArrow = new Button();
        TopRightRemoveArrow.Click += RemoveFromListBox;
        TopRightAddArrow = new Button();
        TopRightAddArrow.Click += AddToListBox;
        TopRightFieldsListBox = new ListBox();
        TopRightFieldsListBox.SelectedIndexChanged += ListBoxEntered;
        FontButton = new Button();
        FontButton.Click += FontButton_Click;
        AntibioticResultsGroupBox = new GroupBox();
        InterpretationsRadioButton = new RadioButton();
        MeasurementsAndInterpretationsRadioButton = new RadioButton();
        OkButton = new Button();
        OkButton.Click += OkButton_Click;
        Cancel_Button = new Button();
        Cancel_Button.Click += Cancel_Button_Click;
        ClinicalReportsOptionsGroupBox = new GroupBox();
        ClinicalReportsPrintClinicalMessageCheckbox = new CheckBox();
        ClinicalReportsConditionalAntibioticReportingCheckbox = new CheckBox();
        SelectDataFieldsGroupBox.SuspendLayout();
        ResultsFieldsGroupBox.SuspendLayout();
        TopLeftFieldsGroupBox.SuspendLayout();
        TopRightFieldsGroupBox.SuspendLayout();
        AntibioticResultsGroupBox.SuspendLayout();
        ClinicalReportsOptionsGroupBox.SuspendLayout();
        SuspendLayout();
        // 
        // SelectDataFieldsGroupBox
        // 
        SelectDataFieldsGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        SelectDataFieldsGroupBox.Controls.Add(MoveDownButton);
        SelectDataFieldsGroupBox.Controls.Add(MoveUpButton);
        SelectDataFieldsGroupBox.Controls.Add(DataFieldsListBox);
        SelectDataFieldsGroupBox.Controls.Add(ResultsFieldsGroupBox);
        SelectDataFieldsGroupBox.Controls.Add(TopLeftFieldsGroupBox);
        SelectDataFieldsGroupBox.Controls.Add(TopRightFieldsGroupBox);
        SelectDataFieldsGroupBox.Location = new System.Drawing.Point(12, 12);
        SelectDataFieldsGroupBox.Name = "SelectDataFieldsGroupBox";
        SelectDataFieldsGroupBox.Size = new System.Drawing.Size(497, 342);
        SelectDataFieldsGroupBox.TabIndex = 0;
        SelectDataFieldsGroupBox.TabStop = false;
        SelectDataFieldsGroupBox.Text = "Select data fields";
        // 
        // MoveDownButton
        // 
        MoveDownButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
        MoveDownButton.Location = new System.Drawing.Point(301, 313);
        MoveDownButton.Name = "MoveDownButton";
        MoveDownButton.Size = new System.Drawing.Size(189, 23);
        MoveDownButton.TabIndex = 5;
        MoveDownButton.Text = "Move do&wn";
        MoveDownButton.UseVisualStyleBackColor = true;
        // 
        // MoveUpButton
        // 
        MoveUpButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
        MoveUpButton.Location = new System.Drawing.Point(301, 284);
        MoveUpButton.Name = "MoveUpButton";
        MoveUpButton.Size = new System.Drawing.Size(189, 23);
        MoveUpButton.TabIndex = 4;
        MoveUpButton.Text = "Move &up";
        MoveUpButton.UseVisualStyleBackColor = true;
        // 
        // DataFieldsListBox
        // 
        DataFieldsListBox.Dock = DockStyle.Left;
        DataFieldsListBox.FormattingEnabled = true;
        DataFieldsListBox.Location = new System.Drawing.Point(3, 16);
        DataFieldsListBox.Name = "DataFieldsListBox";
        DataFieldsListBox.Size = new System.Drawing.Size(250, 323);
        DataFieldsListBox.TabIndex = 0;
        // 
        // ResultsFieldsGroupBox
        // 
        ResultsFieldsGroupBox.Controls.Add(ResultsRemoveArrow);
        ResultsFieldsGroupBox.Controls.Add(ResultsAddArrow);
        ResultsFieldsGroupBox.Controls.Add(ResultsFieldsListBox);
        ResultsFieldsGroupBox.Location = new System.Drawing.Point(259, 192);
        ResultsFieldsGroupBox.Name = "ResultsFieldsGroupBox";
        ResultsFieldsGroupBox.Size = new System.Drawing.Size(234, 82);
        ResultsFieldsGroupBox.TabIndex = 3;
        ResultsFieldsGroupBox.TabStop = false;
        ResultsFieldsGroupBox.Text = "Results";
        // 
        // ResultsRemoveArrow
        // 
        ResultsRemoveArrow.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
        ResultsRemoveArrow.Location = new System.Drawing.Point(6, 53);
        ResultsRemoveArrow.Name = "ResultsRemoveArrow";
        ResultsRemoveArrow.Size = new System.Drawing.Size(32, 23);
        ResultsRemoveArrow.TabIndex = 1;
        ResultsRemoveArrow.Text = "?";
        ResultsRemoveArrow.UseVisualStyleBackColor = true;
        // 
        // ResultsAddArrow
        // 
        ResultsAddArrow.Location = new System.Drawing.Point(6, 19);
        ResultsAddArrow.Name = "ResultsAddArrow";
        ResultsAddArrow.Size = new System.Drawing.Size(32, 23);
        ResultsAddArrow.TabIndex = 0;
        ResultsAddArrow.Text = "?";
        ResultsAddArrow.UseVisualStyleBackColor = true;
        // 
        // ResultsFieldsListBox
        // 
        ResultsFieldsListBox.Dock = DockStyle.Right;
        ResultsFieldsListBox.FormattingEnabled = true;
        ResultsFieldsListBox.Location = new System.Drawing.Point(42, 16);
        ResultsFieldsListBox.Name = "ResultsFieldsListBox";
        ResultsFieldsListBox.Size = new System.Drawing.Size(189, 63);
        ResultsFieldsListBox.TabIndex = 2;
        // 
        // TopLeftFieldsGroupBox
        // 
        TopLeftFieldsGroupBox.Controls.Add(TopLeftRemoveArrow);
        TopLeftFieldsGroupBox.Controls.Add(TopLeftAddArrow);
        TopLeftFieldsGroupBox.Controls.Add(TopLeftFieldsListBox);
        TopLeftFieldsGroupBox.Location = new System.Drawing.Point(259, 16);
        TopLeftFieldsGroupBox.Name = "TopLeftFieldsGroupBox";
        TopLeftFieldsGroupBox.Size = new System.Drawing.Size(234, 82);
        TopLeftFieldsGroupBox.TabIndex = 1;
        TopLeftFieldsGroupBox.TabStop = false;
        TopLeftFieldsGroupBox.Text = "Top left";
        // 
        // TopLeftRemoveArrow
        // 
        TopLeftRemoveArrow.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
        TopLeftRemoveArrow.Location = new System.Drawing.Point(6, 53);
        TopLeftRemoveArrow.Name = "TopLeftRemoveArrow";
        TopLeftRemoveArrow.Size = new System.Drawing.Size(32, 23);
        TopLeftRemoveArrow.TabIndex = 2;
        TopLeftRemoveArrow.Text = "?";
        TopLeftRemoveArrow.UseVisualStyleBackColor = true;
        // 
        // TopLeftAddArrow
        // 
        TopLeftAddArrow.Location = new System.Drawing.Point(6, 19);
        TopLeftAddArrow.Name = "TopLeftAddArrow";
        TopLeftAddArrow.Size = new System.Drawing.Size(32, 23);
        TopLeftAddArrow.TabIndex = 1;
        TopLeftAddArrow.Text = "?";
        TopLeftAddArrow.UseVisualStyleBackColor = true;
        // 
        // TopLeftFieldsListBox
        // 
        TopLeftFieldsListBox.Dock = DockStyle.Right;
        TopLeftFieldsListBox.FormattingEnabled = true;
        TopLeftFieldsListBox.Location = new System.Drawing.Point(42, 16);
        TopLeftFieldsListBox.Name = "TopLeftFieldsListBox";
        TopLeftFieldsListBox.Size = new System.Drawing.Size(189, 63);
        TopLeftFieldsListBox.TabIndex = 3;
        // 
        // TopRightFieldsGroupBox
        // 
        TopRightFieldsGroupBox.Controls.Add(TopRightRemoveArrow);
        TopRightFieldsGroupBox.Controls.Add(TopRightAddArrow);
        TopRightFieldsGroupBox.Controls.Add(TopRightFieldsListBox);
        TopRightFieldsGroupBox.Location = new System.Drawing.Point(259, 104);
        TopRightFieldsGroupBox.Name = "TopRightFieldsGroupBox";
        TopRightFieldsGroupBox.Size = new System.Drawing.Size(234, 82);
        TopRightFieldsGroupBox.TabIndex = 2;
        TopRightFieldsGroupBox.TabStop = false;
        TopRightFieldsGroupBox.Text = "Top right";
        // 
        // TopRightRemoveArrow
        // 
        TopRightRemoveArrow.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
        TopRightRemoveArrow.Location = new System.Drawing.Point(6, 53);
        TopRightRemoveArrow.Name = "TopRightRemoveArrow";
        TopRightRemoveArrow.Size = new System.Drawing.Size(32, 23);
        TopRightRemoveArrow.TabIndex = 1;
        TopRightRemoveArrow.Text = "?";
        TopRightRemoveArrow.UseVisualStyleBackColor = true;
        // 
        // TopRightAddArrow
        // 
        TopRightAddArrow.Location = new System.Drawing.Point(6, 19);
        TopRightAddArrow.Name = "TopRightAddArrow";
        TopRightAddArrow.Size = new System.Drawing.Size(32, 23);
        TopRightAddArrow.TabIndex = 0;
        TopRightAddArrow.Text = "?";
        TopRightAddArrow.UseVisualStyleBackColor = true;
        // 
        // TopRightFieldsListBox
        // 
        TopRightFieldsListBox.Dock = DockStyle.Right;
        TopRightFieldsListBox.FormattingEnabled = true;
        TopRightFieldsListBox.Location = new System.Drawing.Point(44, 16);
        TopRightFieldsListBox.Name = "TopRightFieldsListBox";
        TopRightFieldsListBox.Size = new System.Drawing.Size(187, 63);
        TopRightFieldsListBox.TabIndex = 2;
        // 
        // FontButton
        // 
        FontButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
        FontButton.Location = new System.Drawing.Point(12, 510);
        FontButton.Name = "FontButton";
        FontButton.Size = new System.Drawing.Size(166, 23);
        FontButton.TabIndex = 3;
        FontButton.Text = "&Font";
        FontButton.UseVisualStyleBackColor = true;
        // 
        // AntibioticResultsGroupBox
        // 
        AntibioticResultsGroupBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        AntibioticResultsGroupBox.Controls.Add(InterpretationsRadioButton);
        AntibioticResultsGroupBox.Controls.Add(MeasurementsAndInterpretationsRadioButton);
        AntibioticResultsGroupBox.Location = new System.Drawing.Point(12, 360);
        AntibioticResultsGroupBox.Name = "AntibioticResultsGroupBox";
        AntibioticResultsGroupBox.Size = new System.Drawing.Size(497, 68);
        AntibioticResultsGroupBox.TabIndex = 1;
        AntibioticResultsGroupBox.TabStop = false;
        AntibioticResultsGroupBox.Text = "Antibiotic results";
        // 
        // InterpretationsRadioButton
        // 
        InterpretationsRadioButton.AutoSize = true;
        InterpretationsRadioButton.Location = new System.Drawing.Point(6, 42);
        InterpretationsRadioButton.Name = "InterpretationsRadioButton";
        InterpretationsRadioButton.Size = new System.Drawing.Size(92, 17);
        InterpretationsRadioButton.TabIndex = 1;
        InterpretationsRadioButton.TabStop = true;
        InterpretationsRadioButton.Text = "Interpretations";
        InterpretationsRadioButton.UseVisualStyleBackColor = true;
        // 
        // MeasurementsAndInterpretationsRadioButton
        // 
        MeasurementsAndInterpretationsRadioButton.AutoSize = true;
        MeasurementsAndInterpretationsRadioButton.Location = new System.Drawing.Point(6, 19);
        MeasurementsAndInterpretationsRadioButton.Name = "MeasurementsAndInterpretationsRadioButton";
        MeasurementsAndInterpretationsRadioButton.Size = new System.Drawing.Size(184, 17);
        MeasurementsAndInterpretationsRadioButton.TabIndex = 0;
        MeasurementsAndInterpretationsRadioButton.TabStop = true;
        MeasurementsAndInterpretationsRadioButton.Text = "Measurements and interpretations";
        MeasurementsAndInterpretationsRadioButton.UseVisualStyleBackColor = true;
        // 
        // OkButton
        // 
        OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
        OkButton.Location = new System.Drawing.Point(230, 510);
        OkButton.Name = "OkButton";
        OkButton.Size = new System.Drawing.Size(134, 23);
        OkButton.TabIndex = 4;
        OkButton.Text = "&OK";
        OkButton.UseVisualStyleBackColor = true;
        // 
        // Cancel_Button
        // 
        Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
        Cancel_Button.DialogResult = DialogResult.Cancel;
        Cancel_Button.Location = new System.Drawing.Point(370, 510);
        Cancel_Button.Name = "Cancel_Button";
        Cancel_Button.Size = new System.Drawing.Size(139, 23);
        Cancel_Button.TabIndex = 5;
        Cancel_Button.Text = "&Cancel";
        Cancel_Button.UseVisualStyleBackColor = true;
        // 
        // ClinicalReportsOptionsGroupBox
        // 
        ClinicalReportsOptionsGroupBox.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        ClinicalReportsOptionsGroupBox.Controls.Add(ClinicalReportsPrintClinicalMessageCheckbox);
        ClinicalReportsOptionsGroupBox.Controls.Add(ClinicalReportsConditionalAntibioticReportingCheckbox);
        ClinicalReportsOptionsGroupBox.Location = new System.Drawing.Point(12, 433);
        ClinicalReportsOptionsGroupBox.Name = "ClinicalReportsOptionsGroupBox";
        ClinicalReportsOptionsGroupBox.Size = new System.Drawing.Size(497, 71);
        ClinicalReportsOptionsGroupBox.TabIndex = 2;
        ClinicalReportsOptionsGroupBox.TabStop = false;
        ClinicalReportsOptionsGroupBox.Text = "Clinical reports";
        // 
        // ClinicalReportsPrintClinicalMessageCheckbox
        // 
        ClinicalReportsPrintClinicalMessageCheckbox.AutoSize = true;
        ClinicalReportsPrintClinicalMessageCheckbox.Checked = true;
        ClinicalReportsPrintClinicalMessageCheckbox.CheckState = CheckState.Checked;
        ClinicalReportsPrintClinicalMessageCheckbox.Location = new System.Drawing.Point(6, 42);
        ClinicalReportsPrintClinicalMessageCheckbox.Name = "ClinicalReportsPrintClinicalMessageCheckbox";
        ClinicalReportsPrintClinicalMessageCheckbox.Size = new System.Drawing.Size(127, 17);
        ClinicalReportsPrintClinicalMessageCheckbox.TabIndex = 1;
        ClinicalReportsPrintClinicalMessageCheckbox.Text = "Print clinical message";
        ClinicalReportsPrintClinicalMessageCheckbox.UseVisualStyleBackColor = true;
        // 
        // ClinicalReportsConditionalAntibioticReportingCheckbox
        // 
        ClinicalReportsConditionalAntibioticReportingCheckbox.AutoSize = true;
        ClinicalReportsConditionalAntibioticReportingCheckbox.Checked = true;
        ClinicalReportsConditionalAntibioticReportingCheckbox.CheckState = CheckState.Checked;
        ClinicalReportsConditionalAntibioticReportingCheckbox.Location = new System.Drawing.Point(6, 19);
        ClinicalReportsConditionalAntibioticReportingCheckbox.Name = "ClinicalReportsConditionalAntibioticReportingCheckbox";
        ClinicalReportsConditionalAntibioticReportingCheckbox.Size = new System.Drawing.Size(167, 17);
        ClinicalReportsConditionalAntibioticReportingCheckbox.TabIndex = 0;
        ClinicalReportsConditionalAntibioticReportingCheckbox.Text = "Conditional antibiotic reporting";
        ClinicalReportsConditionalAntibioticReportingCheckbox.UseVisualStyleBackColor = true;
        // 
        // SelectReportFields
        // 
        AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
        AutoScaleMode = AutoScaleMode.Font;
        CancelButton = Cancel_Button;
        ClientSize = new System.Drawing.Size(521, 545);
        Controls.Add(ClinicalReportsOptionsGroupBox);
        Controls.Add(FontButton);
        Controls.Add(Cancel_Button);
        Controls.Add(OkButton);
        Controls.Add(AntibioticResultsGroupBox);
        Controls.Add(SelectDataFieldsGroupBox);
        MinimumSize = new System.Drawing.Size(537, 584);
        Name = "SelectReportFields";
        SizeGripStyle = SizeGripStyle.Hide;
        Text = "Data fields";
        SelectDataFieldsGroupBox.ResumeLayout(false);
        ResultsFieldsGroupBox.ResumeLayout(false);
        TopLeftFieldsGroupBox.ResumeLayout(false);
        TopRightFieldsGroupBox.ResumeLayout(false);
        AntibioticResultsGroupBox.ResumeLayout(false);
        AntibioticResultsGroupBox.PerformLayout();
        ClinicalReportsOptionsGroupBox.ResumeLayout(false);
        ClinicalReportsOptionsGroupBox.PerformLayout();
        Load += LoadData;
        ResumeLayout(false);
    }
}
