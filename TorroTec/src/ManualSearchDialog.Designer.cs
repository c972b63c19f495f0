namespace TorroTec
{
    partial class ManualSearchDialog
    {
        internal System.Windows.Forms.TextBox ManualSearchTextBox;
        internal DoubleBufferedDataGridView ManualEntriesDataGrid;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.ManualSearchTextBox = new System.Windows.Forms.TextBox();
            this.ManualSearchTextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.SearchTermAdded);
            this.ManualEntriesDataGrid = new DoubleBufferedDataGridView();
            this.ManualEntriesDataGrid.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.DeleteButtonPressed);
            ((System.ComponentModel.ISupportInitialize)(this.ManualEntriesDataGrid)).BeginInit();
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
            this.Cancel_Button.Location = new System.Drawing.Point(141, 252);
            this.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No;
            //
            //OkButton
            //
            this.OkButton.Location = new System.Drawing.Point(9, 252);
            this.OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
            //
            //ManualSearchTextBox
            //
            this.ManualSearchTextBox.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.ManualSearchTextBox.Location = new System.Drawing.Point(12, 81);
            this.ManualSearchTextBox.Name = "ManualSearchTextBox";
            this.ManualSearchTextBox.Size = new System.Drawing.Size(260, 20);
            this.ManualSearchTextBox.TabIndex = 3;
            //
            //ManualEntriesDataGrid
            //
            this.ManualEntriesDataGrid.AllowUserToAddRows = false;
            this.ManualEntriesDataGrid.AllowUserToDeleteRows = false;
            this.ManualEntriesDataGrid.AllowUserToResizeRows = false;
            this.ManualEntriesDataGrid.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
            this.ManualEntriesDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.ManualEntriesDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.ManualEntriesDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.ManualEntriesDataGrid.Location = new System.Drawing.Point(12, 107);
            this.ManualEntriesDataGrid.Name = "ManualEntriesDataGrid";
            this.ManualEntriesDataGrid.RowHeadersVisible = false;
            this.ManualEntriesDataGrid.Size = new System.Drawing.Size(260, 139);
            this.ManualEntriesDataGrid.TabIndex = 4;
            //
            //ManualSearchDialog
            //
            this.ClientSize = new System.Drawing.Size(284, 287);
            this.Controls.Add(this.ManualEntriesDataGrid);
            this.Controls.Add(this.ManualSearchTextBox);
            this.Name = "ManualSearchDialog";
            this.Controls.SetChildIndex(this.NotSortedRadioButton, 0);
            this.Controls.SetChildIndex(this.AscendingRadioButton, 0);
            this.Controls.SetChildIndex(this.DescendingRadioButton, 0);
            this.Controls.SetChildIndex(this.OkButton, 0);
            this.Controls.SetChildIndex(this.Cancel_Button, 0);
            this.Controls.SetChildIndex(this.ManualSearchTextBox, 0);
            this.Controls.SetChildIndex(this.ManualEntriesDataGrid, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ManualEntriesDataGrid)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
