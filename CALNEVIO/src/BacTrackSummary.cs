/*
 * Shows a summary dialog for one isolate with three parts: a list of lab drugs that carry nonzero
 * comment codes, a list of the current profile's drugs with their interpretations, and a
 * twelve-month line chart of patient counts. LoadBacTrackForm fills all three from the shared
 * Globals arrays and must run before the form is shown. It calls CreateGraph only when a profile
 * dictionary exists. Cancel sets a private flag that RetrieveFormOptions hands back to the caller,
 * while Continue and the close box leave it false. ApplyTranslations swaps the designer's English
 * captions for resource strings.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;


namespace CALNEVIO
{
	internal class BacTrackSummary : FormTemplate
	{
		private System.ComponentModel.IContainer components;
		public ToolTip ToolTip1;
		public ListBox lstResistanceProfile;
		public Button cmdCancel;
		public Button cmdPrint;
		public Button cmdSave;
		public Button cmdListPatients;
		public ListBox lstProfileLocationDistribution;
		public ListBox lstUnusualAbx;
		public Label Label2;
		public Label Label1;
		public Label lblUnusualAntibiotics;
		internal Chart BacTrackChart;

        /// <summary>
        /// True only after Cancel is clicked; LoadBacTrackForm resets it to false each time it
        /// loads data.
        /// </summary>
        private bool _locCancelSave;

		[DebuggerNonUserCode]
		public BacTrackSummary()
		{
			InitializeComponent();
		}

		[DebuggerNonUserCode]
		protected override void Dispose(bool Disposing)
		{
			if (Disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(Disposing);
		}

		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			var chartArea1 = new ChartArea();
			var legend1 = new Legend();
			var series1 = new Series();
			ToolTip1 = new ToolTip(components);
			lstResistanceProfile = new ListBox();
			cmdCancel = new Button();
			cmdCancel.Click += new EventHandler(cmdCancel_Click);
			cmdPrint = new Button();
			cmdSave = new Button();
			cmdSave.Click += new EventHandler(cmdSave_Click);
			cmdListPatients = new Button();
			lstProfileLocationDistribution = new ListBox();
			lstUnusualAbx = new ListBox();
			Label2 = new Label();
			Label1 = new Label();
			lblUnusualAntibiotics = new Label();
			BacTrackChart = new Chart();
			((System.ComponentModel.ISupportInitialize)BacTrackChart).BeginInit();
			SuspendLayout();
			//
			// lstResistanceProfile
			//
			lstResistanceProfile.BackColor = SystemColors.Window;
			lstResistanceProfile.Cursor = Cursors.Default;
			lstResistanceProfile.Font = new Font("Courier New", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			lstResistanceProfile.ForeColor = SystemColors.WindowText;
			lstResistanceProfile.ItemHeight = 14;
			lstResistanceProfile.Location = new Point(216, 264);
			lstResistanceProfile.Name = "lstResistanceProfile";
			lstResistanceProfile.RightToLeft = RightToLeft.No;
			lstResistanceProfile.Size = new Size(123, 130);
			lstResistanceProfile.Sorted = true;
			lstResistanceProfile.TabIndex = 8;
			//
			// cmdCancel
			//
			cmdCancel.BackColor = SystemColors.Control;
			cmdCancel.Cursor = Cursors.Default;
			cmdCancel.Font = Font;
			cmdCancel.ForeColor = SystemColors.ControlText;
			cmdCancel.Location = new Point(472, 304);
			cmdCancel.Name = "cmdCancel";
			cmdCancel.RightToLeft = RightToLeft.No;
			cmdCancel.Size = new Size(145, 25);
			cmdCancel.TabIndex = 7;
			cmdCancel.Text = "&Cancel";
			cmdCancel.UseVisualStyleBackColor = false;
			//
			// cmdPrint
			//
			cmdPrint.BackColor = SystemColors.Control;
			cmdPrint.Cursor = Cursors.Default;
			cmdPrint.Font = Font;
			cmdPrint.ForeColor = SystemColors.ControlText;
			cmdPrint.Location = new Point(472, 336);
			cmdPrint.Name = "cmdPrint";
			cmdPrint.RightToLeft = RightToLeft.No;
			cmdPrint.Size = new Size(145, 25);
			cmdPrint.TabIndex = 6;
			cmdPrint.Text = "&Print";
			cmdPrint.UseVisualStyleBackColor = false;
			//
			// cmdSave
			//
			cmdSave.BackColor = SystemColors.Control;
			cmdSave.Cursor = Cursors.Default;
			cmdSave.Font = Font;
			cmdSave.ForeColor = SystemColors.ControlText;
			cmdSave.Location = new Point(472, 272);
			cmdSave.Name = "cmdSave";
			cmdSave.RightToLeft = RightToLeft.No;
			cmdSave.Size = new Size(145, 25);
			cmdSave.TabIndex = 0;
			cmdSave.Text = "&Continue";
			cmdSave.UseVisualStyleBackColor = false;
			//
			// cmdListPatients
			//
			cmdListPatients.BackColor = SystemColors.Control;
			cmdListPatients.Cursor = Cursors.Default;
			cmdListPatients.Enabled = false;
			cmdListPatients.Font = Font;
			cmdListPatients.ForeColor = SystemColors.ControlText;
			cmdListPatients.Location = new Point(472, 368);
			cmdListPatients.Name = "cmdListPatients";
			cmdListPatients.RightToLeft = RightToLeft.No;
			cmdListPatients.Size = new Size(145, 25);
			cmdListPatients.TabIndex = 5;
			cmdListPatients.Text = "Patients";
			cmdListPatients.UseVisualStyleBackColor = false;
			//
			// lstProfileLocationDistribution
			//
			lstProfileLocationDistribution.BackColor = SystemColors.Window;
			lstProfileLocationDistribution.Cursor = Cursors.Default;
			lstProfileLocationDistribution.Font = new Font("Courier New", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			lstProfileLocationDistribution.ForeColor = SystemColors.WindowText;
			lstProfileLocationDistribution.ItemHeight = 14;
			lstProfileLocationDistribution.Location = new Point(344, 264);
			lstProfileLocationDistribution.Name = "lstProfileLocationDistribution";
			lstProfileLocationDistribution.RightToLeft = RightToLeft.No;
			lstProfileLocationDistribution.Size = new Size(121, 130);
			lstProfileLocationDistribution.TabIndex = 2;
			//
			// lstUnusualAbx
			//
			lstUnusualAbx.BackColor = SystemColors.Window;
			lstUnusualAbx.Cursor = Cursors.Default;
			lstUnusualAbx.Font = new Font("Courier New", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			lstUnusualAbx.ForeColor = SystemColors.WindowText;
			lstUnusualAbx.ItemHeight = 14;
			lstUnusualAbx.Location = new Point(8, 264);
			lstUnusualAbx.Name = "lstUnusualAbx";
			lstUnusualAbx.RightToLeft = RightToLeft.No;
			lstUnusualAbx.Size = new Size(203, 130);
			lstUnusualAbx.Sorted = true;
			lstUnusualAbx.TabIndex = 1;
			//
			// Label2
			//
			Label2.BackColor = SystemColors.Control;
			Label2.Cursor = Cursors.Default;
			Label2.Font = Font;
			Label2.ForeColor = SystemColors.ControlText;
			Label2.Location = new Point(216, 248);
			Label2.Name = "Label2";
			Label2.RightToLeft = RightToLeft.No;
			Label2.Size = new Size(121, 17);
			Label2.TabIndex = 9;
			Label2.Text = "Resistance profile";
			//
			// Label1
			//
			Label1.BackColor = SystemColors.Control;
			Label1.Cursor = Cursors.Default;
			Label1.Font = Font;
			Label1.ForeColor = SystemColors.ControlText;
			Label1.Location = new Point(344, 248);
			Label1.Name = "Label1";
			Label1.RightToLeft = RightToLeft.No;
			Label1.Size = new Size(158, 17);
			Label1.TabIndex = 4;
			Label1.Text = "Locations";
			//
			// lblUnusualAntibiotics
			//
			lblUnusualAntibiotics.BackColor = SystemColors.Control;
			lblUnusualAntibiotics.Cursor = Cursors.Default;
			lblUnusualAntibiotics.Font = Font;
			lblUnusualAntibiotics.ForeColor = SystemColors.ControlText;
			lblUnusualAntibiotics.Location = new Point(9, 247);
			lblUnusualAntibiotics.Name = "lblUnusualAntibiotics";
			lblUnusualAntibiotics.RightToLeft = RightToLeft.No;
			lblUnusualAntibiotics.Size = new Size(177, 17);
			lblUnusualAntibiotics.TabIndex = 3;
			lblUnusualAntibiotics.Text = "Low frequency results";
			//
			// BacTrackChart
			//
			BacTrackChart.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			chartArea1.Name = "ChartArea1";
			BacTrackChart.ChartAreas.Add(chartArea1);
			legend1.Name = "Legend1";
			BacTrackChart.Legends.Add(legend1);
			BacTrackChart.Location = new Point(12, 12);
			BacTrackChart.Name = "BacTrackChart";
			series1.ChartArea = "ChartArea1";
			series1.Legend = "Legend1";
			series1.Name = "Series1";
			BacTrackChart.Series.Add(series1);
			BacTrackChart.Size = new Size(595, 232);
			BacTrackChart.TabIndex = 10;
			BacTrackChart.Text = "Chart1";
			//
			// BacTrackSummary
			//
			AcceptButton = cmdPrint;
			AutoScaleDimensions = new SizeF(6f, 13f);
			AutoScaleMode = AutoScaleMode.Font;
			BackColor = SystemColors.Control;
			ClientSize = new Size(619, 399);
			Controls.Add(BacTrackChart);
			Controls.Add(lstResistanceProfile);
			Controls.Add(cmdCancel);
			Controls.Add(cmdPrint);
			Controls.Add(cmdSave);
			Controls.Add(cmdListPatients);
			Controls.Add(lstProfileLocationDistribution);
			Controls.Add(lstUnusualAbx);
			Controls.Add(Label2);
			Controls.Add(Label1);
			Controls.Add(lblUnusualAntibiotics);
			Cursor = Cursors.Default;
			FormBorderStyle = FormBorderStyle.Sizable;
			Location = new Point(9, 40);
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "BacTrackSummary";
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterScreen;
			Text = "Isolate summary";
			((System.ComponentModel.ISupportInitialize)BacTrackChart).EndInit();
			ResumeLayout(false);
		}

		protected override void ApplyTranslations()
		{
			 Text = TorroTec_Resources.Resources.IsolateSummary;
			 cmdCancel.Text = TorroTec_Resources.Resources.Cancel1;
			 cmdPrint.Text = TorroTec_Resources.Resources.Print1;
			 cmdSave.Text = TorroTec_Resources.Resources.Continue1;
			 cmdListPatients.Text = TorroTec_Resources.Resources.Patients;
			 Label2.Text = TorroTec_Resources.Resources.ResistanceProfile;
			 Label1.Text = TorroTec_Resources.Resources.Locations;
			 lblUnusualAntibiotics.Text = TorroTec_Resources.Resources.LowFrequencyResults;

		}
		/// <summary>
		/// Arrays indexed here are 1-based, so slot 0 is skipped. s_bactrackComment shares its
		/// index with s_labDrugs, and only nonzero codes add a line.
		/// </summary>
		public void LoadBacTrackForm(ref string CurrentOrganismName, ref string[] TestInterpretations, ref string CurrentProfile)
		{

			// Declared outside the loop, so a code other than 1 to 4 reuses the previous flagged
			// drug's text, or stays empty for the first. For codes 2 then 7, both lines end with
			// the unusual-antibiotic text.
			string BactrackCommentDesc = string.Empty;

			// s_bactrackComment must have at least as many slots as s_labDrugs, since the same
			// index reads both.
			for (int i = 1, loopTo = Information.UBound(Globals.s_labDrugs, 1); i <= loopTo; i++)
			{
				if (Globals.s_bactrackComment[i] != 0)
				{
					switch (Globals.s_bactrackComment[i])
					{
						case 1: // unusual species
							{
								BactrackCommentDesc = TorroTec_Resources.Resources.UnusualSpecies;
								break;
							}

						case 2: // unusual antibiotic
							{
								BactrackCommentDesc = TorroTec_Resources.Resources.UnusualAntibiotic;
								break;
							}

						case 3: // non-susceptible but infrequent resistance
							{
								BactrackCommentDesc = TorroTec_Resources.Resources.NonSusceptibleInfrequent;
								break;
							}

						case 4: // susceptible but infrequent interp
							{
								BactrackCommentDesc = TorroTec_Resources.Resources.SusceptibleInfrequent;
								break;
							}
					}

					// The list is sorted, so lines appear in order of drug display code, not in
					// lab-drug order.
					lstUnusualAbx.Items.Add(Globals.s_labDrugs[i].DrugCodeDisplay + "  " + BactrackCommentDesc);
				}
			}

			// Without a profile dictionary, the profile list stays empty and the chart keeps its
			// designer placeholder series.
			if (Globals.s_profileDictionaryExists)
			{
				// s_profileDrugs maps a profile position to a lab-drug index, which also indexes
				// TestInterpretations.
				for (int i = 1, loopTo1 = Globals.s_numProfileDrugsPrimary[Globals.s_currentProfileNumber]; i <= loopTo1; i++)
					lstResistanceProfile.Items.Add(Globals.s_labDrugs[Globals.s_profileDrugs[Globals.s_currentProfileNumber, i]].DrugCodeDisplay + " " + TestInterpretations[Globals.s_profileDrugs[Globals.s_currentProfileNumber, i]]);

				// The organism name becomes the chart title and the profile code goes into the
				// second series' legend entry.
				CreateGraph(CurrentOrganismName, CurrentProfile);
			}

			// Cancel is the only path that sets this flag, so closing by Continue or by the
			// window's close box counts as continuing.
			_locCancelSave = false;

		}
		/// <summary>
		/// Read this after the dialog has closed; before then it holds the reset value from
		/// loading.
		/// </summary>
		public void RetrieveFormOptions(ref bool CancelSave)
		{
			CancelSave = _locCancelSave;
		}
		private void cmdCancel_Click(object eventSender, EventArgs eventArgs)
		{
			// The flag is set before Close so a caller reading it after the dialog returns sees
			// the cancel.
			_locCancelSave = true;
			Close();

		}

		private void cmdSave_Click(object eventSender, EventArgs eventArgs)
		{
			// Continue only closes, so the flag keeps the false value set while loading.
			Close();

		}
		/// <summary>
		/// Replaces the chart's contents with two twelve-point line series, total patients per
		/// month and patients with this profile per month, each point labelled from
		/// s_monthNames[i].Item2.
		/// </summary>
		private void CreateGraph(string currentOrganismName, string currentProfile)
		{
			var totalSeries = new Series(TorroTec_Resources.Resources.Total, 12)
			{
				ChartType = SeriesChartType.Line,
				MarkerStyle = MarkerStyle.Triangle,
				MarkerSize = 8
			};
			for (int i = 1; i <= 12; i++)
			{
				// Reads slots 1 to 12, so the lookup array needs at least 13 elements, and slot 0
				// is ignored.
				totalSeries.Points.AddXY(i, Globals.s_numPatientsByColumnLookup[i]);
				// The points collection is 0-based while months run from 1 to 12, so month i is
				// point i - 1.
				totalSeries.Points[i - 1].AxisLabel = Globals.s_monthNames[i].Item2;
			}

			// The legend entry puts the profile code on a second line, upper-cased and trimmed.
			var currentProfileSeries = new Series(TorroTec_Resources.Resources.ThisResistanceProfile + "\r\n" + $"({currentProfile.ToUpperInvariant().Trim()})", 12)
			{
				ChartType = SeriesChartType.Line,
				MarkerStyle = MarkerStyle.Square,
				MarkerSize = 8
			};
			for (int i = 1; i <= 12; i++)
			{
				currentProfileSeries.Points.AddXY(i, Globals.s_numPatientsByProfileByMonthLookup[i]);
				currentProfileSeries.Points[i - 1].AxisLabel = Globals.s_monthNames[i].Item2;
			}
			var c = BacTrackChart;
			// Clearing everything removes the designer's ChartArea1, Series1 and legend, so only
			// the two monthly series are drawn.
			c.ChartAreas.Clear();
			c.Series.Clear();
			c.Legends.Clear();
			c.Titles.Clear();

			// The new area, legend and title are reached by index 0 below because each collection
			// holds only the one just added.
			c.ChartAreas.Add("Default");
			c.ChartAreas[0].AxisY.Title = TorroTec_Resources.Resources.NumberOfPatients;
			c.Legends.Add("Default");
			c.Titles.Add("Default");

			c.Titles[0].Text = currentOrganismName;
			c.Series.Add(totalSeries);
			c.Series.Add(currentProfileSeries);
			// Add tooltips
			foreach (var s in c.Series)
				s.ToolTip = "#VALY";
		}
	}
}
