using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    partial class UserDefinedAntibiotics : FormTemplate
    {
        [DebuggerNonUserCode()]
        public UserDefinedAntibiotics()
        {
            InitializeComponent();
        }

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool Disposing)
        {
            if (Disposing && components is object)
            {
                components.Dispose();
            }

            base.Dispose(Disposing);
        }

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        public ToolTip ToolTip1;
        public Button OkButton;
        public Button Cancel_Button;
        public TextBox AntibioticNameTextBox;
        public TextBox AntibioticCodeTextBox;
        public TextBox DiskPotencyTextBox;
        public Label AntibioticNameLabel;
        public Label AntibioticCodeLabel;
        public Label DiskPotencyLabel;
        public GroupBox Frame1;
        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            ToolTip1 = new ToolTip(components);
            OkButton = new Button();
            OkButton.Click += new EventHandler(OkButton_Click);
            Cancel_Button = new Button();
            Cancel_Button.Click += new EventHandler(Cancel_Button_Click);
            Frame1 = new GroupBox();
            AntibioticNameTextBox = new TextBox();
            AntibioticCodeTextBox = new TextBox();
            AntibioticCodeTextBox.TextChanged += new EventHandler(AntibioticCodeTextBox_TextChanged);
            AntibioticCodeTextBox.Enter += new EventHandler(AntibioticCodeTextBox_Enter);
            DiskPotencyTextBox = new TextBox();
            AntibioticNameLabel = new Label();
            AntibioticCodeLabel = new Label();
            DiskPotencyLabel = new Label();
            Frame1.SuspendLayout();
            SuspendLayout();
            OkButton.BackColor = SystemColors.Control;
            OkButton.Cursor = Cursors.Default;
            OkButton.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            OkButton.ForeColor = SystemColors.ControlText;
            OkButton.Location = new Point(202, 119);
            OkButton.Name = "OkButton";
            OkButton.RightToLeft = RightToLeft.No;
            OkButton.Size = new Size(132, 25);
            OkButton.TabIndex = 8;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            Cancel_Button.BackColor = SystemColors.Control;
            Cancel_Button.Cursor = Cursors.Default;
            Cancel_Button.DialogResult = DialogResult.Cancel;
            Cancel_Button.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            Cancel_Button.ForeColor = SystemColors.ControlText;
            Cancel_Button.Location = new Point(340, 119);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.RightToLeft = RightToLeft.No;
            Cancel_Button.Size = new Size(120, 25);
            Cancel_Button.TabIndex = 6;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            Frame1.BackColor = SystemColors.Control;
            Frame1.Controls.Add(AntibioticNameTextBox);
            Frame1.Controls.Add(AntibioticCodeTextBox);
            Frame1.Controls.Add(DiskPotencyTextBox);
            Frame1.Controls.Add(AntibioticNameLabel);
            Frame1.Controls.Add(AntibioticCodeLabel);
            Frame1.Controls.Add(DiskPotencyLabel);
            Frame1.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            Frame1.ForeColor = SystemColors.ControlText;
            Frame1.Location = new Point(10, 10);
            Frame1.Name = "Frame1";
            Frame1.Padding = new Padding(0);
            Frame1.RightToLeft = RightToLeft.No;
            Frame1.Size = new Size(450, 103);
            Frame1.TabIndex = 7;
            Frame1.TabStop = false;
            AntibioticNameTextBox.AcceptsReturn = true;
            AntibioticNameTextBox.BackColor = SystemColors.Window;
            AntibioticNameTextBox.Cursor = Cursors.IBeam;
            AntibioticNameTextBox.Enabled = false;
            AntibioticNameTextBox.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            AntibioticNameTextBox.ForeColor = SystemColors.WindowText;
            AntibioticNameTextBox.Location = new Point(200, 42);
            AntibioticNameTextBox.MaxLength = 0;
            AntibioticNameTextBox.Name = "AntibioticNameTextBox";
            AntibioticNameTextBox.RightToLeft = RightToLeft.No;
            AntibioticNameTextBox.Size = new Size(242, 20);
            AntibioticNameTextBox.TabIndex = 3;
            AntibioticNameTextBox.Text = "txtAntibioticName";
            AntibioticCodeTextBox.AcceptsReturn = true;
            AntibioticCodeTextBox.BackColor = SystemColors.Window;
            AntibioticCodeTextBox.Cursor = Cursors.IBeam;
            AntibioticCodeTextBox.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            AntibioticCodeTextBox.ForeColor = SystemColors.WindowText;
            AntibioticCodeTextBox.Location = new Point(200, 16);
            AntibioticCodeTextBox.MaxLength = 3;
            AntibioticCodeTextBox.Name = "AntibioticCodeTextBox";
            AntibioticCodeTextBox.RightToLeft = RightToLeft.No;
            AntibioticCodeTextBox.Size = new Size(62, 20);
            AntibioticCodeTextBox.TabIndex = 1;
            AntibioticCodeTextBox.Text = "txt";
            DiskPotencyTextBox.AcceptsReturn = true;
            DiskPotencyTextBox.BackColor = SystemColors.Window;
            DiskPotencyTextBox.Cursor = Cursors.IBeam;
            DiskPotencyTextBox.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            DiskPotencyTextBox.ForeColor = SystemColors.WindowText;
            DiskPotencyTextBox.Location = new Point(200, 68);
            DiskPotencyTextBox.MaxLength = 0;
            DiskPotencyTextBox.Name = "DiskPotencyTextBox";
            DiskPotencyTextBox.RightToLeft = RightToLeft.No;
            DiskPotencyTextBox.Size = new Size(82, 20);
            DiskPotencyTextBox.TabIndex = 5;
            DiskPotencyTextBox.Text = "txtDiskPotency";
            AntibioticNameLabel.AutoSize = true;
            AntibioticNameLabel.BackColor = SystemColors.Control;
            AntibioticNameLabel.Cursor = Cursors.Default;
            AntibioticNameLabel.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            AntibioticNameLabel.ForeColor = SystemColors.ControlText;
            AntibioticNameLabel.Location = new Point(3, 45);
            AntibioticNameLabel.Name = "AntibioticNameLabel";
            AntibioticNameLabel.RightToLeft = RightToLeft.No;
            AntibioticNameLabel.Size = new Size(80, 14);
            AntibioticNameLabel.TabIndex = 2;
            AntibioticNameLabel.Text = "Antibiotic name";
            AntibioticCodeLabel.AutoSize = true;
            AntibioticCodeLabel.BackColor = SystemColors.Control;
            AntibioticCodeLabel.Cursor = Cursors.Default;
            AntibioticCodeLabel.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            AntibioticCodeLabel.ForeColor = SystemColors.ControlText;
            AntibioticCodeLabel.Location = new Point(3, 19);
            AntibioticCodeLabel.Name = "AntibioticCodeLabel";
            AntibioticCodeLabel.RightToLeft = RightToLeft.No;
            AntibioticCodeLabel.Size = new Size(78, 14);
            AntibioticCodeLabel.TabIndex = 0;
            AntibioticCodeLabel.Text = "Antibiotic code";
            DiskPotencyLabel.AutoSize = true;
            DiskPotencyLabel.BackColor = SystemColors.Control;
            DiskPotencyLabel.Cursor = Cursors.Default;
            DiskPotencyLabel.Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            DiskPotencyLabel.ForeColor = SystemColors.ControlText;
            DiskPotencyLabel.Location = new Point(3, 71);
            DiskPotencyLabel.Name = "DiskPotencyLabel";
            DiskPotencyLabel.RightToLeft = RightToLeft.No;
            DiskPotencyLabel.Size = new Size(66, 14);
            DiskPotencyLabel.TabIndex = 4;
            DiskPotencyLabel.Text = "Disk content";
            AutoScaleDimensions = new SizeF(6.0f, 14.0f);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = SystemColors.Control;
            CancelButton = Cancel_Button;
            ClientSize = new System.Drawing.Size(469, 152);
            Controls.Add(OkButton);
            Controls.Add(Cancel_Button);
            Controls.Add(Frame1);
            Cursor = Cursors.Default;
            Font = new Font("Arial", 8.0f, FontStyle.Regular, GraphicsUnit.Point, 0);
            FormBorderStyle = FormBorderStyle.Sizable;
            Location = new Point(260, 303);
            MaximizeBox = false;
            MinimizeBox = false;
            MinimumSize = new Size(485, 191);
            Name = "UserDefinedAntibiotics";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "User-defined antibiotics";
            Frame1.ResumeLayout(false);
            Frame1.PerformLayout();
            ResumeLayout(false);
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.UserDefinedAntibiotics;
            AntibioticCodeLabel.Text = TorroTec_Resources.Resources.AntibioticCode;
            AntibioticNameLabel.Text = TorroTec_Resources.Resources.AntibioticName;
            DiskPotencyLabel.Text = TorroTec_Resources.Resources.DiskContent;
            OkButton.Text = TorroTec_Resources.Resources.OK1;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel1;
        }
    }
}
