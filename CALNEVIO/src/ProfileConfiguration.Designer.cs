#pragma warning disable CA1812
namespace CALNEVIO;

internal partial class ProfileConfiguration : TorroTec.FormTemplate
{
    private System.ComponentModel.IContainer components;

    //Form overrides dispose to clean up the component list.
    [global::System.Diagnostics.DebuggerNonUserCode()]
    protected override void Dispose(bool Disposing)
    {
        if (Disposing && components is not null)
        {
            components.Dispose();
        }
        base.Dispose(Disposing);
    }

    // NOTE: The following procedure is required by the Windows Form Designer
    // It can be modified using the Windows Form Designer.  
    // Do not modify it using the code editor.
    public System.Windows.Forms.ToolTip ToolTip1;
    public System.Windows.Forms.Button DeleteButton;
    public System.Windows.Forms.Button AddButton;
    public System.Windows.Forms.Button OkButton;
    public System.Windows.Forms.Button EditButton;
    public System.Windows.Forms.Label InstructionsLabel;
    internal TorroTec.DoubleBufferedDataGridView ProfilesDataGrid;
    public System.Windows.Forms.Button ProfileAutoconfigurationButton;

    [global::System.Diagnostics.DebuggerStepThrough()]
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
        this.DeleteButton = new System.Windows.Forms.Button();
        this.DeleteButton.Click += cmdDelete_Click;
        this.AddButton = new System.Windows.Forms.Button();
        this.AddButton.Click += cmdAdd_Click;
        this.EditButton = new System.Windows.Forms.Button();
        this.EditButton.Click += cmdEdit_Click;
        this.OkButton = new System.Windows.Forms.Button();
        this.OkButton.Click += cmdOK_Click;
        this.InstructionsLabel = new System.Windows.Forms.Label();
        this.ProfilesDataGrid = new TorroTec.DoubleBufferedDataGridView();
        this.ProfilesDataGrid.Resize += ProfileGridResized;
        this.ProfilesDataGrid.DoubleClick += ProfilesDataGrid_DoubleClick;
        this.ProfilesDataGrid.SelectionChanged += DataGridView1_SelectionChanged;
        this.ProfileAutoconfigurationButton = new System.Windows.Forms.Button();
        this.ProfileAutoconfigurationButton.Click += ProfileAutoconfigurationButton_Click;
        ((System.ComponentModel.ISupportInitialize)ProfilesDataGrid).BeginInit();
        SuspendLayout();
        DeleteButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
        DeleteButton.BackColor = System.Drawing.SystemColors.Control;
        DeleteButton.Cursor = System.Windows.Forms.Cursors.Default;
        DeleteButton.Enabled = false;
        DeleteButton.Font = Font;
        DeleteButton.ForeColor = System.Drawing.SystemColors.ControlText;
        DeleteButton.Location = new System.Drawing.Point(384, 470);
        DeleteButton.Name = "DeleteButton";
        DeleteButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        DeleteButton.Size = new System.Drawing.Size(113, 23);
        DeleteButton.TabIndex = 9;
        DeleteButton.Text = "&Delete";
        DeleteButton.UseVisualStyleBackColor = true;
        AddButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
        AddButton.BackColor = System.Drawing.SystemColors.Control;
        AddButton.Cursor = System.Windows.Forms.Cursors.Default;
        AddButton.Font = Font;
        AddButton.ForeColor = System.Drawing.SystemColors.ControlText;
        AddButton.Location = new System.Drawing.Point(265, 470);
        AddButton.Name = "AddButton";
        AddButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        AddButton.Size = new System.Drawing.Size(113, 23);
        AddButton.TabIndex = 8;
        AddButton.Text = "&Add";
        AddButton.UseVisualStyleBackColor = true;
        ProfilesDataGrid.AllowUserToAddRows = false;
        ProfilesDataGrid.AllowUserToDeleteRows = false;
        ProfilesDataGrid.AllowUserToResizeColumns = false;
        ProfilesDataGrid.AllowUserToResizeRows = false;
        ProfilesDataGrid.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
        ProfilesDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
        ProfilesDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
        ProfilesDataGrid.Location = new System.Drawing.Point(12, 43);
        ProfilesDataGrid.MultiSelect = false;
        ProfilesDataGrid.Name = "ProfilesDataGrid";
        ProfilesDataGrid.ReadOnly = true;
        ProfilesDataGrid.RowHeadersVisible = false;
        ProfilesDataGrid.RowTemplate.Height = 24;
        ProfilesDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
        ProfilesDataGrid.Size = new System.Drawing.Size(853, 421);
        ProfilesDataGrid.TabIndex = 6;
        OkButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
        OkButton.BackColor = System.Drawing.SystemColors.Control;
        OkButton.Cursor = System.Windows.Forms.Cursors.Default;
        OkButton.Font = Font;
        OkButton.ForeColor = System.Drawing.SystemColors.ControlText;
        OkButton.Location = new System.Drawing.Point(760, 470);
        OkButton.Name = "OkButton";
        OkButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        OkButton.Size = new System.Drawing.Size(105, 23);
        OkButton.TabIndex = 11;
        OkButton.Text = "&OK";
        OkButton.UseVisualStyleBackColor = true;
        EditButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
        EditButton.BackColor = System.Drawing.SystemColors.Control;
        EditButton.Cursor = System.Windows.Forms.Cursors.Default;
        EditButton.Font = Font;
        EditButton.ForeColor = System.Drawing.SystemColors.ControlText;
        EditButton.Location = new System.Drawing.Point(146, 470);
        EditButton.Name = "EditButton";
        EditButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        EditButton.Size = new System.Drawing.Size(113, 23);
        EditButton.TabIndex = 7;
        EditButton.Text = "&Edit";
        EditButton.UseVisualStyleBackColor = true;
        InstructionsLabel.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right;
        InstructionsLabel.BackColor = System.Drawing.SystemColors.Control;
        InstructionsLabel.Cursor = System.Windows.Forms.Cursors.Default;
        InstructionsLabel.Font = Font;
        InstructionsLabel.ForeColor = System.Drawing.SystemColors.ControlText;
        InstructionsLabel.Location = new System.Drawing.Point(12, 9);
        InstructionsLabel.Name = "InstructionsLabel";
        InstructionsLabel.RightToLeft = System.Windows.Forms.RightToLeft.No;
        InstructionsLabel.Size = new System.Drawing.Size(853, 31);
        InstructionsLabel.TabIndex = 0;
        InstructionsLabel.Text = "The analysis 'Resistance profiles' uses the below antibiotics to classify organisms according to their resistance phenotype.";
        ProfileAutoconfigurationButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
        ProfileAutoconfigurationButton.BackColor = System.Drawing.SystemColors.Control;
        ProfileAutoconfigurationButton.Cursor = System.Windows.Forms.Cursors.Default;
        ProfileAutoconfigurationButton.Font = Font;
        ProfileAutoconfigurationButton.ForeColor = System.Drawing.SystemColors.ControlText;
        ProfileAutoconfigurationButton.Location = new System.Drawing.Point(503, 470);
        ProfileAutoconfigurationButton.Name = "ProfileAutoconfigurationButton";
        ProfileAutoconfigurationButton.RightToLeft = System.Windows.Forms.RightToLeft.No;
        ProfileAutoconfigurationButton.Size = new System.Drawing.Size(251, 23);
        ProfileAutoconfigurationButton.TabIndex = 10;
        ProfileAutoconfigurationButton.Text = "Automatic configuration";
        ProfileAutoconfigurationButton.UseVisualStyleBackColor = true;
        AutoScaleDimensions = new System.Drawing.SizeF(6.0F, 13.0F);
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        BackColor = System.Drawing.SystemColors.Control;
        ClientSize = new System.Drawing.Size(877, 505);
        Controls.Add(ProfileAutoconfigurationButton);
        Controls.Add(ProfilesDataGrid);
        Controls.Add(DeleteButton);
        Controls.Add(AddButton);
        Controls.Add(OkButton);
        Controls.Add(EditButton);
        Controls.Add(InstructionsLabel);
        Cursor = System.Windows.Forms.Cursors.Default;
        Font = Font;
        Location = new System.Drawing.Point(46, 96);
        MinimizeBox = false;
        MinimumSize = new System.Drawing.Size(599, 348);
        Name = "ProfileConfiguration";
        ShowInTaskbar = false;
        StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
        Text = "Antibiotic profiles (Optional)";
        ((System.ComponentModel.ISupportInitialize)ProfilesDataGrid).EndInit();
        Load += ProfileConfiguration_LoadHandler;
        ResumeLayout(false);
    }
}
