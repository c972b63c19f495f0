using System.Collections.Generic;
using System.Data;
using System.Linq;
using AMR_Engine;
using CALNEVIO;
using TorroTec;
using Xunit;
using Drug = TorroTec.Drug;
using Organism = TorroTec.Organism;

namespace CSharp.Tests
{
    // The laboratory's breakpoint configuration: default breakpoints per drug and the engine's breakpoints per organism.
    public class CalnevioConfigTests
    {
        // With the engine, an organism gets the breakpoints named for it at any level (species, family)
        // and the laboratory's user-defined ones for it, not those of other organisms nor of drugs the laboratory
        // does not test (ExceptionLoop looks each up by its drug code); the drugs start from their defaults.
        [Fact]
        public void ResetCurrentDrugsGathersTheOrganismsEngineAndUserBreakpoints()
        {
            var organism = new Organism { Code = "eco" };
            var drugs = new Drug[4];
            drugs[2].DrugCodeComplete = "AMP_EM";
            drugs[3].DrugCodeComplete = "CIP_EM";
            drugs[1].DrugCodeComplete = "AMP_NM";
            drugs[1].LowBreakpointDefault = 8f;
            drugs[1].HighBreakpointDefault = 32f;
            var config = InterpretationConfiguration.DefaultConfiguration();
            config.UserDefinedBreakpoints = Breakpoint.Breakpoints.Where(bp => bp.ORGANISM_CODE == "sau" || bp.ORGANISM_CODE == "eco").ToList();
            CurrentDrug[] current = null;

            List<Breakpoint> found = modDatabaseTools.ResetCurrentDrugs(organism, drugs, ref current, true, config);

            Assert.Contains(found, bp => bp.ORGANISM_CODE == "EBC" && bp.ORGANISM_CODE_TYPE == "FAMILY_CODE");
            Assert.Equal(2 * Breakpoint.Breakpoints.Count(bp => bp.ORGANISM_CODE == "eco"), found.Count(bp => bp.ORGANISM_CODE == "eco"));
            Assert.DoesNotContain(found, bp => bp.ORGANISM_CODE == "sau");
            Assert.DoesNotContain(found, bp => bp.CALNEVIO_TEST == "FEP_NM");
            Assert.Equal(4, current.Length);
            Assert.Equal(1, current[1].DrugNumber);
            Assert.Equal(32f, current[1].HighBreakPoint);
        }

        // Disk defaults are the span strictly between the R and S zones; MIC defaults are S and R.
        [Fact]
        public void UpdateBreakpointsReadsTheDrugsGuidelineColumns()
        {
            var table = new DataTable();
            foreach (string column in new[] { "CALNEVIO_ABX_CODE", "POTENCY", "CLSI25_DR", "CLSI25_DS", "CLSI25_MR", "CLSI25_MS" })
                table.Columns.Add(column, typeof(string));
            table.Rows.Add("AMP", "10", "13", "17", "32", "8");
            var savedTable = Globals.s_antibioticsTable;
            var savedReferences = Globals.s_breakpointReferences;
            var savedMic = Globals.s_mic;
            var savedDrugs = Globals.s_labDrugs;
            try
            {
                Globals.s_antibioticsTable = table;
                Globals.s_breakpointReferences = new[] { default(Guideline), new Guideline { GuidelinesCode = "CLSI", GuidelinesVariable = "CLSI25" } };
                Globals.s_mic = new[] { 0, 1, 1 };
                Globals.s_labDrugs = new Drug[3];
                Globals.s_labDrugs[1] = new Drug { DrugCode = "AMP", DiskPotency = "10", DrugGuideline = "CLSI", TestMethod = Drug.TestCodes.Zone };
                Globals.s_labDrugs[2] = new Drug { DrugCode = "AMP", DrugGuideline = "CLSI", TestMethod = Drug.TestCodes.MIC };

                Assert.True(modConfigurationRoutines.UpdateBreakpoints());

                Assert.Equal(14f, Globals.s_labDrugs[1].LowBreakpointDefault);
                Assert.Equal(16f, Globals.s_labDrugs[1].HighBreakpointDefault);
                Assert.Equal(8f, Globals.s_labDrugs[2].LowBreakpointDefault);
                Assert.Equal(32f, Globals.s_labDrugs[2].HighBreakpointDefault);
            }
            finally
            {
                Globals.s_antibioticsTable = savedTable;
                Globals.s_breakpointReferences = savedReferences;
                Globals.s_mic = savedMic;
                Globals.s_labDrugs = savedDrugs;
            }
        }
    }
}
