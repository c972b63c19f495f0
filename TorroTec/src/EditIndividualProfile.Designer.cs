namespace TorroTec
{
    partial class EditIndividualProfile
    {
        internal DoubleBufferedDataGridView ProfileDataGrid;
        internal System.Windows.Forms.Button CancelChangesButton;
        internal System.Windows.Forms.Button OkButton;

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.ProfileDataGrid = new TorroTec.DoubleBufferedDataGridView();
            this.ProfileDataGrid.RowPrePaint += new System.Windows.Forms.DataGridViewRowPrePaintEventHandler(this.SetRowBackgroundColor_Prepaint);
            this.CancelChangesButton = new System.Windows.Forms.Button();
            this.CancelChangesButton.Click += this.CancelChangesButton_Click;
            this.OkButton = new System.Windows.Forms.Button();
            this.OkButton.Click += this.OkButton_Click;
            ((System.ComponentModel.ISupportInitialize)(this.ProfileDataGrid)).BeginInit();
            this.SuspendLayout();
            //
            //ProfileDataGrid
            //
            this.ProfileDataGrid.AllowUserToAddRows = false;
            this.ProfileDataGrid.AllowUserToDeleteRows = false;
            this.ProfileDataGrid.AllowUserToResizeRows = false;
            this.ProfileDataGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ProfileDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.ProfileDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.ProfileDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.ProfileDataGrid.Location = new System.Drawing.Point(12, 12);
            this.ProfileDataGrid.Name = "ProfileDataGrid";
            this.ProfileDataGrid.RowHeadersVisible = false;
            this.ProfileDataGrid.Size = new System.Drawing.Size(715, 287);
            this.ProfileDataGrid.TabIndex = 0;
            //
            //CancelChangesButton
            //
            this.CancelChangesButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.CancelChangesButton.Location = new System.Drawing.Point(652, 305);
            this.CancelChangesButton.Name = "CancelChangesButton";
            this.CancelChangesButton.Size = new System.Drawing.Size(75, 23);
            this.CancelChangesButton.TabIndex = 1;
            this.CancelChangesButton.Text = "Cancel";
            this.CancelChangesButton.UseVisualStyleBackColor = true;
            //
            //OkButton
            //
            this.OkButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.OkButton.Location = new System.Drawing.Point(571, 305);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(75, 23);
            this.OkButton.TabIndex = 2;
            this.OkButton.Text = "OK";
            this.OkButton.UseVisualStyleBackColor = true;
            //
            //EditIndividualProfile
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(739, 340);
            this.Controls.Add((System.Windows.Forms.Control)this.OkButton);
            this.Controls.Add((System.Windows.Forms.Control)this.CancelChangesButton);
            this.Controls.Add((System.Windows.Forms.Control)this.ProfileDataGrid);
            this.MinimumSize = new System.Drawing.Size(602, 360);
            this.Name = "EditIndividualProfile";
            this.Text = "Edit antibiotic profile";
            ((System.ComponentModel.ISupportInitialize)(this.ProfileDataGrid)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
