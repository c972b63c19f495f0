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
    }
}
