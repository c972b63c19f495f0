using TorroTec;

namespace CALNEVIO
{
    partial class PanelConditionalAntibioticReporting : FormTemplate
    {
        //Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if ((components != null))
                {
                    components.Dispose();
                }
            }
            base.Dispose(Disposing);
        }

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.ToolTip ToolTip1;

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.cmbAntibioticPanel = new System.Windows.Forms.ComboBox();
            this.cmbAntibioticPanel.SelectedIndexChanged += new System.EventHandler(this.cmbAntibioticPanel_SelectedIndexChanged);
            this.cmdSelectiveReporting = new System.Windows.Forms.Button();
            this.cmdSelectiveReporting.Click += new System.EventHandler(this.cmdSelectiveReporting_Click);
            this.chkAdditionalRules = new System.Windows.Forms.CheckBox();
            this.chkAdditionalRules.CheckedChanged += new System.EventHandler(this.chkAdditionalRules_CheckedChanged);
            this.cmbNumberOfResistances = new System.Windows.Forms.ComboBox();
            this.cmbNumberOfResistances.SelectedIndexChanged += new System.EventHandler(this.cmbNumberOfResistances_SelectedIndexChanged);
            this.chkPrintIfResistant = new System.Windows.Forms.CheckBox();
            this.chkPrintIfResistant.CheckStateChanged += new System.EventHandler(this.chkPrintIfResistant_CheckStateChanged);
            this.chkPrintIfFirstLinesResistant = new System.Windows.Forms.CheckBox();
            this.chkPrintIfFirstLinesResistant.CheckStateChanged += new System.EventHandler(this.chkPrintIfFirstLinesResistant_CheckStateChanged);
            this.Label1 = new System.Windows.Forms.Label();
            this.ConditionalPanelReportingGrid = new DoubleBufferedDataGridView();
            this.ConditionalPanelReportingGrid.CellMouseUp += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.CommitCheckboxEdit);
            this.ConditionalPanelReportingGrid.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.HandleRowCheckboxes);
            this.Cancel_Button = new System.Windows.Forms.Button();
            this.OKButton = new System.Windows.Forms.Button();
            this.OKButton.Click += new System.EventHandler(this.OKButton_Click);
            this.lblNoAntibiotics = new System.Windows.Forms.Label();
            this.Label2 = new System.Windows.Forms.Label();
            this.ContentSplitContainer = new System.Windows.Forms.SplitContainer();
            this.SecondLineAbxLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)this.ConditionalPanelReportingGrid).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.ContentSplitContainer).BeginInit();
            this.ContentSplitContainer.Panel1.SuspendLayout();
            this.ContentSplitContainer.Panel2.SuspendLayout();
            this.ContentSplitContainer.SuspendLayout();
            this.SuspendLayout();
            // 
            // cmbAntibioticPanel
            // 
            this.cmbAntibioticPanel.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.cmbAntibioticPanel.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cmbAntibioticPanel.BackColor = System.Drawing.SystemColors.Window;
            this.cmbAntibioticPanel.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmbAntibioticPanel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbAntibioticPanel.Font = this.Font;
            this.cmbAntibioticPanel.ForeColor = System.Drawing.SystemColors.WindowText;
            this.cmbAntibioticPanel.Location = new System.Drawing.Point(154, 6);
            this.cmbAntibioticPanel.Name = "cmbAntibioticPanel";
            this.cmbAntibioticPanel.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmbAntibioticPanel.Size = new System.Drawing.Size(266, 21);
            this.cmbAntibioticPanel.TabIndex = 1;
            // 
            // cmdSelectiveReporting
            // 
            this.cmdSelectiveReporting.BackColor = System.Drawing.SystemColors.Control;
            this.cmdSelectiveReporting.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmdSelectiveReporting.Enabled = false;
            this.cmdSelectiveReporting.Font = this.Font;
            this.cmdSelectiveReporting.ForeColor = System.Drawing.SystemColors.ControlText;
            this.cmdSelectiveReporting.Location = new System.Drawing.Point(43, 110);
            this.cmdSelectiveReporting.Name = "cmdSelectiveReporting";
            this.cmdSelectiveReporting.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmdSelectiveReporting.Size = new System.Drawing.Size(155, 23);
            this.cmdSelectiveReporting.TabIndex = 13;
            this.cmdSelectiveReporting.Text = "&Additional rules";
            this.cmdSelectiveReporting.UseVisualStyleBackColor = true;
            // 
            // chkAdditionalRules
            // 
            this.chkAdditionalRules.BackColor = System.Drawing.SystemColors.Control;
            this.chkAdditionalRules.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkAdditionalRules.Font = this.Font;
            this.chkAdditionalRules.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkAdditionalRules.Location = new System.Drawing.Point(18, 113);
            this.chkAdditionalRules.Name = "chkAdditionalRules";
            this.chkAdditionalRules.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkAdditionalRules.Size = new System.Drawing.Size(19, 18);
            this.chkAdditionalRules.TabIndex = 12;
            this.chkAdditionalRules.UseVisualStyleBackColor = true;
            // 
            // cmbNumberOfResistances
            // 
            this.cmbNumberOfResistances.BackColor = System.Drawing.SystemColors.Window;
            this.cmbNumberOfResistances.Cursor = System.Windows.Forms.Cursors.Default;
            this.cmbNumberOfResistances.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbNumberOfResistances.Font = this.Font;
            this.cmbNumberOfResistances.ForeColor = System.Drawing.SystemColors.WindowText;
            this.cmbNumberOfResistances.Location = new System.Drawing.Point(410, 71);
            this.cmbNumberOfResistances.Name = "cmbNumberOfResistances";
            this.cmbNumberOfResistances.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.cmbNumberOfResistances.Size = new System.Drawing.Size(73, 21);
            this.cmbNumberOfResistances.TabIndex = 8;
            // 
            // chkPrintIfResistant
            // 
            this.chkPrintIfResistant.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkPrintIfResistant.BackColor = System.Drawing.SystemColors.Control;
            this.chkPrintIfResistant.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkPrintIfResistant.Font = this.Font;
            this.chkPrintIfResistant.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkPrintIfResistant.Location = new System.Drawing.Point(18, 25);
            this.chkPrintIfResistant.Name = "chkPrintIfResistant";
            this.chkPrintIfResistant.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkPrintIfResistant.Size = new System.Drawing.Size(872, 18);
            this.chkPrintIfResistant.TabIndex = 6;
            this.chkPrintIfResistant.Text = "Print all second-line antibiotics with a result of Resistant or Intermediate.";
            this.chkPrintIfResistant.UseVisualStyleBackColor = true;
            // 
            // chkPrintIfFirstLinesResistant
            // 
            this.chkPrintIfFirstLinesResistant.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.chkPrintIfFirstLinesResistant.BackColor = System.Drawing.SystemColors.Control;
            this.chkPrintIfFirstLinesResistant.Cursor = System.Windows.Forms.Cursors.Default;
            this.chkPrintIfFirstLinesResistant.Font = this.Font;
            this.chkPrintIfFirstLinesResistant.ForeColor = System.Drawing.SystemColors.ControlText;
            this.chkPrintIfFirstLinesResistant.Location = new System.Drawing.Point(18, 48);
            this.chkPrintIfFirstLinesResistant.Name = "chkPrintIfFirstLinesResistant";
            this.chkPrintIfFirstLinesResistant.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.chkPrintIfFirstLinesResistant.Size = new System.Drawing.Size(872, 18);
            this.chkPrintIfFirstLinesResistant.TabIndex = 7;
            this.chkPrintIfFirstLinesResistant.Text = "Print all second-line antibiotics if the isolate is resistant to multiple first-li" +
    "ne antibiotics.";
            this.chkPrintIfFirstLinesResistant.UseVisualStyleBackColor = true;
            // 
            // Label1
            // 
            this.Label1.BackColor = System.Drawing.SystemColors.Control;
            this.Label1.Cursor = System.Windows.Forms.Cursors.Default;
            this.Label1.Font = this.Font;
            this.Label1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Label1.Location = new System.Drawing.Point(79, 74);
            this.Label1.Name = "Label1";
            this.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Label1.Size = new System.Drawing.Size(325, 15);
            this.Label1.TabIndex = 11;
            this.Label1.Text = "Resistant or intermediate to how many antibiotics?";
            // 
            // ConditionalPanelReportingGrid
            // 
            this.ConditionalPanelReportingGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ConditionalPanelReportingGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.ConditionalPanelReportingGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.ConditionalPanelReportingGrid.Location = new System.Drawing.Point(3, 3);
            this.ConditionalPanelReportingGrid.Name = "ConditionalPanelReportingGrid";
            this.ConditionalPanelReportingGrid.RowTemplate.Height = 24;
            this.ConditionalPanelReportingGrid.Size = new System.Drawing.Size(887, 269);
            this.ConditionalPanelReportingGrid.TabIndex = 1;
            // 
            // Cancel_Button
            // 
            this.Cancel_Button.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.Cancel_Button.BackColor = System.Drawing.SystemColors.Control;
            this.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default;
            this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Cancel_Button.Font = this.Font;
            this.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Cancel_Button.Location = new System.Drawing.Point(791, 477);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Cancel_Button.Size = new System.Drawing.Size(116, 23);
            this.Cancel_Button.TabIndex = 10;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            // 
            // OKButton
            // 
            this.OKButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.OKButton.BackColor = System.Drawing.SystemColors.Control;
            this.OKButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.OKButton.Font = this.Font;
            this.OKButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OKButton.Location = new System.Drawing.Point(669, 477);
            this.OKButton.Name = "OKButton";
            this.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OKButton.Size = new System.Drawing.Size(116, 23);
            this.OKButton.TabIndex = 9;
            this.OKButton.Text = "&OK";
            this.OKButton.UseVisualStyleBackColor = true;
            // 
            // lblNoAntibiotics
            // 
            this.lblNoAntibiotics.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblNoAntibiotics.BackColor = System.Drawing.SystemColors.Control;
            this.lblNoAntibiotics.Cursor = System.Windows.Forms.Cursors.Default;
            this.lblNoAntibiotics.Font = this.Font;
            this.lblNoAntibiotics.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblNoAntibiotics.Location = new System.Drawing.Point(3, 18);
            this.lblNoAntibiotics.Name = "lblNoAntibiotics";
            this.lblNoAntibiotics.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.lblNoAntibiotics.Size = new System.Drawing.Size(379, 21);
            this.lblNoAntibiotics.TabIndex = 4;
            this.lblNoAntibiotics.Text = "No antibiotics have been defined for this panel";
            // 
            // Label2
            // 
            this.Label2.BackColor = System.Drawing.SystemColors.Control;
            this.Label2.Cursor = System.Windows.Forms.Cursors.Default;
            this.Label2.Font = this.Font;
            this.Label2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Label2.Location = new System.Drawing.Point(11, 8);
            this.Label2.Name = "Label2";
            this.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Label2.Size = new System.Drawing.Size(141, 19);
            this.Label2.TabIndex = 0;
            this.Label2.Text = "Antibiotic panel";
            // 
            // ContentSplitContainer
            // 
            this.ContentSplitContainer.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ContentSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ContentSplitContainer.Location = new System.Drawing.Point(12, 32);
            this.ContentSplitContainer.Name = "ContentSplitContainer";
            this.ContentSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // ContentSplitContainer.Panel1
            // 
            this.ContentSplitContainer.Panel1.Controls.Add(this.ConditionalPanelReportingGrid);
            this.ContentSplitContainer.Panel1.Controls.Add(this.lblNoAntibiotics);
            // 
            // ContentSplitContainer.Panel2
            // 
            this.ContentSplitContainer.Panel2.Controls.Add(this.SecondLineAbxLabel);
            this.ContentSplitContainer.Panel2.Controls.Add(this.cmdSelectiveReporting);
            this.ContentSplitContainer.Panel2.Controls.Add(this.chkPrintIfResistant);
            this.ContentSplitContainer.Panel2.Controls.Add(this.chkAdditionalRules);
            this.ContentSplitContainer.Panel2.Controls.Add(this.Label1);
            this.ContentSplitContainer.Panel2.Controls.Add(this.cmbNumberOfResistances);
            this.ContentSplitContainer.Panel2.Controls.Add(this.chkPrintIfFirstLinesResistant);
            this.ContentSplitContainer.Panel2MinSize = 158;
            this.ContentSplitContainer.Size = new System.Drawing.Size(895, 439);
            this.ContentSplitContainer.SplitterDistance = 277;
            this.ContentSplitContainer.TabIndex = 11;
            // 
            // SecondLineAbxLabel
            // 
            this.SecondLineAbxLabel.AutoSize = true;
            this.SecondLineAbxLabel.Location = new System.Drawing.Point(15, 9);
            this.SecondLineAbxLabel.Name = "SecondLineAbxLabel";
            this.SecondLineAbxLabel.Size = new System.Drawing.Size(113, 13);
            this.SecondLineAbxLabel.TabIndex = 14;
            this.SecondLineAbxLabel.Text = "Second line antibiotics";
            // 
            // PanelConditionalAntibioticReporting
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new System.Drawing.Size(919, 512);
            this.Controls.Add(this.ContentSplitContainer);
            this.Controls.Add(this.cmbAntibioticPanel);
            this.Controls.Add(this.Cancel_Button);
            this.Controls.Add(this.OKButton);
            this.Controls.Add(this.Label2);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = this.Font;
            this.Location = new System.Drawing.Point(4, 30);
            this.MinimumSize = new System.Drawing.Size(935, 551);
            this.Name = "PanelConditionalAntibioticReporting";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Conditional antibiotic reporting";
            ((System.ComponentModel.ISupportInitialize)this.ConditionalPanelReportingGrid).EndInit();
            this.ContentSplitContainer.Panel1.ResumeLayout(false);
            this.ContentSplitContainer.Panel2.ResumeLayout(false);
            this.ContentSplitContainer.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.ContentSplitContainer).EndInit();
            this.ContentSplitContainer.ResumeLayout(false);
            this.Load += new System.EventHandler(this.FormLoadHandler);
            this.ResumeLayout(false);
        }
        public System.Windows.Forms.ComboBox cmbAntibioticPanel;
        public System.Windows.Forms.Button cmdSelectiveReporting;
        public System.Windows.Forms.CheckBox chkAdditionalRules;
        public System.Windows.Forms.ComboBox cmbNumberOfResistances;
        public System.Windows.Forms.CheckBox chkPrintIfResistant;
        public System.Windows.Forms.CheckBox chkPrintIfFirstLinesResistant;
        public System.Windows.Forms.Label Label1;
        internal DoubleBufferedDataGridView ConditionalPanelReportingGrid;
        public System.Windows.Forms.Button Cancel_Button;
        public System.Windows.Forms.Button OKButton;
        public System.Windows.Forms.Label lblNoAntibiotics;
        public System.Windows.Forms.Label Label2;
        internal System.Windows.Forms.SplitContainer ContentSplitContainer;
        internal System.Windows.Forms.Label SecondLineAbxLabel;
    }
}
