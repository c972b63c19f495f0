using CALNEVIO;
using Xunit;

namespace CSharp.Tests
{
    // Data entry screens, through the routines behind them (forms are built under Xvfb).
    public class DataEntryTests
    {
        [Fact]
        public void SaveIsolateQuestionListsOnlyRulesAboveLowPriorityAndNoLocationChoiceForHumans()
        {
            var saved = Globals.s_expertRulesAlertCombinedDataEntry;
            try
            {
                var rules = new ExpertRule[3];
                for (int i = 0; i < rules.Length; i++) rules[i].Initialize();
                rules[1].RuleDescriptionDisplay = "MRSA";
                rules[1].RulePriority = ExpertRule.RulePriorities.High;
                rules[1].MicrobiologistMessage = "Confirm methicillin resistance";
                rules[2].RuleDescriptionDisplay = "Rare species";
                rules[2].RulePriority = ExpertRule.RulePriorities.Low;
                Globals.s_expertRulesAlertCombinedDataEntry = rules;
                var flags = new bool[9];
                flags[3] = true;

                using (var form = new SaveIsolateOptions("h", new[] { 0, 1, 2 }, new string[1], flags))
                {
                    form.LoadForm(null, null);
                    Assert.Equal(new object[] { "MRSA", "Confirm methicillin resistance", "" }, System.Linq.Enumerable.ToArray(System.Linq.Enumerable.Cast<object>(form.AlertRulesListBox.Items)));
                    Assert.True(form.ImportantResistanceCheckbox.Checked);
                    Assert.False(form.QualityControlAlertCheckbox.Checked);
                    Assert.False(form.SaveAndContinueWithLocationRadioButton.Enabled);
                    form.SaveAndContinueWithSpecimenRadioButton.Checked = true;
                    Assert.Equal(DataEntryInitMode.ContinueSpecimen, form.RetrieveFormOptions());
                }
            }
            finally
            {
                Globals.s_expertRulesAlertCombinedDataEntry = saved;
            }
        }

        // A typed date is rewritten in the short date form; a date after today is refused and
        // marked out of range, and the entry is left as typed.
        [Fact]
        public void CheckValidEntryRewritesDatesAndRefusesFutureOnes()
        {
            var fields = new TorroTec.DataField[2];
            fields[1].dbName = "SPEC_DATE";
            fields[1].dbType = TorroTec.FieldTypes.Date_;
            int field = 1;
            bool showMessage = false, outOfRange = false;
            string description = "", inst = "", dept = "", loc = "", spec = "";
            var organism = new TorroTec.Organism();
            System.Windows.Forms.ListBox list = null;
            TorroTec.DoubleBufferedDataGridView grid = null;

            string entry = new System.DateTime(2024, 3, 5).ToString("d") + " ";
            Assert.True(modAnalysisRoutines.CheckValidEntry(ref entry, ref field, ref showMessage, ref description, ref outOfRange, ref fields, ref inst, ref dept, ref loc, ref spec, ref organism, default, default, ref list, ref grid));
            Assert.Equal(new System.DateTime(2024, 3, 5).ToShortDateString(), entry);
            Assert.False(outOfRange);

            string future = System.DateTime.Today.AddDays(2).ToString("d");
            entry = future;
            Assert.False(modAnalysisRoutines.CheckValidEntry(ref entry, ref field, ref showMessage, ref description, ref outOfRange, ref fields, ref inst, ref dept, ref loc, ref spec, ref organism, default, default, ref list, ref grid));
            Assert.True(outOfRange);
            Assert.Equal(future, entry);
        }

        // A known ward fills its name and its institution, department and location type.
        [Fact]
        public void CheckValidEntryFillsTheWardsInstitutionDepartmentAndLocationType()
        {
            var saved = Globals.s_locations;
            try
            {
                Globals.s_locations = new Location[2];
                Globals.s_locations[1].Initialize();
                Globals.s_locations[1].LocationCode = "ICU1";
                Globals.s_locations[1].LocationName = "Intensive care 1";
                Globals.s_locations[1].LocationInstitution = "GEN";
                Globals.s_locations[1].PatientDepartment = "med";
                Globals.s_locations[1].LocationType = "icu";
                var fields = new TorroTec.DataField[2];
                fields[1].dbName = "WARD";
                fields[1].dbType = TorroTec.FieldTypes.Text;
                fields[1].dbLength = 10;
                int field = 1;
                bool showMessage = false, outOfRange = false;
                string entry = "icu1", description = "", inst = "", dept = "", loc = "", spec = "";
                var organism = new TorroTec.Organism();
                System.Windows.Forms.ListBox list = null;
                TorroTec.DoubleBufferedDataGridView grid = null;

                Assert.True(modAnalysisRoutines.CheckValidEntry(ref entry, ref field, ref showMessage, ref description, ref outOfRange, ref fields, ref inst, ref dept, ref loc, ref spec, ref organism, default, default, ref list, ref grid));
                Assert.Equal(new[] { "Intensive care 1", "GEN", "med", "icu" }, new[] { description, inst, dept, loc });
            }
            finally
            {
                Globals.s_locations = saved;
            }
        }
    }
}
