using System;
using System.IO;
using System.Linq;
using CALNEVIO;
using TorroTec;
using Xunit;

namespace CSharp.Tests
{
    // The analysis engine: macro report plans, expert-rule drug criteria as macros hold them.
    public class AnalysisEngineTests
    {
        static string MacroFolder(params (string name, string text)[] macros)
        {
            string folder = Path.Combine(Path.GetTempPath(), "eng-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            foreach (var macro in macros) File.WriteAllText(Path.Combine(folder, macro.name), macro.text);
            return folder;
        }

        // A macro waits for the macro its "Depends upon" line names (relative to its own folder).
        [Fact]
        public void DependsUponLineMakesThePrerequisite()
        {
            string folder = MacroFolder(("a.mcr", "Study = %RIS\n"), ("b.mcr", "Depends upon = a.mcr\nStudy = %RIS\n"));
            var plan = new MacroReportPlan(new[] { Path.Combine(folder, "a.mcr"), Path.Combine(folder, "b.mcr") }, null);
            Assert.Empty(plan.Entries[0].Prerequisites);
            Assert.Equal(new[] { 0 }, plan.Entries[1].Prerequisites);
        }

        // Macros that depend upon each other cannot be scheduled: the report is refused.
        [Fact]
        public void DependencyCycleIsRefused()
        {
            string folder = MacroFolder(("a.mcr", "Depends upon = b.mcr\n"), ("b.mcr", "Depends upon = \"a.mcr\"\n"));
            Assert.Throws<InvalidDataException>(() => new MacroReportPlan(new[] { Path.Combine(folder, "a.mcr"), Path.Combine(folder, "b.mcr") }, null));
        }

        // Cluster-alert macros run one after the other, each from the cluster count of the one before.
        [Fact]
        public void ClusterMacrosWaitForThePreviousClusterMacro()
        {
            string folder = MacroFolder(("a.mcr", ""), ("b.mcr", ""), ("c.mcr", ""));
            var plan = new MacroReportPlan(new[] { "a.mcr", "b.mcr", "c.mcr" }.Select(name => Path.Combine(folder, name)), new[] { 2, 0 });
            Assert.Equal(new[] { 0 }, plan.Entries[2].Prerequisites);
            Assert.Empty(plan.Entries[1].Prerequisites);
        }

        // An abridged criterion "=R, >=8" holds two comparisons: the rule checks each on its own.
        [Fact]
        public void AbridgedDrugCriterionExpandsToOneCriterionPerComparison()
        {
            var abridged = new Criteria[2];
            abridged[1].AntibioticNumber = 3;
            abridged[1].TextValues = "\t0\t0\t8\t8\t";
            var full = new Criteria[1];
            modAnalysisRoutines.ParseDrugCriteriaAbridged(ref full, ref abridged);
            Assert.Equal(3, full.Length);
            Assert.Equal((int)AntibioticComparisonType.Resistant, full[1].AntibioticComparisonType);
            Assert.Equal((int)AntibioticComparisonType.GreaterThanOrEqual, full[2].AntibioticComparisonType);
            Assert.Equal(8f, full[2].AntibioticComparisonValue);
            Assert.Equal(3, full[2].AntibioticNumber);
        }

        // Saved as a macro line, the comparisons follow the drug code: "Antibiotics: AMP_ND10=R,<=2".
        [Fact]
        public void DrugCriterionIsSavedAsMacroLine()
        {
            var labDrugs = Globals.s_labDrugs;
            Globals.s_labDrugs = new TorroTec.Drug[2];
            Globals.s_labDrugs[1].DrugCodeComplete = "AMP_ND10";
            var abridged = new Criteria[2];
            abridged[1].AntibioticNumber = 1;
            abridged[1].TextValues = "\t0\t0\t9\t2\t";
            try
            {
                using (var text = new MemoryStream())
                {
                    using (var writer = new StreamWriter(text)) modAnalysisRoutines.ExpertRules.SaveMacroExpertRuleDrugCriteriaAbridged(writer, abridged);
                    Assert.Equal("Antibiotics: AMP_ND10=R,<=2", System.Text.Encoding.UTF8.GetString(text.ToArray()).Trim());
                }
            }
            finally
            {
                Globals.s_labDrugs = labDrugs;
            }
        }

        // GLASS origin: the day of admission is day 1, so a specimen on day 3 is of hospital origin, on day 2 of community origin.
        [Fact]
        public void GlassOriginTurnsHospitalOnTheThirdDay()
        {
            var admitted = new DateTime(2024, 3, 1);
            Assert.Equal("CO", modAnalysisRoutines.CalculateGLASSInfectionOrigin(admitted, admitted.AddDays(1), "in", ""));
            Assert.Equal("HO", modAnalysisRoutines.CalculateGLASSInfectionOrigin(admitted, admitted.AddDays(2), "in", ""));
        }
    }
}
