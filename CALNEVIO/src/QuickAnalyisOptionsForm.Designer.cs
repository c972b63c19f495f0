using System;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
       public class QuickAnalyisOptionsForm : FormTemplate
	   {
        #region Code Added by Designer
        internal Button Cancel_Button;
    internal Button OkButton;
    internal Label MinimumNumberOfIsolatesLabel;
    internal NumericUpDown MinimumNumberOfIsolates;
    internal Label MinimumPercentageOfIsolatesLabel;
    internal NumericUpDown MinimumPercentageOfIsolates;
    internal CheckBox NonResistanceCheckbox;
    internal CheckBox IntrinsicResistanceCheckbox;
    internal GroupBox AntibiogramGroupBox;
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.IntrinsicResistanceCheckbox = new CheckBox();
            this.NonResistanceCheckbox = new CheckBox();
            this.MinimumPercentageOfIsolates = new NumericUpDown();
            this.MinimumPercentageOfIsolatesLabel = new Label();
            this.MinimumNumberOfIsolates = new NumericUpDown();
            this.MinimumNumberOfIsolatesLabel = new Label();
            this.Cancel_Button = new Button();
            this.OkButton = new Button();
            this.OkButton.Click += new EventHandler(OkButton_Click);
            this.AntibiogramGroupBox = new GroupBox();
            ((System.ComponentModel.ISupportInitialize)this.MinimumPercentageOfIsolates).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.MinimumNumberOfIsolates).BeginInit();
            this.AntibiogramGroupBox.SuspendLayout();
            base.SuspendLayout();
            //
            //IntrinsicResistanceCheckbox
            //
            this.IntrinsicResistanceCheckbox.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
            this.IntrinsicResistanceCheckbox.AutoSize = true;
            this.IntrinsicResistanceCheckbox.Location = new System.Drawing.Point(18, 133);
            this.IntrinsicResistanceCheckbox.Name = "IntrinsicResistanceCheckbox";
            this.IntrinsicResistanceCheckbox.Size = new System.Drawing.Size(240, 24);
            this.IntrinsicResistanceCheckbox.TabIndex = 7;
            this.IntrinsicResistanceCheckbox.Text = "Use intrinsic resistance rules.";
            this.IntrinsicResistanceCheckbox.UseVisualStyleBackColor = true;
            //
            //NonResistanceCheckbox
            //
            this.NonResistanceCheckbox.AutoSize = true;
            this.NonResistanceCheckbox.Location = new System.Drawing.Point(6, 86);
            this.NonResistanceCheckbox.Name = "NonResistanceCheckbox";
            this.NonResistanceCheckbox.Size = new System.Drawing.Size(144, 24);
            this.NonResistanceCheckbox.TabIndex = 6;
            this.NonResistanceCheckbox.Text = "%Non-resistant";
            this.NonResistanceCheckbox.UseVisualStyleBackColor = true;
            //
            //MinimumPercentageOfIsolates
            //
            this.MinimumPercentageOfIsolates.Anchor = ((AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right));
            this.MinimumPercentageOfIsolates.Location = new System.Drawing.Point(485, 52);
            int[] bits1 = new int[4] { 1, 0, 0, 0 };
            this.MinimumPercentageOfIsolates.Minimum = new decimal(bits1);
            this.MinimumPercentageOfIsolates.Name = "MinimumPercentageOfIsolates";
            this.MinimumPercentageOfIsolates.Size = new System.Drawing.Size(69, 26);
            this.MinimumPercentageOfIsolates.TabIndex = 5;
            int[] bits1Value = new int[4] { 20, 0, 0, 0 };
            this.MinimumPercentageOfIsolates.Value = new decimal(bits1Value);
            //
            //MinimumPercentageOfIsolatesLabel
            //
            this.MinimumPercentageOfIsolatesLabel.AutoSize = true;
            this.MinimumPercentageOfIsolatesLabel.Location = new System.Drawing.Point(6, 54);
            this.MinimumPercentageOfIsolatesLabel.Name = "MinimumPercentageOfIsolatesLabel";
            this.MinimumPercentageOfIsolatesLabel.Size = new System.Drawing.Size(233, 20);
            this.MinimumPercentageOfIsolatesLabel.TabIndex = 4;
            this.MinimumPercentageOfIsolatesLabel.Text = "Minimum percentage of isolates";
            //
            //MinimumNumberOfIsolates
            //
            this.MinimumNumberOfIsolates.Anchor = ((AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right));
            this.MinimumNumberOfIsolates.Location = new System.Drawing.Point(485, 20);
            int[] bits2 = new int[4] { 1, 0, 0, 0 };
            this.MinimumNumberOfIsolates.Minimum = new decimal(bits2);
            this.MinimumNumberOfIsolates.Name = "MinimumNumberOfIsolates";
            this.MinimumNumberOfIsolates.Size = new System.Drawing.Size(69, 26);
            this.MinimumNumberOfIsolates.TabIndex = 3;
            int[] bits2Value = new int[4] { 20, 0, 0, 0 };
            this.MinimumNumberOfIsolates.Value = new decimal(bits2Value);
            //
            //MinimumNumberOfIsolatesLabel
            //
            this.MinimumNumberOfIsolatesLabel.AutoSize = true;
            this.MinimumNumberOfIsolatesLabel.Location = new System.Drawing.Point(6, 22);
            this.MinimumNumberOfIsolatesLabel.Name = "MinimumNumberOfIsolatesLabel";
            this.MinimumNumberOfIsolatesLabel.Size = new System.Drawing.Size(206, 20);
            this.MinimumNumberOfIsolatesLabel.TabIndex = 0;
            this.MinimumNumberOfIsolatesLabel.Text = "Minimum number of isolates";
            //
            //Cancel_Button
            //
            this.Cancel_Button.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.Cancel_Button.DialogResult = DialogResult.Cancel;
            this.Cancel_Button.Location = new System.Drawing.Point(460, 130);
            this.Cancel_Button.Name = "Cancel_Button";
            this.Cancel_Button.Size = new System.Drawing.Size(112, 29);
            this.Cancel_Button.TabIndex = 1;
            this.Cancel_Button.Text = "&Cancel";
            this.Cancel_Button.UseVisualStyleBackColor = true;
            //
            //OkButton
            //
            this.OkButton.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.OkButton.Location = new System.Drawing.Point(342, 130);
            this.OkButton.Name = "OkButton";
            this.OkButton.Size = new System.Drawing.Size(112, 29);
            this.OkButton.TabIndex = 2;
            this.OkButton.Text = "&OK";
            this.OkButton.UseVisualStyleBackColor = true;
            //
            //AntibiogramGroupBox
            //
            this.AntibiogramGroupBox.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right));
            this.AntibiogramGroupBox.Controls.Add(this.MinimumNumberOfIsolatesLabel);
            this.AntibiogramGroupBox.Controls.Add(this.MinimumPercentageOfIsolatesLabel);
            this.AntibiogramGroupBox.Controls.Add(this.MinimumPercentageOfIsolates);
            this.AntibiogramGroupBox.Controls.Add(this.NonResistanceCheckbox);
            this.AntibiogramGroupBox.Controls.Add(this.MinimumNumberOfIsolates);
            this.AntibiogramGroupBox.Location = new System.Drawing.Point(12, 12);
            this.AntibiogramGroupBox.Name = "AntibiogramGroupBox";
            this.AntibiogramGroupBox.Size = new System.Drawing.Size(560, 112);
            this.AntibiogramGroupBox.TabIndex = 8;
            this.AntibiogramGroupBox.TabStop = false;
            this.AntibiogramGroupBox.Text = "Antibiogram";
            //
            //QuickAnalyisOptionsForm
            //
            base.AutoScaleDimensions = new System.Drawing.SizeF(9.0f, 20.0f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.CancelButton = this.Cancel_Button;
            base.ClientSize = new System.Drawing.Size(584, 171);
            base.Controls.Add(this.AntibiogramGroupBox);
            base.Controls.Add(this.IntrinsicResistanceCheckbox);
            base.Controls.Add(this.OkButton);
            base.Controls.Add(this.Cancel_Button);
            this.MinimumSize = new System.Drawing.Size(606, 227);
            base.Name = "QuickAnalyisOptionsForm";
            this.Text = "Options";
            ((System.ComponentModel.ISupportInitialize)this.MinimumPercentageOfIsolates).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.MinimumNumberOfIsolates).EndInit();
            this.AntibiogramGroupBox.ResumeLayout(false);
            this.AntibiogramGroupBox.PerformLayout();
            base.ResumeLayout(false);
            base.PerformLayout();
        }
        #endregion

        public QuickAnalyisOptionsForm(int antibiogramMinimumNumberOfIsolates_, int antibiogramMinimumPercentageOfIsolates_, bool antibiogramUseNonResistanceInsteadOfSusceptibility_, bool antibiogramUseIntrinsicResistanceRules_)
        {
            this.InitializeComponent();
            this.MinimumNumberOfIsolates.Value = antibiogramMinimumNumberOfIsolates_;
            this.MinimumPercentageOfIsolates.Value = antibiogramMinimumPercentageOfIsolates_;
            this.NonResistanceCheckbox.Checked = antibiogramUseNonResistanceInsteadOfSusceptibility_;
            this.IntrinsicResistanceCheckbox.Checked = antibiogramUseIntrinsicResistanceRules_;
            this.IntrinsicResistanceCheckbox.Enabled = Globals.Laboratory.UseDynamicBreakpoints;
        }

        protected override void ApplyTranslations()
        {
            this.Text = TorroTec_Resources.Resources.Options;
            AntibiogramGroupBox.Text = TorroTec_Resources.Resources.Antibiogram;
            MinimumNumberOfIsolatesLabel.Text = TorroTec_Resources.Resources.MinimumNumberOfIsolates;
            MinimumPercentageOfIsolatesLabel.Text = TorroTec_Resources.Resources.MinimumPercentageOfIsolates;
            NonResistanceCheckbox.Text = TorroTec_Resources.Resources.PercentNonresistant;
            IntrinsicResistanceCheckbox.Text = TorroTec_Resources.Resources.UseIntrinsicResistanceRules;
        }

        public void RetrieveFormOptions(ref int antibiogramMinimumNumberOfIsolates_, ref int antibiogramMinimumPercentageOfIsolates_, ref bool antibiogramUseNonResistanceInsteadOfSusceptibility_, ref bool antibiogramUseIntrinsicResistanceRules_)
        {
            antibiogramMinimumNumberOfIsolates_ = Convert.ToInt32(this.MinimumNumberOfIsolates.Value);
            antibiogramMinimumPercentageOfIsolates_ = Convert.ToInt32(this.MinimumPercentageOfIsolates.Value);
            antibiogramUseNonResistanceInsteadOfSusceptibility_ = this.NonResistanceCheckbox.Checked;
            antibiogramUseIntrinsicResistanceRules_ = this.IntrinsicResistanceCheckbox.Checked;

        }

        private void OkButton_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
    }
}
