using Microsoft.VisualBasic.CompilerServices;
namespace BacLink
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    partial class NewCodeSummary : global::TorroTec.FormTemplate
    {

        // Form overrides dispose to clean up the component list.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing)
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(Disposing);
        }

        private System.ComponentModel.IContainer components;

        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            ToolTip1 = new System.Windows.Forms.ToolTip(components);
            ViewMessageFileButton = new System.Windows.Forms.Button();
            ViewMessageFileButton.Click += new System.EventHandler(ViewMessageFileButton_Click);
            ContinueButton = new System.Windows.Forms.Button();
            ContinueButton.Click += new System.EventHandler(ContinueButton_Click);
            UndefinedCodesDataGridView = new TorroTec.DoubleBufferedDataGridView();
            UndefinedCodesDataGridView.DoubleClick += new System.EventHandler(DefineThisCode);
            UndefinedCodesDataGridView.Resize += new System.EventHandler(UndefinedCodesDataGridView_Resized);
            DefineCodesButton = new System.Windows.Forms.Button();
            DefineCodesButton.Click += new System.EventHandler(DefineThisCode);
            InstructionsLabel1 = new System.Windows.Forms.Label();
            InstructionsLabel2 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)UndefinedCodesDataGridView).BeginInit();
            this.SuspendLayout();
            // 
            // ViewMessageFileButton
            // 
            ViewMessageFileButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            ViewMessageFileButton.BackColor = System.Drawing.SystemColors.Control;
            ViewMessageFileButton.Cursor = System.Windows.Forms.Cursors.Default;
            ViewMessageFileButton.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            ViewMessageFileButton.ForeColor = System.Drawing.SystemColors.ControlText;
            ViewMessageFileButton.Location = new System.Drawing.Point(238, 233);
            ViewMessageFileButton.Name = "ViewMessageFileButton";
            ViewMessageFileButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            ViewMessageFileButton.Size = new System.Drawing.Size(255, 30);
            ViewMessageFileButton.TabIndex = 2;
            ViewMessageFileButton.Text = "&View message file";
            ViewMessageFileButton.UseVisualStyleBackColor = true;
            // 
            // ContinueButton
            // 
            ContinueButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            ContinueButton.BackColor = System.Drawing.SystemColors.Control;
            ContinueButton.Cursor = System.Windows.Forms.Cursors.Default;
            ContinueButton.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            ContinueButton.ForeColor = System.Drawing.SystemColors.ControlText;
            ContinueButton.Location = new System.Drawing.Point(499, 233);
            ContinueButton.Name = "ContinueButton";
            ContinueButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            ContinueButton.Size = new System.Drawing.Size(170, 30);
            ContinueButton.TabIndex = 3;
            ContinueButton.Text = "&Continue";
            ContinueButton.UseVisualStyleBackColor = true;
            // 
            // UndefinedCodesDataGridView
            // 
            UndefinedCodesDataGridView.AllowUserToAddRows = false;
            UndefinedCodesDataGridView.AllowUserToDeleteRows = false;
            UndefinedCodesDataGridView.AllowUserToResizeRows = false;
            UndefinedCodesDataGridView.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            UndefinedCodesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            UndefinedCodesDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            UndefinedCodesDataGridView.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            UndefinedCodesDataGridView.Location = new System.Drawing.Point(12, 50);
            UndefinedCodesDataGridView.MultiSelect = false;
            UndefinedCodesDataGridView.Name = "UndefinedCodesDataGridView";
            UndefinedCodesDataGridView.ReadOnly = true;
            UndefinedCodesDataGridView.RowHeadersVisible = false;
            UndefinedCodesDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            UndefinedCodesDataGridView.Size = new System.Drawing.Size(657, 175);
            UndefinedCodesDataGridView.TabIndex = 0;
            UndefinedCodesDataGridView.Text = "datGridList";
            // 
            // DefineCodesButton
            // 
            DefineCodesButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
            DefineCodesButton.BackColor = System.Drawing.SystemColors.Control;
            DefineCodesButton.Cursor = System.Windows.Forms.Cursors.Default;
            DefineCodesButton.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            DefineCodesButton.ForeColor = System.Drawing.SystemColors.ControlText;
            DefineCodesButton.Location = new System.Drawing.Point(12, 233);
            DefineCodesButton.Name = "DefineCodesButton";
            DefineCodesButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            DefineCodesButton.Size = new System.Drawing.Size(220, 30);
            DefineCodesButton.TabIndex = 1;
            DefineCodesButton.Text = "&Define codes";
            DefineCodesButton.UseVisualStyleBackColor = true;
            // 
            // Label1_1
            // 
            InstructionsLabel1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            InstructionsLabel1.BackColor = System.Drawing.SystemColors.Control;
            InstructionsLabel1.Cursor = System.Windows.Forms.Cursors.Default;
            InstructionsLabel1.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            InstructionsLabel1.ForeColor = System.Drawing.SystemColors.ControlText;
            InstructionsLabel1.Location = new System.Drawing.Point(12, 28);
            InstructionsLabel1.Name = "_Label1_1";
            InstructionsLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No;
            InstructionsLabel1.Size = new System.Drawing.Size(657, 19);
            InstructionsLabel1.TabIndex = 1;
            InstructionsLabel1.Text = "If you want to define the codes, choose a data field and click on 'Define codes'" +
    ".";
            // 
            // Label1_0
            // 
            InstructionsLabel2.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
            InstructionsLabel2.BackColor = System.Drawing.SystemColors.Control;
            InstructionsLabel2.Cursor = System.Windows.Forms.Cursors.Default;
            InstructionsLabel2.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            InstructionsLabel2.ForeColor = System.Drawing.SystemColors.ControlText;
            InstructionsLabel2.Location = new System.Drawing.Point(12, 9);
            InstructionsLabel2.Name = "_Label1_0";
            InstructionsLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No;
            InstructionsLabel2.Size = new System.Drawing.Size(657, 19);
            InstructionsLabel2.TabIndex = 0;
            InstructionsLabel2.Text = "BacLink did not understand the following codes.";
            // 
            // NewCodeSummary
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 14.0F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(681, 275);
            this.Controls.Add(UndefinedCodesDataGridView);
            this.Controls.Add(ViewMessageFileButton);
            this.Controls.Add(ContinueButton);
            this.Controls.Add(DefineCodesButton);
            this.Controls.Add(InstructionsLabel1);
            this.Controls.Add(InstructionsLabel2);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, Conversions.ToByte(0));
            this.Location = new System.Drawing.Point(4, 28);
            this.MinimumSize = new System.Drawing.Size(697, 314);
            this.Name = "NewCodeSummary";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Unrecognized codes";
            ((System.ComponentModel.ISupportInitialize)UndefinedCodesDataGridView).EndInit();
            this.Load += new System.EventHandler(InitializedCodesOnLoad);
            this.ResumeLayout(false);

        }

        public System.Windows.Forms.ToolTip ToolTip1;
        public System.Windows.Forms.Button ViewMessageFileButton;
        public System.Windows.Forms.Button ContinueButton;
        public TorroTec.DoubleBufferedDataGridView UndefinedCodesDataGridView;
        public System.Windows.Forms.Button DefineCodesButton;
        public System.Windows.Forms.Label InstructionsLabel1;
        public System.Windows.Forms.Label InstructionsLabel2;
    }
}
