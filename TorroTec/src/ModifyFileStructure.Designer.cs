namespace TorroTec 
{
    partial class ModifyFileStructure 
    {
        #region Windows Form Designer generated code


        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.FileNameLabel = new global::System.Windows.Forms.Label();
            this.FieldDataGrid = new global::TorroTec.DoubleBufferedDataGridView();
            this.FieldDataGrid.Resize += new global::System.EventHandler(this.FieldDataGrid_Resize);
            this.FieldDataGrid.CellValidating += new global::System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.FieldDataGrid_TextChanged);
            this.FieldDataGrid.CellEndEdit += new global::System.Windows.Forms.DataGridViewCellEventHandler(this.FieldDataGrid_CellEndEdit);
            this.MoveUpButton = new global::System.Windows.Forms.Button();
            this.MoveUpButton.Click += new global::System.EventHandler(this.MoveUpButton_Click);
            this.MoveDownButton = new global::System.Windows.Forms.Button();
            this.MoveDownButton.Click += new global::System.EventHandler(this.MoveDownButton_Click);
            this.EditTableButton = new global::System.Windows.Forms.Button();
            this.EditTableButton.Click += new global::System.EventHandler(this.EditTableButton_Click);
            this.SaveAsButton = new global::System.Windows.Forms.Button();
            this.SaveAsButton.Click += new global::System.EventHandler(this.SaveAsButton_Click);
            this.Cancel_Button = new global::System.Windows.Forms.Button();
            ((global::System.ComponentModel.ISupportInitialize)(this.FieldDataGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // FileNameLabel
            // 
            this.FileNameLabel.AutoSize = true;
            this.FileNameLabel.Location = new global::System.Drawing.Point(12, 9);
            this.FileNameLabel.Name = "FileNameLabel";
            this.FileNameLabel.Size = new global::System.Drawing.Size(146, 13);
            this.FileNameLabel.TabIndex = 0;
            this.FileNameLabel.Text = "File name = [Target file name]";
            // 
            // FieldDataGrid
            // 
            this.FieldDataGrid.AllowUserToAddRows = false;
            this.FieldDataGrid.AllowUserToDeleteRows = false;
            this.FieldDataGrid.AllowUserToResizeColumns = false;
            this.FieldDataGrid.AllowUserToResizeRows = false;
            this.FieldDataGrid.Anchor = ((global::System.Windows.Forms.AnchorStyles)((((global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Bottom) 
            | global::System.Windows.Forms.AnchorStyles.Left) 
            | global::System.Windows.Forms.AnchorStyles.Right)));
            this.FieldDataGrid.ColumnHeadersHeightSizeMode = global::System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.FieldDataGrid.EditMode = global::System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.FieldDataGrid.Location = new global::System.Drawing.Point(12, 59);
            this.FieldDataGrid.MultiSelect = false;
            this.FieldDataGrid.Name = "FieldDataGrid";
            this.FieldDataGrid.RowHeadersVisible = false;
            this.FieldDataGrid.SelectionMode = global::System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.FieldDataGrid.Size = new global::System.Drawing.Size(843, 410);
            this.FieldDataGrid.TabIndex = 3;
            // 
            // MoveUpButton
            // 
            this.MoveUpButton.Location = new global::System.Drawing.Point(12, 30);
            this.MoveUpButton.Name = "MoveUpButton";
            this.MoveUpButton.Size = new global::System.Drawing.Size(190, 23);
            this.MoveUpButton.TabIndex = 0;
            this.MoveUpButton.Text = "Move &up";
            this.MoveUpButton.UseVisualStyleBackColor = true;
            // 
            // MoveDownButton
            // 
            this.MoveDownButton.Anchor = ((global::System.Windows.Forms.AnchorStyles)((global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Left)));
            this.MoveDownButton.Location = new global::System.Drawing.Point(208, 30);
            this.MoveDownButton.Name = "MoveDownButton";
            this.MoveDownButton.Size = new global::System.Drawing.Size(190, 23);
            this.MoveDownButton.TabIndex = 1;
            this.MoveDownButton.Text = "Move do&wn";
            this.MoveDownButton.UseVisualStyleBackColor = true;
            // 
            // EditTableButton
            // 
            this.EditTableButton.Anchor = ((global::System.Windows.Forms.AnchorStyles)((global::System.Windows.Forms.AnchorStyles.Top | global::System.Windows.Forms.AnchorStyles.Right)));
            this.EditTableButton.Location = new global::System.Drawing.Point(665, 30);
            this.EditTableButton.Name = "EditTableButton";
            this.EditTableButton.Size = new global::System.Drawing.Size(190, 23);
            this.EditTableButton.TabIndex = 2;
            this.EditTableButton.Text = "Edit &table";
            this.EditTableButton.UseVisualStyleBackColor = true;
            // 
            // SaveAsButton
            // 
            this.SaveAsButton.Anchor = ((global::System.Windows.Forms.AnchorStyles)((global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right)));
            this.SaveAsButton.Location = new global::System.Drawing.Point(469, 475);
            this.SaveAsButton.Name = "SaveAsButton";
            this.SaveAsButton.Size = new global::System.Drawing.Size(190, 23);
            this.SaveAsButton.TabIndex = 4;
            this.SaveAsButton.Text = "Save &as";
            this.SaveAsButton.UseVisualStyleBackColor = true;
            // 
            // Cancel_Button
            // 
            this.Cancel_Button.Anchor = ((global::System.Windows.Forms.AnchorStyles)((global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right)));
            this.Cancel_Button.DialogResult = global::System.Windows.Forms.DialogResult.Cancel;
            this.Cancel_Button.Location = new global::System.Drawing.Point(665, 475);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.Size = new global::System.Drawing.Size(190, 23);
            this.Cancel_Button.TabIndex = 5;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            // 
            // ModifyFileStructure
            // 
            this.CancelButton = this.Cancel_Button;
            this.ClientSize = new global::System.Drawing.Size(867, 510);
            this.Controls.Add(this.Cancel_Button);
            this.Controls.Add(this.SaveAsButton);
            this.Controls.Add(this.EditTableButton);
            this.Controls.Add(this.MoveDownButton);
            this.Controls.Add(this.MoveUpButton);
            this.Controls.Add(this.FieldDataGrid);
            this.Controls.Add(this.FileNameLabel);
            this.MinimumSize = new global::System.Drawing.Size(622, 344);
            this.Name = "ModifyFileStructure";
            this.Text = "Modify file structure";
            ((global::System.ComponentModel.ISupportInitialize)(this.FieldDataGrid)).EndInit();
            base.Load += new global::System.EventHandler(this.LoadDataFields);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal global::System.Windows.Forms.Label FileNameLabel;
        internal global::TorroTec.DoubleBufferedDataGridView FieldDataGrid;
        internal global::System.Windows.Forms.Button MoveUpButton;
        internal global::System.Windows.Forms.Button MoveDownButton;
        internal global::System.Windows.Forms.Button EditTableButton;
        internal global::System.Windows.Forms.Button SaveAsButton;
        internal global::System.Windows.Forms.Button Cancel_Button;
        
        #endregion

    }
}
