/*
 * Shows and edits a GraphOptions object that the caller passes to the constructor and reads back
 * through RetrieveFormOptions. The Load handler copies the object's titles, colour, y-axis range
 * and 3D flag into the controls. OK writes titles, range and 3D back into that same object, then
 * closes with OK. The colour button writes straight into the object when a colour is picked, so a
 * later Cancel still keeps the new colour. Cancel, the Escape key or closing the window leaves the
 * other fields as they were.
 */
using System;

namespace CALNEVIO
{
	
	public class GraphOptionsForm : TorroTec.FormTemplate
	{
		
		/// <summary>
		/// Both y-axis spinners get the same large Maximum but keep the NumericUpDown default
		/// Minimum of zero; LoadInitialOptions widens Minimum before any value is assigned. Load is
		/// subscribed here, so the stored options reach the controls only when the form is first
		/// shown.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			GraphTitleTextBox = new System.Windows.Forms.TextBox();
			GraphTitleLabel = new System.Windows.Forms.Label();
			OkButton = new System.Windows.Forms.Button();
			OkButton.Click += new System.EventHandler(OkButton_Click);
			Cancel_Button = new System.Windows.Forms.Button();
			Cancel_Button.Click += new System.EventHandler(Cancel_Button_Click);
			GraphColorDialog = new System.Windows.Forms.ColorDialog();
			GraphColorPickerButton = new System.Windows.Forms.Button();
			GraphColorPickerButton.Click += new System.EventHandler(GraphColorPickerButton_Click);
			SampleGraphColorPanel = new System.Windows.Forms.Panel();
			ThreeDCheckbox = new System.Windows.Forms.CheckBox();
			XAxisTitleTextbox = new System.Windows.Forms.TextBox();
			XAxisTitleLabel = new System.Windows.Forms.Label();
			YAxisRangeLabel = new System.Windows.Forms.Label();
			YAxisMax = new System.Windows.Forms.NumericUpDown();
			YAxisMin = new System.Windows.Forms.NumericUpDown();
			YAxisTitleTextbox = new System.Windows.Forms.TextBox();
			YAxisTitleLabel = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)YAxisMax).BeginInit();
			((System.ComponentModel.ISupportInitialize)YAxisMin).BeginInit();
			SuspendLayout();
			//
			//GraphTitleTextBox
			//
			GraphTitleTextBox.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			GraphTitleTextBox.Location = new System.Drawing.Point(152, 15);
			GraphTitleTextBox.Name = "GraphTitleTextBox";
			GraphTitleTextBox.Size = new System.Drawing.Size(306, 20);
			GraphTitleTextBox.TabIndex = 0;
			//
			//GraphTitleLabel
			//
			GraphTitleLabel.AutoSize = true;
			GraphTitleLabel.Location = new System.Drawing.Point(12, 18);
			GraphTitleLabel.Name = "GraphTitleLabel";
			GraphTitleLabel.Size = new System.Drawing.Size(55, 13);
			GraphTitleLabel.TabIndex = 1;
			GraphTitleLabel.Text = "Graph title";
			//
			//OkButton
			//
			OkButton.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			OkButton.Location = new System.Drawing.Point(253, 190);
			OkButton.Name = "OkButton";
			OkButton.Size = new System.Drawing.Size(96, 23);
			OkButton.TabIndex = 30;
			OkButton.Text = "&OK";
			OkButton.UseVisualStyleBackColor = true;
			//
			//Cancel_Button
			//
			Cancel_Button.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			Cancel_Button.Location = new System.Drawing.Point(355, 190);
			Cancel_Button.Name = "Cancel_Button";
			Cancel_Button.Size = new System.Drawing.Size(103, 23);
			Cancel_Button.TabIndex = 31;
			Cancel_Button.Text = "&Cancel";
			Cancel_Button.UseVisualStyleBackColor = true;
			//
			//GraphColorPickerButton
			//
			GraphColorPickerButton.Location = new System.Drawing.Point(55, 152);
			GraphColorPickerButton.Name = "GraphColorPickerButton";
			GraphColorPickerButton.Size = new System.Drawing.Size(146, 23);
			GraphColorPickerButton.TabIndex = 7;
			GraphColorPickerButton.Text = "Graph color";
			GraphColorPickerButton.UseVisualStyleBackColor = true;
			//
			//SampleGraphColorPanel
			//
			SampleGraphColorPanel.Location = new System.Drawing.Point(15, 152);
			SampleGraphColorPanel.Name = "SampleGraphColorPanel";
			SampleGraphColorPanel.Size = new System.Drawing.Size(34, 23);
			SampleGraphColorPanel.TabIndex = 5;
			//
			//ThreeDCheckbox
			//
			ThreeDCheckbox.AutoSize = true;
			ThreeDCheckbox.Location = new System.Drawing.Point(15, 129);
			ThreeDCheckbox.Name = "ThreeDCheckbox";
			ThreeDCheckbox.Size = new System.Drawing.Size(70, 17);
			ThreeDCheckbox.TabIndex = 6;
			ThreeDCheckbox.Text = "3D graph";
			ThreeDCheckbox.UseVisualStyleBackColor = true;
			//
			//XAxisTitleTextbox
			//
			XAxisTitleTextbox.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			XAxisTitleTextbox.Location = new System.Drawing.Point(152, 41);
			XAxisTitleTextbox.Name = "XAxisTitleTextbox";
			XAxisTitleTextbox.Size = new System.Drawing.Size(306, 20);
			XAxisTitleTextbox.TabIndex = 1;
			//
			//XAxisTitleLabel
			//
			XAxisTitleLabel.AutoSize = true;
			XAxisTitleLabel.Location = new System.Drawing.Point(12, 44);
			XAxisTitleLabel.Name = "XAxisTitleLabel";
			XAxisTitleLabel.Size = new System.Drawing.Size(55, 13);
			XAxisTitleLabel.TabIndex = 8;
			XAxisTitleLabel.Text = "X-Axis title";
			//
			//YAxisRangeLabel
			//
			YAxisRangeLabel.AutoSize = true;
			YAxisRangeLabel.Location = new System.Drawing.Point(12, 95);
			YAxisRangeLabel.Name = "YAxisRangeLabel";
			YAxisRangeLabel.Size = new System.Drawing.Size(66, 13);
			YAxisRangeLabel.TabIndex = 14;
			YAxisRangeLabel.Text = "Y-Axis range";
			//
			//YAxisMax
			//
			YAxisMax.DecimalPlaces = 3;
			YAxisMax.Location = new System.Drawing.Point(227, 93);
			YAxisMax.Maximum = new decimal(new int[] {
	276447232,
	23283,
	0,
	0
});
			YAxisMax.Name = "YAxisMax";
			YAxisMax.Size = new System.Drawing.Size(69, 20);
			YAxisMax.TabIndex = 5;
			//
			//YAxisMin
			//
			YAxisMin.DecimalPlaces = 3;
			YAxisMin.Location = new System.Drawing.Point(152, 93);
			YAxisMin.Maximum = new decimal(new int[] {
	276447232,
	23283,
	0,
	0
});
			YAxisMin.Name = "YAxisMin";
			YAxisMin.Size = new System.Drawing.Size(69, 20);
			YAxisMin.TabIndex = 4;
			//
			//YAxisTitleTextbox
			//
			YAxisTitleTextbox.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			YAxisTitleTextbox.Location = new System.Drawing.Point(152, 67);
			YAxisTitleTextbox.Name = "YAxisTitleTextbox";
			YAxisTitleTextbox.Size = new System.Drawing.Size(306, 20);
			YAxisTitleTextbox.TabIndex = 2;
			//
			//YAxisTitleLabel
			//
			YAxisTitleLabel.AutoSize = true;
			YAxisTitleLabel.Location = new System.Drawing.Point(12, 70);
			YAxisTitleLabel.Name = "YAxisTitleLabel";
			YAxisTitleLabel.Size = new System.Drawing.Size(55, 13);
			YAxisTitleLabel.TabIndex = 16;
			YAxisTitleLabel.Text = "Y-Axis title";
			//
			//GraphOptionsForm
			//
			AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			CancelButton = Cancel_Button;
			ClientSize = new System.Drawing.Size(470, 225);
			Controls.Add(XAxisTitleTextbox);
			Controls.Add(YAxisRangeLabel);
			Controls.Add(YAxisTitleLabel);
			Controls.Add(YAxisMax);
			Controls.Add(ThreeDCheckbox);
			Controls.Add(XAxisTitleLabel);
			Controls.Add(YAxisMin);
			Controls.Add(SampleGraphColorPanel);
			Controls.Add(YAxisTitleTextbox);
			Controls.Add(GraphColorPickerButton);
			Controls.Add(Cancel_Button);
			Controls.Add(OkButton);
			Controls.Add(GraphTitleLabel);
			Controls.Add(GraphTitleTextBox);
			Name = "GraphOptionsForm";
			Text = "Graph options";
			((System.ComponentModel.ISupportInitialize)YAxisMax).EndInit();
			((System.ComponentModel.ISupportInitialize)YAxisMin).EndInit();
			Load += new System.EventHandler(LoadInitialOptions);
			ResumeLayout(false);
			PerformLayout();
		}
		internal System.Windows.Forms.TextBox GraphTitleTextBox;
		internal System.Windows.Forms.Label GraphTitleLabel;
		internal System.Windows.Forms.Button OkButton;
		internal System.Windows.Forms.Button Cancel_Button;
		internal System.Windows.Forms.ColorDialog GraphColorDialog;
		internal System.Windows.Forms.Button GraphColorPickerButton;
		internal System.Windows.Forms.Panel SampleGraphColorPanel;
		internal System.Windows.Forms.CheckBox ThreeDCheckbox;
		internal System.Windows.Forms.TextBox XAxisTitleTextbox;
		internal System.Windows.Forms.Label XAxisTitleLabel;
		internal System.Windows.Forms.Label YAxisRangeLabel;
		internal System.Windows.Forms.NumericUpDown YAxisMax;
		internal System.Windows.Forms.NumericUpDown YAxisMin;
		internal System.Windows.Forms.TextBox YAxisTitleTextbox;
		internal System.Windows.Forms.Label YAxisTitleLabel;
		/// <summary>
		/// Holds the caller's own instance, not a copy. Assigning GraphColor through this property
		/// would not compile for a struct, so GraphOptions is a class and every write here reaches
		/// the caller.
		/// </summary>
		private GraphOptions UserGraphOptions { get; set; }

		public GraphOptionsForm(GraphOptions initialOptions)
		{
			
			// This call is required by the Windows Form Designer.
			InitializeComponent();

			// The initial options to display are passed in from the calling form and stored here
			UserGraphOptions = initialOptions;

		}

		/// <summary>
		/// Replaces the fixed English designer texts with localized resource strings.
		/// </summary>
		protected override void ApplyTranslations()
		{
			Text = TorroTec.TorroTec_Resources.Resources.GraphOptions;
			OkButton.Text = TorroTec.TorroTec_Resources.Resources.OK1;
			Cancel_Button.Text = TorroTec.TorroTec_Resources.Resources.Cancel1;
			GraphTitleLabel.Text = TorroTec.TorroTec_Resources.Resources.GraphTitle;
			XAxisTitleLabel.Text = TorroTec.TorroTec_Resources.Resources.XAxisTitle;
			YAxisTitleLabel.Text = TorroTec.TorroTec_Resources.Resources.YAxisTitle;
			YAxisRangeLabel.Text = TorroTec.TorroTec_Resources.Resources.YAxisRange;
			ThreeDCheckbox.Text = TorroTec.TorroTec_Resources.Resources._3DGraph;
			GraphColorPickerButton.Text = TorroTec.TorroTec_Resources.Resources.GraphColor;
		}

		/// <summary>
		/// Because this runs on Load and not in the constructor, the controls show the options as
		/// they are when the form is shown.
		/// </summary>
		private void LoadInitialOptions(object s, EventArgs e)
		{
			// A null initialOptions only fails here, with a NullReferenceException when the form
			// loads.
			GraphOptions options = UserGraphOptions;
			GraphTitleTextBox.Text = options.GraphTitle;
			GraphColorDialog.Color = options.GraphColor;
			SampleGraphColorPanel.BackColor = options.GraphColor;
			XAxisTitleTextbox.Text = options.X_AxisTitle;
			YAxisTitleTextbox.Text = options.Y_AxisTitle;
			// NumericUpDown.Value throws ArgumentOutOfRangeException outside Minimum..Maximum.
			// Minimum mirrors Maximum, so negative stored limits load and can be entered.
			YAxisMin.Minimum = -YAxisMin.Maximum;
			YAxisMax.Minimum = -YAxisMax.Maximum;
			YAxisMin.Value = options.Y_AxisMin;
			YAxisMax.Value = options.Y_AxisMax;
			ThreeDCheckbox.Checked = options.ThreeDimensionalGraph;
		}

		/// <summary>
		/// Returns the same object given to the constructor. Titles, range and 3D only change on
		/// OK, but the colour changes as soon as it is picked.
		/// </summary>
		public GraphOptions RetrieveFormOptions()
		{
			return UserGraphOptions;
		}

		private void OkButton_Click(object sender, EventArgs e)
		{
			// A second reference to the same object, so each assignment below updates the caller's
			// options directly.
			GraphOptions gops = UserGraphOptions;
			gops.GraphTitle = GraphTitleTextBox.Text;
			gops.X_AxisTitle = XAxisTitleTextbox.Text;
			gops.Y_AxisTitle = YAxisTitleTextbox.Text;
			gops.Y_AxisMin = YAxisMin.Value;
			gops.Y_AxisMax = YAxisMax.Value;
			gops.ThreeDimensionalGraph = ThreeDCheckbox.Checked;

			// Setting DialogResult on a modal form already ends it; Close also covers a non-modal
			// Show.
			DialogResult = System.Windows.Forms.DialogResult.OK;
			Close();
		}

		private void Cancel_Button_Click(object sender, EventArgs e)
		{
			// Nothing is written back here; only a colour picked earlier has already changed the
			// object.
			DialogResult = System.Windows.Forms.DialogResult.Cancel;
			Close();
		}

		private void GraphColorPickerButton_Click(object sender, EventArgs e)
		{
			// The dialog was seeded with the stored colour in LoadInitialOptions, so it opens on
			// the current choice.
			if (GraphColorDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				//Assign the color to the graphics color property
				UserGraphOptions.GraphColor = GraphColorDialog.Color;

				//Apply the new color to the sample panel
				SampleGraphColorPanel.BackColor = UserGraphOptions.GraphColor;
			}
		}
	}
}
