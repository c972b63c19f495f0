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
    }
}
