using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    public partial class ConfigurationFileUpgrade : FormTemplate
    {
        internal System.Windows.Forms.Label FileOriginLabel;
        internal System.Windows.Forms.ComboBox FileOriginComboBox;
        internal System.Windows.Forms.Label CodePageLabel;
        internal System.Windows.Forms.ComboBox CodePageComboBox;
        internal System.Windows.Forms.TextBox SampleText;
        internal System.Windows.Forms.Button UpgradeButton;
        internal System.Windows.Forms.Label InstructionsLabel;
        internal System.Windows.Forms.Button Cancel_Button;
        internal System.Windows.Forms.LinkLabel AdditionalInformationLinkLabel;
        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            FileOriginLabel = new Label();
            FileOriginComboBox = new ComboBox();
            FileOriginComboBox.SelectedIndexChanged += new EventHandler(FileOriginChanged);
            CodePageLabel = new Label();
            CodePageComboBox = new ComboBox();
            CodePageComboBox.SelectedValueChanged += new EventHandler(CodePageChanged);
            SampleText = new TextBox();
            UpgradeButton = new Button();
            UpgradeButton.Click += new EventHandler(UpgradeButton_Click);
            InstructionsLabel = new Label();
            Cancel_Button = new Button();
            AdditionalInformationLinkLabel = new LinkLabel();
            AdditionalInformationLinkLabel.LinkClicked += new LinkLabelLinkClickedEventHandler(MoreInformationLinkLabel_LinkClicked);
            SuspendLayout();
            FileOriginLabel.AutoSize = true;
            FileOriginLabel.Location = new System.Drawing.Point(12, 60);
            FileOriginLabel.Name = "FileOriginLabel";
            FileOriginLabel.Size = new System.Drawing.Size(51, 13);
            FileOriginLabel.TabIndex = 0;
            FileOriginLabel.Text = "File origin";
            FileOriginComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            FileOriginComboBox.FormattingEnabled = true;
            FileOriginComboBox.Location = new System.Drawing.Point(15, 76);
            FileOriginComboBox.Name = "FileOriginComboBox";
            FileOriginComboBox.Size = new System.Drawing.Size(125, 21);
            FileOriginComboBox.TabIndex = 1;
            CodePageLabel.AutoSize = true;
            CodePageLabel.Location = new System.Drawing.Point(143, 60);
            CodePageLabel.Name = "CodePageLabel";
            CodePageLabel.Size = new System.Drawing.Size(70, 13);
            CodePageLabel.TabIndex = 2;
            CodePageLabel.Text = "Character set";
            CodePageComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            CodePageComboBox.FormattingEnabled = true;
            CodePageComboBox.Location = new System.Drawing.Point(146, 76);
            CodePageComboBox.Name = "CodePageComboBox";
            CodePageComboBox.Size = new System.Drawing.Size(188, 21);
            CodePageComboBox.TabIndex = 3;
            SampleText.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            SampleText.BackColor = System.Drawing.Color.White;
            SampleText.Location = new System.Drawing.Point(15, 103);
            SampleText.Multiline = true;
            SampleText.Name = "SampleText";
            SampleText.ReadOnly = true;
            SampleText.ScrollBars = ScrollBars.Both;
            SampleText.Size = new System.Drawing.Size(591, 273);
            SampleText.TabIndex = 4;
            SampleText.WordWrap = false;
            UpgradeButton.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            UpgradeButton.Location = new System.Drawing.Point(312, 382);
            UpgradeButton.Name = "UpgradeButton";
            UpgradeButton.Size = new System.Drawing.Size(144, 23);
            UpgradeButton.TabIndex = 5;
            UpgradeButton.Text = "Upgrade";
            UpgradeButton.UseVisualStyleBackColor = true;
            InstructionsLabel.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            InstructionsLabel.Location = new System.Drawing.Point(12, 9);
            InstructionsLabel.Name = "InstructionsLabel";
            InstructionsLabel.Size = new System.Drawing.Size(594, 51);
            InstructionsLabel.TabIndex = 6;
            InstructionsLabel.Text = "The file includes letters that are not in the standard Latin alphabet for English. If the text does not display correctly, change the \"File origin\" and the \"Character set\".";
            Cancel_Button.Anchor = (AnchorStyles)(AnchorStyles.Bottom | AnchorStyles.Right);
            Cancel_Button.DialogResult = DialogResult.Cancel;
            Cancel_Button.Location = new System.Drawing.Point(462, 382);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.Size = new System.Drawing.Size(144, 23);
            Cancel_Button.TabIndex = 7;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            AdditionalInformationLinkLabel.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            AdditionalInformationLinkLabel.Location = new System.Drawing.Point(340, 79);
            AdditionalInformationLinkLabel.Name = "AdditionalInformationLinkLabel";
            AdditionalInformationLinkLabel.Size = new System.Drawing.Size(266, 13);
            AdditionalInformationLinkLabel.TabIndex = 8;
            AdditionalInformationLinkLabel.TabStop = true;
            AdditionalInformationLinkLabel.Text = "Additional information";
            AdditionalInformationLinkLabel.TextAlign = System.Drawing.ContentAlignment.TopRight;
            CancelButton = Cancel_Button;
            ClientSize = new System.Drawing.Size(618, 417);
            Controls.Add(AdditionalInformationLinkLabel);
            Controls.Add(Cancel_Button);
            Controls.Add(InstructionsLabel);
            Controls.Add(UpgradeButton);
            Controls.Add(SampleText);
            Controls.Add(CodePageComboBox);
            Controls.Add(CodePageLabel);
            Controls.Add(FileOriginComboBox);
            Controls.Add(FileOriginLabel);
            Name = "ConfigurationFileUpgrade";
            Text = "Configuration file upgrade";
            Load += new System.EventHandler(LoadHandler);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
