using System.Windows.Forms;
using System.Drawing;
using System;

namespace TorroTec
{
    partial class CreateNewDirectoryDialog : FormTemplate
    {
        #region Windows Form Designer generated code
        internal System.Windows.Forms.Label RootDirectoryLabel;
        internal System.Windows.Forms.TextBox NewDirectoryTextBox;
        internal System.Windows.Forms.Button OkButton;
        internal System.Windows.Forms.Button Cancel_Button;

        /// <summary>
        /// This method is required for Windows Forms designer support.
        /// Do not change the method contents inside the source code editor. The Forms designer might
        /// not be able to load this method if it was changed manually.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            RootDirectoryLabel = new Label();
            NewDirectoryTextBox = new TextBox();
            OkButton = new Button();
            OkButton.Click += new EventHandler(OkButton_Click);
            Cancel_Button = new Button();
            this.SuspendLayout();
            // 
            // RootDirectoryLabel
            // 
            RootDirectoryLabel.AutoSize = true;
            RootDirectoryLabel.Location = new Point(12, 9);
            RootDirectoryLabel.Name = "RootDirectoryLabel";
            RootDirectoryLabel.Size = new Size(87, 13);
            RootDirectoryLabel.TabIndex = 0;
            RootDirectoryLabel.Text = "[Parent directory]";
            // 
            // NewDirectoryTextBox
            // 
            NewDirectoryTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            NewDirectoryTextBox.Location = new Point(15, 25);
            NewDirectoryTextBox.Name = "NewDirectoryTextBox";
            NewDirectoryTextBox.Size = new Size(432, 20);
            NewDirectoryTextBox.TabIndex = 1;
            // 
            // OkButton
            // 
            OkButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            OkButton.Location = new Point(225, 58);
            OkButton.Name = "OkButton";
            OkButton.Size = new Size(108, 23);
            OkButton.TabIndex = 2;
            OkButton.Text = "&OK";
            OkButton.UseVisualStyleBackColor = true;
            // 
            // Cancel_Button
            // 
            Cancel_Button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            Cancel_Button.Location = new Point(339, 58);
            Cancel_Button.Name = "Cancel_Button";
            Cancel_Button.Size = new Size(108, 23);
            Cancel_Button.TabIndex = 3;
            Cancel_Button.Text = "&Cancel";
            Cancel_Button.UseVisualStyleBackColor = true;
            // 
            // cancelButton
            // 
            CancelButton = Cancel_Button;
            // 
            // CreateNewDirectoryDialog
            // 
            this.ClientSize = new Size(459, 93);
            this.Controls.Add(Cancel_Button);
            this.Controls.Add(OkButton);
            this.Controls.Add(NewDirectoryTextBox);
            this.Controls.Add(RootDirectoryLabel);
            this.MinimumSize = new Size(357, 132);
            this.Name = "CreateNewDirectoryDialog";
            this.Text = "Create a new folder";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
