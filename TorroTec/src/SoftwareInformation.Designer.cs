using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Diagnostics;
using System.Reflection;

namespace TorroTec
{
	public class SoftwareInformation : FormTemplate
	{
		private IContainer components;
		public ToolTip ToolTip1;
		private Button _CloseButton;
		private Label _TechnicalSupportLabel;
		private Label _BuildDateLabel;
		private Label _SoftwareTitle2Label;
		private Label _SwitzerlandLabel;
		private Label _AntimicrobialResistanceLabel;
		private Label _WhoLabel;
		private Label _WhoAddressLabel;
		private Label _MicrobiologyLabLabel;
		private Label _DrJalvetraLabel;
		private Label _WhoCollaboratingCentreLabel;
		private Label _UnitedStatesLabel;
		private Label _GalroviaLabel;
		private Label _GalroviaAddressLabel;
		private Label _GalroviaAddress2Label;
		private Label _EmailLabel;
		private Label _SoftwareTitleLabel;
		private Label _CopyrightLabel;
		internal LinkLabel CALNEVIODotOrgLink;
		internal LinkLabel WHOLink;
		internal Label BuildNumberTextBox;
		internal LinkLabel DrJalvetraEmail;
		internal LinkLabel HelpEmail;
		internal Label Architecture;
		internal Label ExePathLabel;
		internal Label WebsiteLabel;

		[DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		public virtual Button CloseButton
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._CloseButton;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				if (this._CloseButton != null)
				{
					this._CloseButton.Click -= this.CloseButton_Click;
				}
				this._CloseButton = value;
				if (this._CloseButton != null)
				{
					this._CloseButton.Click += this.CloseButton_Click;
				}
			}
		}

		public virtual Label TechnicalSupportLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._TechnicalSupportLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._TechnicalSupportLabel = value;
			}
		}

		public virtual Label BuildDateLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._BuildDateLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._BuildDateLabel = value;
			}
		}

		public virtual Label SoftwareTitle2Label
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._SoftwareTitle2Label;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._SoftwareTitle2Label = value;
			}
		}

		public virtual Label SwitzerlandLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._SwitzerlandLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._SwitzerlandLabel = value;
			}
		}

		public virtual Label AntimicrobialResistanceLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._AntimicrobialResistanceLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._AntimicrobialResistanceLabel = value;
			}
		}

		public virtual Label WhoLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._WhoLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._WhoLabel = value;
			}
		}

		public virtual Label WhoAddressLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._WhoAddressLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._WhoAddressLabel = value;
			}
		}

		public virtual Label MicrobiologyLabLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._MicrobiologyLabLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._MicrobiologyLabLabel = value;
			}
		}

		public virtual Label DrJalvetraLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._DrJalvetraLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._DrJalvetraLabel = value;
			}
		}

		public virtual Label WhoCollaboratingCentreLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._WhoCollaboratingCentreLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._WhoCollaboratingCentreLabel = value;
			}
		}

		public virtual Label UnitedStatesLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._UnitedStatesLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._UnitedStatesLabel = value;
			}
		}

		public virtual Label GalroviaLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._GalroviaLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._GalroviaLabel = value;
			}
		}

		public virtual Label GalroviaAddressLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._GalroviaAddressLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._GalroviaAddressLabel = value;
			}
		}

		public virtual Label GalroviaAddress2Label
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._GalroviaAddress2Label;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._GalroviaAddress2Label = value;
			}
		}

		public virtual Label EmailLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._EmailLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._EmailLabel = value;
			}
		}

		public virtual Label SoftwareTitleLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._SoftwareTitleLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._SoftwareTitleLabel = value;
			}
		}

		public virtual Label CopyrightLabel
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			get
			{
				return this._CopyrightLabel;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._CopyrightLabel = value;
			}
		}

		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.ToolTip1 = new ToolTip(this.components);
			this._CloseButton = new Button();
			this._CloseButton.Click += this.CloseButton_Click;
			this._TechnicalSupportLabel = new Label();
			this._BuildDateLabel = new Label();
			this._SoftwareTitle2Label = new Label();
			this._SwitzerlandLabel = new Label();
			this._AntimicrobialResistanceLabel = new Label();
			this._WhoLabel = new Label();
			this._WhoAddressLabel = new Label();
			this._MicrobiologyLabLabel = new Label();
			this._DrJalvetraLabel = new Label();
			this._WhoCollaboratingCentreLabel = new Label();
			this._UnitedStatesLabel = new Label();
			this._GalroviaLabel = new Label();
			this._GalroviaAddressLabel = new Label();
			this._GalroviaAddress2Label = new Label();
			this._EmailLabel = new Label();
			this._SoftwareTitleLabel = new Label();
			this._CopyrightLabel = new Label();
			this.CALNEVIODotOrgLink = new LinkLabel();
			this.CALNEVIODotOrgLink.LinkClicked += this.Link_Clicked;
			this.WHOLink = new LinkLabel();
			this.WHOLink.LinkClicked += this.Link_Clicked;
			this.BuildNumberTextBox = new Label();
			this.DrJalvetraEmail = new LinkLabel();
			this.DrJalvetraEmail.LinkClicked += this.Link_Clicked;
			this.HelpEmail = new LinkLabel();
			this.HelpEmail.LinkClicked += this.Link_Clicked;
			this.Architecture = new Label();
			this.ExePathLabel = new Label();
			this.WebsiteLabel = new Label();
			this.SuspendLayout();
			this._CloseButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
			this._CloseButton.BackColor = SystemColors.Control;
			this._CloseButton.Cursor = Cursors.Default;
			this._CloseButton.DialogResult = DialogResult.Cancel;
			this._CloseButton.Font = this.Font;
			this._CloseButton.ForeColor = SystemColors.ControlText;
			this._CloseButton.Location = new Point(1004, 346);
			this._CloseButton.Margin = new Padding(4, 4, 4, 4);
			this._CloseButton.Name = "_CloseButton";
			this._CloseButton.RightToLeft = RightToLeft.No;
			this._CloseButton.Size = new Size(97, 28);
			this._CloseButton.TabIndex = 0;
			this._CloseButton.Text = "&OK";
			this._CloseButton.UseVisualStyleBackColor = true;
			this._TechnicalSupportLabel.BackColor = System.Drawing.Color.Transparent;
			this._TechnicalSupportLabel.Cursor = Cursors.Default;
			this._TechnicalSupportLabel.Font = this.Font;
			this._TechnicalSupportLabel.ForeColor = SystemColors.ControlText;
			this._TechnicalSupportLabel.Location = new Point(15, 315);
			this._TechnicalSupportLabel.Margin = new Padding(4, 0, 4, 0);
			this._TechnicalSupportLabel.Name = "_TechnicalSupportLabel";
			this._TechnicalSupportLabel.RightToLeft = RightToLeft.No;
			this._TechnicalSupportLabel.Size = new Size(129, 23);
			this._TechnicalSupportLabel.TabIndex = 26;
			this._TechnicalSupportLabel.Text = "Technical support";
			this._BuildDateLabel.BackColor = System.Drawing.Color.Transparent;
			this._BuildDateLabel.Cursor = Cursors.Default;
			this._BuildDateLabel.Font = this.Font;
			this._BuildDateLabel.ForeColor = SystemColors.ControlText;
			this._BuildDateLabel.Location = new Point(532, 276);
			this._BuildDateLabel.Margin = new Padding(4, 0, 4, 0);
			this._BuildDateLabel.Name = "_BuildDateLabel";
			this._BuildDateLabel.RightToLeft = RightToLeft.No;
			this._BuildDateLabel.Size = new Size(220, 20);
			this._BuildDateLabel.TabIndex = 22;
			this._BuildDateLabel.Text = "Build date";
			this._SoftwareTitle2Label.BackColor = System.Drawing.Color.Transparent;
			this._SoftwareTitle2Label.Cursor = Cursors.Default;
			this._SoftwareTitle2Label.Font = this.Font;
			this._SoftwareTitle2Label.ForeColor = SystemColors.ControlText;
			this._SoftwareTitle2Label.Location = new Point(532, 242);
			this._SoftwareTitle2Label.Margin = new Padding(4, 0, 4, 0);
			this._SoftwareTitle2Label.Name = "_SoftwareTitle2Label";
			this._SoftwareTitle2Label.RightToLeft = RightToLeft.No;
			this._SoftwareTitle2Label.Size = new Size(123, 20);
			this._SoftwareTitle2Label.TabIndex = 21;
			this._SoftwareTitle2Label.Text = "Software title";
			this._SwitzerlandLabel.BackColor = System.Drawing.Color.Transparent;
			this._SwitzerlandLabel.Cursor = Cursors.Default;
			this._SwitzerlandLabel.Font = this.Font;
			this._SwitzerlandLabel.ForeColor = SystemColors.ControlText;
			this._SwitzerlandLabel.Location = new Point(532, 128);
			this._SwitzerlandLabel.Margin = new Padding(4, 0, 4, 0);
			this._SwitzerlandLabel.Name = "_SwitzerlandLabel";
			this._SwitzerlandLabel.RightToLeft = RightToLeft.No;
			this._SwitzerlandLabel.Size = new Size(343, 20);
			this._SwitzerlandLabel.TabIndex = 20;
			this._SwitzerlandLabel.Text = "Switzerland";
			this._AntimicrobialResistanceLabel.BackColor = System.Drawing.Color.Transparent;
			this._AntimicrobialResistanceLabel.Cursor = Cursors.Default;
			this._AntimicrobialResistanceLabel.Font = this.Font;
			this._AntimicrobialResistanceLabel.ForeColor = SystemColors.ControlText;
			this._AntimicrobialResistanceLabel.Location = new Point(532, 76);
			this._AntimicrobialResistanceLabel.Margin = new Padding(4, 0, 4, 0);
			this._AntimicrobialResistanceLabel.Name = "_AntimicrobialResistanceLabel";
			this._AntimicrobialResistanceLabel.RightToLeft = RightToLeft.No;
			this._AntimicrobialResistanceLabel.Size = new Size(449, 22);
			this._AntimicrobialResistanceLabel.TabIndex = 19;
			this._AntimicrobialResistanceLabel.Text = "Antimicrobial Resistance";
			this._WhoLabel.BackColor = System.Drawing.Color.Transparent;
			this._WhoLabel.Cursor = Cursors.Default;
			this._WhoLabel.Font = this.Font;
			this._WhoLabel.ForeColor = SystemColors.ControlText;
			this._WhoLabel.Location = new Point(532, 60);
			this._WhoLabel.Margin = new Padding(4, 0, 4, 0);
			this._WhoLabel.Name = "_WhoLabel";
			this._WhoLabel.RightToLeft = RightToLeft.No;
			this._WhoLabel.Size = new Size(391, 20);
			this._WhoLabel.TabIndex = 18;
			this._WhoLabel.Text = "World Health Organization";
			this._WhoAddressLabel.BackColor = System.Drawing.Color.Transparent;
			this._WhoAddressLabel.Cursor = Cursors.Default;
			this._WhoAddressLabel.Font = this.Font;
			this._WhoAddressLabel.ForeColor = SystemColors.ControlText;
			this._WhoAddressLabel.Location = new Point(532, 112);
			this._WhoAddressLabel.Margin = new Padding(4, 0, 4, 0);
			this._WhoAddressLabel.Name = "_WhoAddressLabel";
			this._WhoAddressLabel.RightToLeft = RightToLeft.No;
			this._WhoAddressLabel.Size = new Size(343, 20);
			this._WhoAddressLabel.TabIndex = 17;
			this._WhoAddressLabel.Text = "1211 Geneva 27";
			this._MicrobiologyLabLabel.BackColor = System.Drawing.Color.Transparent;
			this._MicrobiologyLabLabel.Cursor = Cursors.Default;
			this._MicrobiologyLabLabel.Font = this.Font;
			this._MicrobiologyLabLabel.ForeColor = SystemColors.ControlText;
			this._MicrobiologyLabLabel.Location = new Point(15, 142);
			this._MicrobiologyLabLabel.Margin = new Padding(4, 0, 4, 0);
			this._MicrobiologyLabLabel.Name = "_MicrobiologyLabLabel";
			this._MicrobiologyLabLabel.RightToLeft = RightToLeft.No;
			this._MicrobiologyLabLabel.Size = new Size(509, 18);
			this._MicrobiologyLabLabel.TabIndex = 16;
			this._MicrobiologyLabLabel.Text = "Department of Medicine, Division of Infectious Diseases";
			this._DrJalvetraLabel.BackColor = System.Drawing.Color.Transparent;
			this._DrJalvetraLabel.Cursor = Cursors.Default;
			this._DrJalvetraLabel.Font = this.Font;
			this._DrJalvetraLabel.ForeColor = SystemColors.ControlText;
			this._DrJalvetraLabel.Location = new Point(15, 57);
			this._DrJalvetraLabel.Margin = new Padding(4, 0, 4, 0);
			this._DrJalvetraLabel.Name = "_DrJalvetraLabel";
			this._DrJalvetraLabel.RightToLeft = RightToLeft.No;
			this._DrJalvetraLabel.Size = new Size(348, 20);
			this._DrJalvetraLabel.TabIndex = 15;
			this._DrJalvetraLabel.Text = "Jane Doe";
			this._WhoCollaboratingCentreLabel.BackColor = System.Drawing.Color.Transparent;
			this._WhoCollaboratingCentreLabel.Cursor = Cursors.Default;
			this._WhoCollaboratingCentreLabel.Font = this.Font;
			this._WhoCollaboratingCentreLabel.ForeColor = SystemColors.ControlText;
			this._WhoCollaboratingCentreLabel.Location = new Point(15, 76);
			this._WhoCollaboratingCentreLabel.Margin = new Padding(4, 0, 4, 0);
			this._WhoCollaboratingCentreLabel.Name = "_WhoCollaboratingCentreLabel";
			this._WhoCollaboratingCentreLabel.RightToLeft = RightToLeft.No;
			this._WhoCollaboratingCentreLabel.Size = new Size(459, 46);
			this._WhoCollaboratingCentreLabel.TabIndex = 14;
			this._WhoCollaboratingCentreLabel.Text = "WHO Collaborating Centre for the Surveillance of Antimicrobial Resistance";
			this._UnitedStatesLabel.BackColor = System.Drawing.Color.Transparent;
			this._UnitedStatesLabel.Cursor = Cursors.Default;
			this._UnitedStatesLabel.Font = this.Font;
			this._UnitedStatesLabel.ForeColor = SystemColors.ControlText;
			this._UnitedStatesLabel.Location = new Point(15, 197);
			this._UnitedStatesLabel.Margin = new Padding(4, 0, 4, 0);
			this._UnitedStatesLabel.Name = "_UnitedStatesLabel";
			this._UnitedStatesLabel.RightToLeft = RightToLeft.No;
			this._UnitedStatesLabel.Size = new Size(343, 18);
			this._UnitedStatesLabel.TabIndex = 13;
			this._UnitedStatesLabel.Text = "United States";
			this._GalroviaLabel.BackColor = System.Drawing.Color.Transparent;
			this._GalroviaLabel.Cursor = Cursors.Default;
			this._GalroviaLabel.Font = this.Font;
			this._GalroviaLabel.ForeColor = SystemColors.ControlText;
			this._GalroviaLabel.Location = new Point(15, 122);
			this._GalroviaLabel.Margin = new Padding(4, 0, 4, 0);
			this._GalroviaLabel.Name = "_GalroviaLabel";
			this._GalroviaLabel.RightToLeft = RightToLeft.No;
			this._GalroviaLabel.Size = new Size(300, 20);
			this._GalroviaLabel.TabIndex = 12;
			this._GalroviaLabel.Text = "Example General Hospital";
			this._GalroviaAddressLabel.BackColor = System.Drawing.Color.Transparent;
			this._GalroviaAddressLabel.Cursor = Cursors.Default;
			this._GalroviaAddressLabel.Font = this.Font;
			this._GalroviaAddressLabel.ForeColor = SystemColors.ControlText;
			this._GalroviaAddressLabel.Location = new Point(15, 161);
			this._GalroviaAddressLabel.Margin = new Padding(4, 0, 4, 0);
			this._GalroviaAddressLabel.Name = "_GalroviaAddressLabel";
			this._GalroviaAddressLabel.RightToLeft = RightToLeft.No;
			this._GalroviaAddressLabel.Size = new Size(343, 16);
			this._GalroviaAddressLabel.TabIndex = 11;
			this._GalroviaAddressLabel.Text = "100 Example Street";
			this._GalroviaAddress2Label.BackColor = System.Drawing.Color.Transparent;
			this._GalroviaAddress2Label.Cursor = Cursors.Default;
			this._GalroviaAddress2Label.Font = this.Font;
			this._GalroviaAddress2Label.ForeColor = SystemColors.ControlText;
			this._GalroviaAddress2Label.Location = new Point(15, 177);
			this._GalroviaAddress2Label.Margin = new Padding(4, 0, 4, 0);
			this._GalroviaAddress2Label.Name = "_GalroviaAddress2Label";
			this._GalroviaAddress2Label.RightToLeft = RightToLeft.No;
			this._GalroviaAddress2Label.Size = new Size(343, 18);
			this._GalroviaAddress2Label.TabIndex = 10;
			this._GalroviaAddress2Label.Text = "Example City, EX  00000";
			this._EmailLabel.BackColor = System.Drawing.Color.Transparent;
			this._EmailLabel.Cursor = Cursors.Default;
			this._EmailLabel.Font = this.Font;
			this._EmailLabel.ForeColor = SystemColors.ControlText;
			this._EmailLabel.Location = new Point(15, 271);
			this._EmailLabel.Margin = new Padding(4, 0, 4, 0);
			this._EmailLabel.Name = "_EmailLabel";
			this._EmailLabel.RightToLeft = RightToLeft.No;
			this._EmailLabel.Size = new Size(129, 38);
			this._EmailLabel.TabIndex = 4;
			this._EmailLabel.Text = "e-mail";
			this._SoftwareTitleLabel.BackColor = System.Drawing.Color.Transparent;
			this._SoftwareTitleLabel.Cursor = Cursors.Default;
			this._SoftwareTitleLabel.Font = this.Font;
			this._SoftwareTitleLabel.ForeColor = SystemColors.ControlText;
			this._SoftwareTitleLabel.Location = new Point(409, 9);
			this._SoftwareTitleLabel.Margin = new Padding(4, 0, 4, 0);
			this._SoftwareTitleLabel.Name = "_SoftwareTitleLabel";
			this._SoftwareTitleLabel.RightToLeft = RightToLeft.No;
			this._SoftwareTitleLabel.Size = new Size(167, 23);
			this._SoftwareTitleLabel.TabIndex = 2;
			this._SoftwareTitleLabel.Text = "Software title";
			this._SoftwareTitleLabel.TextAlign = ContentAlignment.TopCenter;
			this._CopyrightLabel.BackColor = System.Drawing.Color.Transparent;
			this._CopyrightLabel.Cursor = Cursors.Default;
			this._CopyrightLabel.Font = this.Font;
			this._CopyrightLabel.ForeColor = SystemColors.ControlText;
			this._CopyrightLabel.Location = new Point(532, 224);
			this._CopyrightLabel.Margin = new Padding(4, 0, 4, 0);
			this._CopyrightLabel.Name = "_CopyrightLabel";
			this._CopyrightLabel.RightToLeft = RightToLeft.No;
			this._CopyrightLabel.Size = new Size(357, 20);
			this._CopyrightLabel.TabIndex = 1;
			this._CopyrightLabel.Text = "Copyright";
			this.CALNEVIODotOrgLink.AutoSize = true;
			this.CALNEVIODotOrgLink.Font = this.Font;
			this.CALNEVIODotOrgLink.Location = new Point(149, 228);
			this.CALNEVIODotOrgLink.Margin = new Padding(4, 0, 4, 0);
			this.CALNEVIODotOrgLink.Name = "CALNEVIODotOrgLink";
			this.CALNEVIODotOrgLink.Size = new Size(91, 16);
			this.CALNEVIODotOrgLink.TabIndex = 27;
			this.CALNEVIODotOrgLink.TabStop = true;
			this.CALNEVIODotOrgLink.Text = "software.example";
			this.WHOLink.AutoSize = true;
			this.WHOLink.Font = this.Font;
			this.WHOLink.Location = new Point(532, 165);
			this.WHOLink.Margin = new Padding(4, 0, 4, 0);
			this.WHOLink.Name = "WHOLink";
			this.WHOLink.Size = new Size(272, 16);
			this.WHOLink.TabIndex = 28;
			this.WHOLink.TabStop = true;
			this.WHOLink.Text = "World Health Organization's CALNEVIO page";
			this.BuildNumberTextBox.AutoSize = true;
			this.BuildNumberTextBox.Font = this.Font;
			this.BuildNumberTextBox.Location = new Point(532, 295);
			this.BuildNumberTextBox.Margin = new Padding(4, 0, 4, 0);
			this.BuildNumberTextBox.Name = "BuildNumberTextBox";
			this.BuildNumberTextBox.Size = new Size(85, 16);
			this.BuildNumberTextBox.TabIndex = 29;
			this.BuildNumberTextBox.Text = "Build number";
			this.DrJalvetraEmail.AutoSize = true;
			this.DrJalvetraEmail.Font = this.Font;
			this.DrJalvetraEmail.Location = new Point(149, 271);
			this.DrJalvetraEmail.Margin = new Padding(4, 0, 4, 0);
			this.DrJalvetraEmail.Name = "DrJalvetraEmail";
			this.DrJalvetraEmail.Size = new Size(238, 16);
			this.DrJalvetraEmail.TabIndex = 31;
			this.DrJalvetraEmail.TabStop = true;
			this.DrJalvetraEmail.Text = "Dr. Jane Doe (jdoe@software.example)";
			this.HelpEmail.AutoSize = true;
			this.HelpEmail.Font = this.Font;
			this.HelpEmail.Location = new Point(152, 315);
			this.HelpEmail.Margin = new Padding(4, 0, 4, 0);
			this.HelpEmail.Name = "HelpEmail";
			this.HelpEmail.Size = new Size(112, 16);
			this.HelpEmail.TabIndex = 32;
			this.HelpEmail.TabStop = true;
			this.HelpEmail.Text = "help@software.example";
			this.Architecture.Location = new Point(532, 315);
			this.Architecture.Margin = new Padding(4, 0, 4, 0);
			this.Architecture.Name = "Architecture";
			this.Architecture.Size = new Size(220, 21);
			this.Architecture.TabIndex = 33;
			this.Architecture.Text = "32 or 64 bits";
			this.ExePathLabel.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
			this.ExePathLabel.AutoSize = true;
			this.ExePathLabel.Location = new Point(15, 352);
			this.ExePathLabel.Margin = new Padding(4, 0, 4, 0);
			this.ExePathLabel.Name = "ExePathLabel";
			this.ExePathLabel.Size = new Size(174, 16);
			this.ExePathLabel.TabIndex = 34;
			this.ExePathLabel.Text = "C:\\CALNEVIO\\CALNEVIO.exe";
			this.WebsiteLabel.AutoSize = true;
			this.WebsiteLabel.Location = new Point(15, 228);
			this.WebsiteLabel.Margin = new Padding(4, 0, 4, 0);
			this.WebsiteLabel.Name = "WebsiteLabel";
			this.WebsiteLabel.Size = new Size(57, 16);
			this.WebsiteLabel.TabIndex = 35;
			this.WebsiteLabel.Text = "Website";
			this.AcceptButton = this._CloseButton;
			this.AutoScaleDimensions = new SizeF(8f, 16f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.BackColor = SystemColors.Control;
			this.CancelButton = this._CloseButton;
			this.ClientSize = new Size(1115, 378);
			this.Controls.Add(this.WebsiteLabel);
			this.Controls.Add(this.ExePathLabel);
			this.Controls.Add(this.Architecture);
			this.Controls.Add(this.HelpEmail);
			this.Controls.Add(this.DrJalvetraEmail);
			this.Controls.Add(this.BuildNumberTextBox);
			this.Controls.Add(this.WHOLink);
			this.Controls.Add(this.CALNEVIODotOrgLink);
			this.Controls.Add(this._CloseButton);
			this.Controls.Add(this._TechnicalSupportLabel);
			this.Controls.Add(this._BuildDateLabel);
			this.Controls.Add(this._SoftwareTitle2Label);
			this.Controls.Add(this._SwitzerlandLabel);
			this.Controls.Add(this._AntimicrobialResistanceLabel);
			this.Controls.Add(this._WhoLabel);
			this.Controls.Add(this._WhoAddressLabel);
			this.Controls.Add(this._MicrobiologyLabLabel);
			this.Controls.Add(this._DrJalvetraLabel);
			this.Controls.Add(this._WhoCollaboratingCentreLabel);
			this.Controls.Add(this._UnitedStatesLabel);
			this.Controls.Add(this._GalroviaLabel);
			this.Controls.Add(this._GalroviaAddressLabel);
			this.Controls.Add(this._GalroviaAddress2Label);
			this.Controls.Add(this._EmailLabel);
			this.Controls.Add(this._SoftwareTitleLabel);
			this.Controls.Add(this._CopyrightLabel);
			this.Cursor = Cursors.Default;
			this.Font = this.Font;
			this.FormBorderStyle = FormBorderStyle.Sizable;
			this.Location = new Point(88, 90);
			this.Margin = new Padding(4, 4, 4, 4);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.MinimumSize = new Size(1133, 425);
			this.Name = "SoftwareInformation";
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterScreen;
			this.Text = "About";
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		public SoftwareInformation(string softwareTitle)
		{
			this.InitializeComponent();
			this.SoftwareTitleLabel.Text = softwareTitle;
			this.SoftwareTitle2Label.Text = softwareTitle;
			this.CloseButton = this._CloseButton;
			this.TechnicalSupportLabel = this._TechnicalSupportLabel;
			this.BuildDateLabel = this._BuildDateLabel;
			this.SoftwareTitle2Label = this._SoftwareTitle2Label;
			this.SwitzerlandLabel = this._SwitzerlandLabel;
			this.AntimicrobialResistanceLabel = this._AntimicrobialResistanceLabel;
			this.WhoLabel = this._WhoLabel;
			this.WhoAddressLabel = this._WhoAddressLabel;
			this.MicrobiologyLabLabel = this._MicrobiologyLabLabel;
			this.DrJalvetraLabel = this._DrJalvetraLabel;
			this.WhoCollaboratingCentreLabel = this._WhoCollaboratingCentreLabel;
			this.UnitedStatesLabel = this._UnitedStatesLabel;
			this.GalroviaLabel = this._GalroviaLabel;
			this.GalroviaAddressLabel = this._GalroviaAddressLabel;
			this.GalroviaAddress2Label = this._GalroviaAddress2Label;
			this.EmailLabel = this._EmailLabel;
			this.SoftwareTitleLabel = this._SoftwareTitleLabel;
			this.CopyrightLabel = this._CopyrightLabel;
			this._CloseButton.Name = nameof(CloseButton);
			this._TechnicalSupportLabel.Name = nameof(TechnicalSupportLabel);
			this._BuildDateLabel.Name = nameof(BuildDateLabel);
			this._SoftwareTitle2Label.Name = nameof(SoftwareTitle2Label);
			this._SwitzerlandLabel.Name = nameof(SwitzerlandLabel);
			this._AntimicrobialResistanceLabel.Name = nameof(AntimicrobialResistanceLabel);
			this._WhoLabel.Name = nameof(WhoLabel);
			this._WhoAddressLabel.Name = nameof(WhoAddressLabel);
			this._MicrobiologyLabLabel.Name = nameof(MicrobiologyLabLabel);
			this._DrJalvetraLabel.Name = nameof(DrJalvetraLabel);
			this._WhoCollaboratingCentreLabel.Name = nameof(WhoCollaboratingCentreLabel);
			this._UnitedStatesLabel.Name = nameof(UnitedStatesLabel);
			this._GalroviaLabel.Name = nameof(GalroviaLabel);
			this._GalroviaAddressLabel.Name = nameof(GalroviaAddressLabel);
			this._GalroviaAddress2Label.Name = nameof(GalroviaAddress2Label);
			this._EmailLabel.Name = nameof(EmailLabel);
			this._SoftwareTitleLabel.Name = nameof(SoftwareTitleLabel);
			this._CopyrightLabel.Name = nameof(CopyrightLabel);
		}

		protected override void ApplyTranslations()
		{
			this.CloseButton.Text = TorroTec_Resources.Resources.OK1;
			this.TechnicalSupportLabel.Text = TorroTec_Resources.Resources.TechnicalSupport;
			this.BuildDateLabel.Text = TorroTec_Resources.Resources.BuildDate;
			this.SwitzerlandLabel.Text = TorroTec_Resources.Resources.Switzerland;
			this.AntimicrobialResistanceLabel.Text = TorroTec_Resources.Resources.AntimicrobialResistance;
			this.WhoLabel.Text = TorroTec_Resources.Resources.WorldHealthOrganization;
			this.WhoAddressLabel.Text = Properties.Resources.NonTranslatedResources.WHOAddress;
			this.MicrobiologyLabLabel.Text = TorroTec_Resources.Resources.DepartmentOfMedicineDivisionOfInfectiousDiseases;
			this.DrJalvetraLabel.Text = Properties.Resources.NonTranslatedResources.DrJalvetra;
			this.WhoCollaboratingCentreLabel.Text = TorroTec_Resources.Resources.WHOCollaboratingCentreForTheSurveillanceOfAntimicrobialResistance;
			this.UnitedStatesLabel.Text = TorroTec_Resources.Resources.UnitedStates;
			this.GalroviaLabel.Text = Properties.Resources.NonTranslatedResources.SelvovexAndWomensHospital;
			this.GalroviaAddressLabel.Text = Properties.Resources.NonTranslatedResources.SelvovexAddress;
			this.GalroviaAddress2Label.Text = Properties.Resources.NonTranslatedResources.BostonMa;
			this.EmailLabel.Text = TorroTec_Resources.Resources.Email;
			this.CopyrightLabel.Text = TorroTec_Resources.Resources.Copyright;
			this.CALNEVIODotOrgLink.Text = Properties.Resources.NonTranslatedResources.CALNEVIOWebSite;
			this.WHOLink.Text = TorroTec_Resources.Resources.WhoGlobalAntimicrobialResistanceSurveillanceSystemGLASS;
			this.BuildNumberTextBox.Text = TorroTec_Resources.Resources.BuildNumber;
			this.DrJalvetraEmail.Text = Properties.Resources.NonTranslatedResources.DrJalvetraEmail;
			this.HelpEmail.Text = Properties.Resources.NonTranslatedResources.HelpEmail;
			this.WebsiteLabel.Text = TorroTec_Resources.Resources.Website;

			LinkLabel.Link link = new LinkLabel.Link(0, CALNEVIODotOrgLink.Text.Length, "https://software.example");
			this.CALNEVIODotOrgLink.Links.Add(link);

			LinkLabel.Link link2 = new LinkLabel.Link(0, WHOLink.Text.Length, "https://www.who.int/initiatives/glass");
			this.WHOLink.Links.Add(link2);

			LinkLabel.Link link3 = new LinkLabel.Link(0, DrJalvetraEmail.Text.Length, "mailto:jdoe@software.example");
			this.DrJalvetraEmail.Links.Add(link3);

			LinkLabel.Link link4 = new LinkLabel.Link(0, HelpEmail.Text.Length, "mailto:help@software.example");
			this.HelpEmail.Links.Add(link4);

			var buildDate = Misc.GetBuildDate();
			this.CopyrightLabel.Text = $"{TorroTec_Resources.Resources.Copyright} 1989-{buildDate.Year}";
			this.BuildDateLabel.Text = $"{TorroTec_Resources.Resources.BuildDate} {buildDate.ToInvarientString("yyyy-MM-dd")}";
			this.BuildNumberTextBox.Text = $"{TorroTec_Resources.Resources.BuildNumber} {SystemInfo.GetShortBuildNumber()}";
			this.Architecture.Text = $"{SystemInfo.GetSystemArchitecture()}-bit";
			this.ExePathLabel.Text = Assembly.GetEntryAssembly().Location;
		}

		private void CloseButton_Click(object eventSender, EventArgs eventArgs)
		{
			this.Close();
		}

		private void Link_Clicked(object s, LinkLabelLinkClickedEventArgs e)
		{
			e.Link.Visited = true;
			Process.Start(e.Link.LinkData.ToString());
		}
	}
}
