using System.Windows.Forms;
using TorroTec;
namespace CALNEVIO.TelviRen
{
	public partial class OutputDisplay : FormTemplate
	{
		internal DoubleBufferedDataGridView OutputDisplayDataGrid;
		internal System.Windows.Forms.ComboBox OrganismFilterComboBox;
		internal System.Windows.Forms.Label OrganismFilterLabel;
		internal System.Windows.Forms.Label SpecimenFilterLabel;
		internal System.Windows.Forms.ComboBox SpecimenFilterComboBox;
		internal System.Windows.Forms.Label AnimalSpeciesFilterLabel;
		internal System.Windows.Forms.ComboBox AnimalSpeciesFilterComboBox;
		internal System.Windows.Forms.Label RowCountLabel;
		internal System.Windows.Forms.Button CloseFormButton;
		internal System.Windows.Forms.Button CopyTableButton;
		private System.Data.DataTable _validationDataTable;
		private System.Windows.Forms.BindingSource _validationBindingSource;
		//Required by the Windows Form Designer
		//	NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.OutputDisplayDataGrid = new DoubleBufferedDataGridView();
			this.OrganismFilterComboBox = new ComboBox();
			this.OrganismFilterComboBox.SelectedValueChanged += this.ApplyFiltering;
			this.OrganismFilterLabel = new Label();
			this.SpecimenFilterLabel = new Label();
			this.SpecimenFilterComboBox = new ComboBox();
			this.SpecimenFilterComboBox.SelectedValueChanged += this.ApplyFiltering;
			this.AnimalSpeciesFilterLabel = new Label();
			this.AnimalSpeciesFilterComboBox = new ComboBox();
			this.AnimalSpeciesFilterComboBox.SelectedValueChanged += this.ApplyFiltering;
			this.RowCountLabel = new Label();
			this.CloseFormButton = new Button();
			this.CopyTableButton = new Button();
			this.CopyTableButton.Click += this.CopyTableButton_Click;
			((System.ComponentModel.ISupportInitialize)this.OutputDisplayDataGrid).BeginInit();
			this.SuspendLayout();
			// 
			// OutputDisplayDataGrid
			// 
			this.OutputDisplayDataGrid.AllowUserToAddRows = false;
			this.OutputDisplayDataGrid.AllowUserToDeleteRows = false;
			this.OutputDisplayDataGrid.AllowUserToResizeRows = false;
			this.OutputDisplayDataGrid.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
			this.OutputDisplayDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader;
			this.OutputDisplayDataGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText;
			this.OutputDisplayDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.OutputDisplayDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
			this.OutputDisplayDataGrid.Location = new System.Drawing.Point(12, 52);
			this.OutputDisplayDataGrid.Name = "OutputDisplayDataGrid";
			this.OutputDisplayDataGrid.ReadOnly = true;
			this.OutputDisplayDataGrid.RowHeadersVisible = false;
			this.OutputDisplayDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.OutputDisplayDataGrid.ShowCellErrors = false;
			this.OutputDisplayDataGrid.ShowCellToolTips = false;
			this.OutputDisplayDataGrid.ShowEditingIcon = false;
			this.OutputDisplayDataGrid.ShowRowErrors = false;
			this.OutputDisplayDataGrid.Size = new System.Drawing.Size(1065, 564);
			this.OutputDisplayDataGrid.TabIndex = 5;
			// 
			// OrganismFilterComboBox
			// 
			this.OrganismFilterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.OrganismFilterComboBox.FormattingEnabled = true;
			this.OrganismFilterComboBox.Location = new System.Drawing.Point(12, 25);
			this.OrganismFilterComboBox.Name = "OrganismFilterComboBox";
			this.OrganismFilterComboBox.Size = new System.Drawing.Size(139, 21);
			this.OrganismFilterComboBox.TabIndex = 0;
			// 
			// OrganismFilterLabel
			// 
			this.OrganismFilterLabel.AutoSize = true;
			this.OrganismFilterLabel.Location = new System.Drawing.Point(12, 9);
			this.OrganismFilterLabel.Name = "OrganismFilterLabel";
			this.OrganismFilterLabel.Size = new System.Drawing.Size(51, 13);
			this.OrganismFilterLabel.TabIndex = 2;
			this.OrganismFilterLabel.Text = "Organism";
			// 
			// SpecimenFilterLabel
			// 
			this.SpecimenFilterLabel.AutoSize = true;
			this.SpecimenFilterLabel.Location = new System.Drawing.Point(157, 9);
			this.SpecimenFilterLabel.Name = "SpecimenFilterLabel";
			this.SpecimenFilterLabel.Size = new System.Drawing.Size(77, 13);
			this.SpecimenFilterLabel.TabIndex = 4;
			this.SpecimenFilterLabel.Text = "Specimen type";
			// 
			// SpecimenFilterComboBox
			// 
			this.SpecimenFilterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.SpecimenFilterComboBox.FormattingEnabled = true;
			this.SpecimenFilterComboBox.Location = new System.Drawing.Point(157, 25);
			this.SpecimenFilterComboBox.Name = "SpecimenFilterComboBox";
			this.SpecimenFilterComboBox.Size = new System.Drawing.Size(139, 21);
			this.SpecimenFilterComboBox.TabIndex = 1;
			// 
			// AnimalSpeciesFilterLabel
			// 
			this.AnimalSpeciesFilterLabel.AutoSize = true;
			this.AnimalSpeciesFilterLabel.Location = new System.Drawing.Point(302, 9);
			this.AnimalSpeciesFilterLabel.Name = "AnimalSpeciesFilterLabel";
			this.AnimalSpeciesFilterLabel.Size = new System.Drawing.Size(77, 13);
			this.AnimalSpeciesFilterLabel.TabIndex = 6;
			this.AnimalSpeciesFilterLabel.Text = "Animal species";
			// 
			// AnimalSpeciesFilterComboBox
			// 
			this.AnimalSpeciesFilterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.AnimalSpeciesFilterComboBox.FormattingEnabled = true;
			this.AnimalSpeciesFilterComboBox.Location = new System.Drawing.Point(302, 25);
			this.AnimalSpeciesFilterComboBox.Name = "AnimalSpeciesFilterComboBox";
			this.AnimalSpeciesFilterComboBox.Size = new System.Drawing.Size(139, 21);
			this.AnimalSpeciesFilterComboBox.TabIndex = 2;
			// 
			// RowCountLabel
			// 
			this.RowCountLabel.Location = new System.Drawing.Point(447, 26);
			this.RowCountLabel.Name = "RowCountLabel";
			this.RowCountLabel.Size = new System.Drawing.Size(276, 17);
			this.RowCountLabel.TabIndex = 12;
			this.RowCountLabel.Text = "Row count:";
			this.RowCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// CloseFormButton
			// 
			this.CloseFormButton.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
			this.CloseFormButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.CloseFormButton.Location = new System.Drawing.Point(944, 23);
			this.CloseFormButton.Name = "CloseFormButton";
			this.CloseFormButton.Size = new System.Drawing.Size(133, 23);
			this.CloseFormButton.TabIndex = 4;
			this.CloseFormButton.Text = "Close";
			this.CloseFormButton.UseVisualStyleBackColor = true;
			// 
			// CopyTableButton
			// 
			this.CopyTableButton.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
			this.CopyTableButton.Location = new System.Drawing.Point(801, 23);
			this.CopyTableButton.Name = "CopyTableButton";
			this.CopyTableButton.Size = new System.Drawing.Size(137, 23);
			this.CopyTableButton.TabIndex = 3;
			this.CopyTableButton.Text = "Copy table";
			this.CopyTableButton.UseVisualStyleBackColor = true;
			// 
			// OutputDisplay
			// 
			this.CancelButton = this.CloseFormButton;
			this.ClientSize = new System.Drawing.Size(1089, 628);
			this.Controls.Add(this.CloseFormButton);
			this.Controls.Add(this.CopyTableButton);
			this.Controls.Add(this.RowCountLabel);
			this.Controls.Add(this.AnimalSpeciesFilterLabel);
			this.Controls.Add(this.AnimalSpeciesFilterComboBox);
			this.Controls.Add(this.SpecimenFilterLabel);
			this.Controls.Add(this.SpecimenFilterComboBox);
			this.Controls.Add(this.OrganismFilterLabel);
			this.Controls.Add(this.OrganismFilterComboBox);
			this.Controls.Add(this.OutputDisplayDataGrid);
			this.Name = "OutputDisplay";
			this.Text = "Exported data";
			((System.ComponentModel.ISupportInitialize)this.OutputDisplayDataGrid).EndInit();
			this.Load += this.LoadHandler;
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
