namespace TorroTec
{
    public partial class EnumeratedFilterDialog
    {
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.SearchValueListTextBox = new System.Windows.Forms.TextBox();
            this.SearchValueListTextBox.TextChanged += new System.EventHandler(this.SearchValueList);
            this.FilterOptionsDataGrid = new DoubleBufferedDataGridView();
            this.FilterOptionsDataGrid.CurrentCellDirtyStateChanged += new System.EventHandler(this.CommitChange);
            this.FilterOptionsDataGrid.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.SelectAllToggled);
            ((System.ComponentModel.ISupportInitialize)this.FilterOptionsDataGrid).BeginInit();
            this.SuspendLayout();
            //
            //DescendingRadioButton
            //
            this.DescendingRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            //
            //AscendingRadioButton
            //
            this.AscendingRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            //
            //NotSortedRadioButton
            //
            this.NotSortedRadioButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            //
            //Cancel_Button
            //
            this.Cancel_Button.Location = new System.Drawing.Point(143, 299);
            this.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No;
            //
            //OkButton
            //
            this.OkButton.Location = new System.Drawing.Point(12, 299);
            this.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            //
            //SearchValueListTextBox
            //
            this.SearchValueListTextBox.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right));
            this.SearchValueListTextBox.Location = new System.Drawing.Point(12, 81);
            this.SearchValueListTextBox.Name = "SearchValueListTextBox";
            this.SearchValueListTextBox.Size = new System.Drawing.Size(262, 20);
            this.SearchValueListTextBox.TabIndex = 3;
            //
            //FilterOptionsDataGrid
            //
            this.FilterOptionsDataGrid.AllowUserToAddRows = false;
            this.FilterOptionsDataGrid.AllowUserToDeleteRows = false;
            this.FilterOptionsDataGrid.AllowUserToResizeRows = false;
            this.FilterOptionsDataGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.FilterOptionsDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.FilterOptionsDataGrid.BackgroundColor = System.Drawing.SystemColors.Control;
            this.FilterOptionsDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.FilterOptionsDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.FilterOptionsDataGrid.Location = new System.Drawing.Point(12, 107);
            this.FilterOptionsDataGrid.Name = "FilterOptionsDataGrid";
            this.FilterOptionsDataGrid.RowHeadersVisible = false;
            this.FilterOptionsDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.FilterOptionsDataGrid.Size = new System.Drawing.Size(262, 186);
            this.FilterOptionsDataGrid.TabIndex = 4;
            //
            //EnumeratedFilterDialog
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(286, 334);
            this.Controls.Add(this.SearchValueListTextBox);
            this.Controls.Add(this.FilterOptionsDataGrid);
            this.MinimumSize = new System.Drawing.Size(302, 238);
            this.Name = "EnumeratedFilterDialog";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Controls.SetChildIndex(this.NotSortedRadioButton, 0);
            this.Controls.SetChildIndex(this.AscendingRadioButton, 0);
            this.Controls.SetChildIndex(this.DescendingRadioButton, 0);
            this.Controls.SetChildIndex(this.OkButton, 0);
            this.Controls.SetChildIndex(this.Cancel_Button, 0);
            this.Controls.SetChildIndex(this.FilterOptionsDataGrid, 0);
            this.Controls.SetChildIndex(this.SearchValueListTextBox, 0);
            ((System.ComponentModel.ISupportInitialize)this.FilterOptionsDataGrid).EndInit();
            this.Load += new System.EventHandler(this.LoadHandler);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal DoubleBufferedDataGridView FilterOptionsDataGrid;
        internal System.Windows.Forms.TextBox SearchValueListTextBox;
    }
}
