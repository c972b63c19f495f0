using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;

namespace CALNEVIO
{
    partial class SelectiveRuleListConfiguration : TorroTec.FormTemplate
    {
        
        //Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components is not null)
            {
                components.Dispose();
            }
            base.Dispose(Disposing);
        }

        //Required by the Windows Form Designer

        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.Button Cancel_Button;
        public System.Windows.Forms.Button OKButton;
        public System.Windows.Forms.Button CopyButton;
        public System.Windows.Forms.Button EditButton;
        public System.Windows.Forms.Button NewButton;
        public System.Windows.Forms.Button DeleteButton;
        internal TorroTec.DoubleBufferedDataGridView SelectiveRulesDataGrid;
        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.Cancel_Button = new System.Windows.Forms.Button();
            this.OKButton = new System.Windows.Forms.Button();
            this.OKButton.Click += new System.EventHandler(this.OKButton_Click);
            this.CopyButton = new System.Windows.Forms.Button();
            this.CopyButton.Click += new System.EventHandler(this.CopyButton_Click);
            this.EditButton = new System.Windows.Forms.Button();
            this.EditButton.Click += new System.EventHandler(this.EditButton_Click);
            this.NewButton = new System.Windows.Forms.Button();
            this.NewButton.Click += new System.EventHandler(this.NewButton_Click);
            this.DeleteButton = new System.Windows.Forms.Button();
            this.DeleteButton.Click += new System.EventHandler(this.DeleteButton_Click);
            this.SelectiveRulesDataGrid = new TorroTec.DoubleBufferedDataGridView();
            this.SelectiveRulesDataGrid.Resize += this.GridResized;
            ((System.ComponentModel.ISupportInitialize)this.SelectiveRulesDataGrid).BeginInit();
            this.SuspendLayout();
            this.Cancel_Button.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            this.Cancel_Button.BackColor = System.Drawing.SystemColors.Control;
            this.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default;
            this.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Cancel_Button.Font = Font;
            this.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Cancel_Button.Location = new System.Drawing.Point(520, 12);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Cancel_Button.Size = new System.Drawing.Size(79, 20);
            this.Cancel_Button.TabIndex = 7;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            this.OKButton.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            this.OKButton.BackColor = System.Drawing.SystemColors.Control;
            this.OKButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.OKButton.Font = Font;
            this.OKButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.OKButton.Location = new System.Drawing.Point(435, 12);
            this.OKButton.Name = "OKButton";
            this.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.OKButton.Size = new System.Drawing.Size(79, 20);
            this.OKButton.TabIndex = 6;
            this.OKButton.Text = "&OK";
            this.OKButton.UseVisualStyleBackColor = true;
            this.CopyButton.BackColor = System.Drawing.SystemColors.Control;
            this.CopyButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.CopyButton.Font = Font;
            this.CopyButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.CopyButton.Location = new System.Drawing.Point(267, 12);
            this.CopyButton.Name = "CopyButton";
            this.CopyButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.CopyButton.Size = new System.Drawing.Size(79, 20);
            this.CopyButton.TabIndex = 5;
            this.CopyButton.Text = "&Copy";
            this.CopyButton.UseVisualStyleBackColor = true;
            this.EditButton.BackColor = System.Drawing.SystemColors.Control;
            this.EditButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.EditButton.Font = Font;
            this.EditButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.EditButton.Location = new System.Drawing.Point(97, 12);
            this.EditButton.Name = "EditButton";
            this.EditButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.EditButton.Size = new System.Drawing.Size(79, 20);
            this.EditButton.TabIndex = 4;
            this.EditButton.Text = "&Edit";
            this.EditButton.UseVisualStyleBackColor = true;
            this.NewButton.BackColor = System.Drawing.SystemColors.Control;
            this.NewButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.NewButton.Font = Font;
            this.NewButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.NewButton.Location = new System.Drawing.Point(12, 12);
            this.NewButton.Name = "NewButton";
            this.NewButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.NewButton.Size = new System.Drawing.Size(79, 20);
            this.NewButton.TabIndex = 1;
            this.NewButton.Text = "&New";
            this.NewButton.UseVisualStyleBackColor = true;
            this.DeleteButton.BackColor = System.Drawing.SystemColors.Control;
            this.DeleteButton.Cursor = System.Windows.Forms.Cursors.Default;
            this.DeleteButton.Font = Font;
            this.DeleteButton.ForeColor = System.Drawing.SystemColors.ControlText;
            this.DeleteButton.Location = new System.Drawing.Point(182, 12);
            this.DeleteButton.Name = "DeleteButton";
            this.DeleteButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.DeleteButton.Size = new System.Drawing.Size(79, 20);
            this.DeleteButton.TabIndex = 2;
            this.DeleteButton.Text = "&Delete";
            this.DeleteButton.UseVisualStyleBackColor = true;
            this.SelectiveRulesDataGrid.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            this.SelectiveRulesDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.SelectiveRulesDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.SelectiveRulesDataGrid.Location = new System.Drawing.Point(12, 38);
            this.SelectiveRulesDataGrid.MultiSelect = false;
            this.SelectiveRulesDataGrid.Name = "SelectiveRulesDataGrid";
            this.SelectiveRulesDataGrid.ReadOnly = true;
            this.SelectiveRulesDataGrid.RowHeadersVisible = false;
            this.SelectiveRulesDataGrid.RowTemplate.Height = 24;
            this.SelectiveRulesDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.SelectiveRulesDataGrid.Size = new System.Drawing.Size(587, 177);
            this.SelectiveRulesDataGrid.TabIndex = 4;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new System.Drawing.Size(611, 227);
            this.Controls.Add(this.SelectiveRulesDataGrid);
            this.Controls.Add(this.Cancel_Button);
            this.Controls.Add(this.OKButton);
            this.Controls.Add(this.CopyButton);
            this.Controls.Add(this.EditButton);
            this.Controls.Add(this.NewButton);
            this.Controls.Add(this.DeleteButton);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = Font;
            this.Location = new System.Drawing.Point(13, 40);
            this.MinimumSize = new System.Drawing.Size(541, 175);
            this.Name = "SelectiveRuleListConfiguration";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Additional rules";
            ((System.ComponentModel.ISupportInitialize)this.SelectiveRulesDataGrid).EndInit();
            this.Load += this.LoadForm;
            this.ResumeLayout(false);
        }

    }
}
