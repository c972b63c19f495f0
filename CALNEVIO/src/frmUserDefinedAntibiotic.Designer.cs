using System;
using System.Drawing;
using System.Windows.Forms;

namespace CALNEVIO
{
	partial class frmUserDefinedAntibiotic : TorroTec.FormTemplate
{
	[System.Diagnostics.DebuggerNonUserCode()]
	public frmUserDefinedAntibiotic()
	{
		InitializeComponent();
	}

	//Form overrides dispose to clean up the component list.
	[System.Diagnostics.DebuggerNonUserCode()]
	protected override void Dispose(bool Disposing)
	{
		if (Disposing) {
			if (components != null) {
				components.Dispose();
			}
		}
		base.Dispose(Disposing);
	}

	//Required by the Windows Form Designer
	private System.ComponentModel.IContainer components;
	public System.Windows.Forms.ToolTip ToolTip1;
	public System.Windows.Forms.Button cmdOK;
	public System.Windows.Forms.Button cmdCancel;
	public System.Windows.Forms.TextBox txtAntibioticName;
	public System.Windows.Forms.TextBox txtAntibioticCode;
	public System.Windows.Forms.TextBox txtDiskPotency;
	public System.Windows.Forms.Label lblAntibioticName;
	public System.Windows.Forms.Label lblAntibioticCode;
	public System.Windows.Forms.Label lblDiskPotency;
	public System.Windows.Forms.GroupBox Frame1;
	//NOTE: The following procedure is required by the Windows Form Designer
	//It can be modified using the Windows Form Designer.  
	//Do not modify it using the code editor.
	[System.Diagnostics.DebuggerStepThrough()]
	private void InitializeComponent()
	{
		System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmUserDefinedAntibiotic));
		this.components = new System.ComponentModel.Container();
		this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
		this.cmdOK = new System.Windows.Forms.Button();
		this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
		this.cmdCancel = new System.Windows.Forms.Button();
		this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
		this.Frame1 = new System.Windows.Forms.GroupBox();
		this.txtAntibioticName = new System.Windows.Forms.TextBox();
		this.txtAntibioticCode = new System.Windows.Forms.TextBox();
		this.txtDiskPotency = new System.Windows.Forms.TextBox();
		this.lblAntibioticName = new System.Windows.Forms.Label();
		this.lblAntibioticCode = new System.Windows.Forms.Label();
		this.lblDiskPotency = new System.Windows.Forms.Label();
		Frame1.SuspendLayout();
		this.SuspendLayout();
		//
		//ToolTip1
		//
		this.ToolTip1.Active = true;
		this.FormBorderStyle = FormBorderStyle.Sizable;
		this.Text = "User-defined antibiotic";
		this.ClientSize = new System.Drawing.Size(382, 168);
		this.Location = new System.Drawing.Point(208, 242);
		this.MaximizeBox = false;
		this.MinimizeBox = false;
		this.ShowInTaskbar = false;
		this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
		this.Font = this.Font;
		this.AutoScaleMode = AutoScaleMode.Font;
		this.BackColor = System.Drawing.SystemColors.Control;
		this.ControlBox = true;
		this.Enabled = true;
		this.KeyPreview = false;
		this.Cursor = System.Windows.Forms.Cursors.Default;
		this.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.HelpButton = false;
		this.WindowState = System.Windows.Forms.FormWindowState.Normal;
		this.Name = "frmUserDefinedAntibiotic";
		//
		//cmdOK
		//
		this.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
		this.cmdOK.BackColor = System.Drawing.SystemColors.Control;
		this.cmdOK.Text = "&OK";
		this.cmdOK.Size = new System.Drawing.Size(105, 25);
		this.cmdOK.Location = new System.Drawing.Point(160, 136);
		this.cmdOK.TabIndex = 8;
		this.cmdOK.Font = this.Font;
		this.cmdOK.CausesValidation = true;
		this.cmdOK.Enabled = true;
		this.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText;
		this.cmdOK.Cursor = System.Windows.Forms.Cursors.Default;
		this.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.cmdOK.TabStop = true;
		this.cmdOK.Name = "cmdOK";
		//
		//cmdCancel
		//
		this.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
		this.cmdCancel.BackColor = System.Drawing.SystemColors.Control;
		this.cmdCancel.Text = "&Cancel";
		this.cmdCancel.Size = new System.Drawing.Size(105, 25);
		this.cmdCancel.Location = new System.Drawing.Point(272, 136);
		this.cmdCancel.TabIndex = 6;
		this.cmdCancel.Font = this.Font;
		this.cmdCancel.CausesValidation = true;
		this.cmdCancel.Enabled = true;
		this.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText;
		this.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default;
		this.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.cmdCancel.TabStop = true;
		this.cmdCancel.Name = "cmdCancel";
		//
		//Frame1
		//
		this.Frame1.Size = new System.Drawing.Size(369, 121);
		this.Frame1.Location = new System.Drawing.Point(8, 8);
		this.Frame1.TabIndex = 7;
		this.Frame1.Font = this.Font;
		this.Frame1.BackColor = System.Drawing.SystemColors.Control;
		this.Frame1.Enabled = true;
		this.Frame1.ForeColor = System.Drawing.SystemColors.ControlText;
		this.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.Frame1.Visible = true;
		this.Frame1.Padding = new System.Windows.Forms.Padding(0);
		this.Frame1.Name = "Frame1";
		//
		//txtAntibioticName
		//
		this.txtAntibioticName.AutoSize = false;
		this.txtAntibioticName.Enabled = false;
		this.txtAntibioticName.Size = new System.Drawing.Size(193, 19);
		this.txtAntibioticName.Location = new System.Drawing.Point(160, 56);
		this.txtAntibioticName.TabIndex = 3;
		this.txtAntibioticName.Text = "txtAntibioticName";
		this.txtAntibioticName.Font = this.Font;
		this.txtAntibioticName.AcceptsReturn = true;
		this.txtAntibioticName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left;
		this.txtAntibioticName.BackColor = System.Drawing.SystemColors.Window;
		this.txtAntibioticName.CausesValidation = true;
		this.txtAntibioticName.ForeColor = System.Drawing.SystemColors.WindowText;
		this.txtAntibioticName.HideSelection = true;
		this.txtAntibioticName.ReadOnly = false;
		this.txtAntibioticName.MaxLength = 0;
		this.txtAntibioticName.Cursor = System.Windows.Forms.Cursors.IBeam;
		this.txtAntibioticName.Multiline = false;
		this.txtAntibioticName.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.txtAntibioticName.ScrollBars = System.Windows.Forms.ScrollBars.None;
		this.txtAntibioticName.TabStop = true;
		this.txtAntibioticName.Visible = true;
		this.txtAntibioticName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
		this.txtAntibioticName.Name = "txtAntibioticName";
		//
		//txtAntibioticCode
		//
		this.txtAntibioticCode.AutoSize = false;
		this.txtAntibioticCode.Enabled = false;
		this.txtAntibioticCode.Size = new System.Drawing.Size(49, 19);
		this.txtAntibioticCode.Location = new System.Drawing.Point(160, 24);
		this.txtAntibioticCode.MaxLength = 3;
		this.txtAntibioticCode.TabIndex = 1;
		this.txtAntibioticCode.Text = "txt";
		this.txtAntibioticCode.Font = this.Font;
		this.txtAntibioticCode.AcceptsReturn = true;
		this.txtAntibioticCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Left;
		this.txtAntibioticCode.BackColor = System.Drawing.SystemColors.Window;
		this.txtAntibioticCode.CausesValidation = true;
		this.txtAntibioticCode.ForeColor = System.Drawing.SystemColors.WindowText;
		this.txtAntibioticCode.HideSelection = true;
		this.txtAntibioticCode.ReadOnly = false;
		this.txtAntibioticCode.Cursor = System.Windows.Forms.Cursors.IBeam;
		this.txtAntibioticCode.Multiline = false;
		this.txtAntibioticCode.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.txtAntibioticCode.ScrollBars = System.Windows.Forms.ScrollBars.None;
		this.txtAntibioticCode.TabStop = true;
		this.txtAntibioticCode.Visible = true;
		this.txtAntibioticCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
		this.txtAntibioticCode.Name = "txtAntibioticCode";
		//
		//txtDiskPotency
		//
		this.txtDiskPotency.AutoSize = false;
		this.txtDiskPotency.Size = new System.Drawing.Size(65, 19);
		this.txtDiskPotency.Location = new System.Drawing.Point(160, 88);
		this.txtDiskPotency.TabIndex = 5;
		this.txtDiskPotency.Text = "txtDiskPotency";
		this.txtDiskPotency.Font = this.Font;
		this.txtDiskPotency.AcceptsReturn = true;
		this.txtDiskPotency.TextAlign = System.Windows.Forms.HorizontalAlignment.Left;
		this.txtDiskPotency.BackColor = System.Drawing.SystemColors.Window;
		this.txtDiskPotency.CausesValidation = true;
		this.txtDiskPotency.Enabled = true;
		this.txtDiskPotency.ForeColor = System.Drawing.SystemColors.WindowText;
		this.txtDiskPotency.HideSelection = true;
		this.txtDiskPotency.ReadOnly = false;
		this.txtDiskPotency.MaxLength = 0;
		this.txtDiskPotency.Cursor = System.Windows.Forms.Cursors.IBeam;
		this.txtDiskPotency.Multiline = false;
		this.txtDiskPotency.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.txtDiskPotency.ScrollBars = System.Windows.Forms.ScrollBars.None;
		this.txtDiskPotency.TabStop = true;
		this.txtDiskPotency.Visible = true;
		this.txtDiskPotency.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
		this.txtDiskPotency.Name = "txtDiskPotency";
		//
		//lblAntibioticName
		//
		this.lblAntibioticName.Text = "Antibiotic name";
		this.lblAntibioticName.Size = new System.Drawing.Size(145, 25);
		this.lblAntibioticName.Location = new System.Drawing.Point(16, 56);
		this.lblAntibioticName.TabIndex = 2;
		this.lblAntibioticName.Font = this.Font;
		this.lblAntibioticName.TextAlign = System.Drawing.ContentAlignment.TopLeft;
		this.lblAntibioticName.BackColor = System.Drawing.SystemColors.Control;
		this.lblAntibioticName.Enabled = true;
		this.lblAntibioticName.ForeColor = System.Drawing.SystemColors.ControlText;
		this.lblAntibioticName.Cursor = System.Windows.Forms.Cursors.Default;
		this.lblAntibioticName.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.lblAntibioticName.UseMnemonic = true;
		this.lblAntibioticName.Visible = true;
		this.lblAntibioticName.AutoSize = false;
		this.lblAntibioticName.BorderStyle = System.Windows.Forms.BorderStyle.None;
		this.lblAntibioticName.Name = "lblAntibioticName";
		//
		//lblAntibioticCode
		//
		this.lblAntibioticCode.Text = "Antibiotic code";
		this.lblAntibioticCode.Size = new System.Drawing.Size(145, 25);
		this.lblAntibioticCode.Location = new System.Drawing.Point(16, 24);
		this.lblAntibioticCode.TabIndex = 0;
		this.lblAntibioticCode.Font = this.Font;
		this.lblAntibioticCode.TextAlign = System.Drawing.ContentAlignment.TopLeft;
		this.lblAntibioticCode.BackColor = System.Drawing.SystemColors.Control;
		this.lblAntibioticCode.Enabled = true;
		this.lblAntibioticCode.ForeColor = System.Drawing.SystemColors.ControlText;
		this.lblAntibioticCode.Cursor = System.Windows.Forms.Cursors.Default;
		this.lblAntibioticCode.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.lblAntibioticCode.UseMnemonic = true;
		this.lblAntibioticCode.Visible = true;
		this.lblAntibioticCode.AutoSize = false;
		this.lblAntibioticCode.BorderStyle = System.Windows.Forms.BorderStyle.None;
		this.lblAntibioticCode.Name = "lblAntibioticCode";
		//
		//lblDiskPotency
		//
		this.lblDiskPotency.Text = "Disk content";
		this.lblDiskPotency.Size = new System.Drawing.Size(145, 25);
		this.lblDiskPotency.Location = new System.Drawing.Point(16, 88);
		this.lblDiskPotency.TabIndex = 4;
		this.lblDiskPotency.Font = this.Font;
		this.lblDiskPotency.TextAlign = System.Drawing.ContentAlignment.TopLeft;
		this.lblDiskPotency.BackColor = System.Drawing.SystemColors.Control;
		this.lblDiskPotency.Enabled = true;
		this.lblDiskPotency.ForeColor = System.Drawing.SystemColors.ControlText;
		this.lblDiskPotency.Cursor = System.Windows.Forms.Cursors.Default;
		this.lblDiskPotency.RightToLeft = System.Windows.Forms.RightToLeft.No;
		this.lblDiskPotency.UseMnemonic = true;
		this.lblDiskPotency.Visible = true;
		this.lblDiskPotency.AutoSize = false;
		this.lblDiskPotency.BorderStyle = System.Windows.Forms.BorderStyle.None;
		this.lblDiskPotency.Name = "lblDiskPotency";
		this.Controls.Add(this.cmdOK);
		this.Controls.Add(this.cmdCancel);
		this.Controls.Add(this.Frame1);
		this.Frame1.Controls.Add(this.txtAntibioticName);
		this.Frame1.Controls.Add(this.txtAntibioticCode);
		this.Frame1.Controls.Add(this.txtDiskPotency);
		this.Frame1.Controls.Add(this.lblAntibioticName);
		this.Frame1.Controls.Add(this.lblAntibioticCode);
		this.Frame1.Controls.Add(this.lblDiskPotency);
		this.Frame1.ResumeLayout(false);
		this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmUserDefinedAntibiotic_FormClosed);
		this.ResumeLayout(false);
		this.PerformLayout();
	}
		

	protected override void ApplyTranslations()
	{
		this.Text = TorroTec.TorroTec_Resources.Resources.UserDefinedAntibiotic;
		cmdOK.Text = TorroTec.TorroTec_Resources.Resources.OK1;
		cmdCancel.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
		lblAntibioticName.Text = TorroTec.TorroTec_Resources.Resources.AntibioticName;
		lblAntibioticCode.Text = TorroTec.TorroTec_Resources.Resources.AntibioticCode;
		lblDiskPotency.Text = TorroTec.TorroTec_Resources.Resources.DiskContent;
	}
}
}
