using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CALNEVIO;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // The analysis and report screens, run through the routines behind them.
    public class AnalysisFormsTests
    {
        private static void Click(Form form, string handler) =>
            form.GetType().GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { null, EventArgs.Empty });

        private static T Control<T>(Form form, string name) where T : Control => (T)form.Controls.Find(name, true).Single();

        // The dynamic breakpoint screen edits a copy: the analysis keeps its settings until OK,
        // and OK hands back the new order with the unchecked sites disabled.
        [Fact]
        public void DynamicBreakpointsOkReturnsTheNewOrderAndLeavesTheOriginalAlone()
        {
            var original = AMR_Engine.InterpretationConfiguration.DefaultConfiguration();
            var originalTypes = original.PrioritizedBreakpointTypes.ToList();

            using (var form = new DynamicBreakpointConfiguration(original))
            {
                var types = Control<ListBox>(form, "BreakpointTypesListBox");
                types.SelectedIndex = 2;
                Click(form, "BreakpointTypeUpButton_Click");

                var sites = Control<CheckedListBox>(form, "SitesOfInfectionListBox");
                string firstSite = (string)sites.Items[0];
                sites.SetItemChecked(0, false);
                Click(form, "OkButton_Click");

                var result = form.RetrieveFormOptions();
                Assert.Equal(new[] { originalTypes[0], originalTypes[2], originalTypes[1] }, result.PrioritizedBreakpointTypes);
                Assert.Equal(new[] { firstSite }, result.DisabledSitesOfInfection);
                Assert.Equal(originalTypes, original.PrioritizedBreakpointTypes);
                Assert.Empty(original.DisabledSitesOfInfection);
            }
        }

        // Histogram markers: numbers past the lab's antibiotics are additional breakpoints,
        // counted on from the last lab antibiotic; S is the low and R the high breakpoint.
        [Fact]
        public void HistogramBreakpointsComeFromTheAdditionalBreakpointsPastTheLabDrugs()
        {
            Globals.s_analysisCurrentLabDrugs = new CurrentDrug[3];
            Globals.s_analysisCurrentLabDrugs[2] = new CurrentDrug { LowBreakPoint = 8f, HighBreakPoint = 32f };
            Globals.s_analysisCurrentDrugAdditionalBreakpoints = new CurrentDrug[2];
            Globals.s_analysisCurrentDrugAdditionalBreakpoints[1] = new CurrentDrug { LowBreakPoint = 21f, HighBreakPoint = 26f, LowQCBreakpoint = 24f, HighQCBreakpoint = 30f };
            var getCurrentBreakpoints = typeof(AnalysisOutput).GetMethod("GetCurrentBreakpoints", BindingFlags.Static | BindingFlags.NonPublic);

            var labDrug = new object[] { 2, 0f, 0f, 0f, 0f };
            getCurrentBreakpoints.Invoke(null, labDrug);
            Assert.Equal(new object[] { 2, 8f, 32f, 0f, 0f }, labDrug);

            var additional = new object[] { 3, 0f, 0f, 0f, 0f };
            getCurrentBreakpoints.Invoke(null, additional);
            Assert.Equal(new object[] { 3, 21f, 26f, 24f, 30f }, additional);
        }

        // Microbiological alert settings: OK keeps a threshold whose box holds no whole number
        // and stores the others at their own place (1 infrequently tested, 2 non-susceptible,
        // 3 susceptible).
        [Fact]
        public void AlertThresholdThatIsNoWholeNumberKeepsItsOldValue()
        {
            Globals.s_analysisAlerts.BacTrackUncommonPerct = new[] { 0, 5, 10, 15 };
            using (var form = new AlertConfigurationForm())
            {
                Click(form, "AlertConfigurationForm_Load");
                Control<TextBox>(form, "NonSusceptibleInfrequent").Text = "7.5";
                Control<TextBox>(form, "SusceptibleInfrequent").Text = "3";
                Click(form, "OkButton_Click");
            }

            Assert.Equal(new[] { 0, 5, 10, 3 }, Globals.s_analysisAlerts.BacTrackUncommonPerct);
        }

        // Cluster detection options: switching a prospective analysis to retrospective (which
        // uses no baseline) and pressing OK keeps the stored number of baseline days.
        [Fact]
        public void ClusterOptionsSwitchedToRetrospectiveKeepTheBaselineDays()
        {
            Globals.s_clusterDetectionAlgorithms = Enumerable.Range(0, 12).Select(n => "m" + n).ToArray();
            var initial = new ClusterAlertOptions
            {
                AnalysisMethod = ClusterAnalysisMethod.SpaceTimePermutation,
                AnalysisType = ClusterAnalysisType.Prospective,
                NumberOfBaselineDays = 100,
                MaxClusterLength = 7,
                NumMonteCarloSimulations = 999
            };
            using (var form = new ClusterDetectionOptions(AnalysisStudyTypes.ClusterAlerts, -1, 0, 0, initial))
            {
                Click(form, "LoadInitialSettings");
                Assert.Equal("100", Control<TextBox>(form, "txtNumberOfBaselineDays").Text);
                form.RetrospectiveRadioButton.Checked = true;
                Click(form, "Ok_Button_Click");

                var result = form.RetrieveFormOptions();
                Assert.Equal(ClusterAnalysisType.Retrospective, result.AnalysisType);
                Assert.Equal(100, result.NumberOfBaselineDays);
            }
        }

        // Graph options of a graph whose Y axis goes below zero open with that range and keep it on OK.
        [Fact]
        public void GraphOptionsKeepANegativeYAxisRange()
        {
            var options = new GraphOptions { Y_AxisMin = -20m, Y_AxisMax = 80m };
            using (var form = new GraphOptionsForm(options))
            {
                Click(form, "LoadInitialOptions");
                Click(form, "OkButton_Click");
            }

            Assert.Equal(-20m, options.Y_AxisMin);
            Assert.Equal(80m, options.Y_AxisMax);
        }
    }
}
