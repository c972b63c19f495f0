using System;
using System.IO;
using System.Linq;
using AMR_Engine;
using Xunit;

namespace CSharp.Tests
{
    // The interpretation engine's stand-in: results (MIC with sign, disk zone) read against the breakpoints given.
    public class AmrEngineTests
    {
        private static Breakpoint Bp(string guideline, string org, string test, string method, string type, decimal r, string i, string sdd, decimal s, decimal ecoff = 0m) =>
            new Breakpoint(guideline, 2025, method, method == "DISK" ? "10" : "", org, "CALNEVIO_ORG_CODE", type, "Human", "", "", "",
                           test.Substring(0, 3), test, r, i, sdd, s, ecoff, false, new DateTime(2025, 1, 1), DateTime.MinValue, "");

        // CLSI Enterobacterales ampicillin: S <= 8, I 16, R >= 32
        private static readonly Breakpoint ClsiAmpicillinMic = Bp("CLSI", "eco", "AMP_NM", "MIC", "Human", 32m, "16", "", 8m);

        [Fact]
        public void MicOnABreakpointTakesThatBreakpointsCategory()
        {
            Assert.Equal("S", InterpretationLibrary.Interpret(ClsiAmpicillinMic, "8"));
            Assert.Equal("I", InterpretationLibrary.Interpret(ClsiAmpicillinMic, "16"));
            Assert.Equal("R", InterpretationLibrary.Interpret(ClsiAmpicillinMic, "32"));
        }

        [Fact]
        public void DiskZoneIsReadTheOtherWayRound()
        {
            // CLSI Enterobacterales ciprofloxacin 5 ug: R <= 21, I 22-25, S >= 26; cefepime 30 ug: R <= 18, SDD 19-24, S >= 25
            var cipro = Bp("CLSI", "kpn", "CIP_ND5", "DISK", "Human", 21m, "22-25", "", 26m);
            var cefepime = Bp("CLSI", "kpn", "FEP_ND30", "DISK", "Human", 18m, "", "19-24", 25m);
            Assert.Equal("S", InterpretationLibrary.Interpret(cipro, "30"));
            Assert.Equal("I", InterpretationLibrary.Interpret(cipro, "22"));
            Assert.Equal("R", InterpretationLibrary.Interpret(cipro, "21"));
            Assert.Equal("SDD", InterpretationLibrary.Interpret(cefepime, "20"));
        }

        [Fact]
        public void ASignDecidesTheCategoryOnlyWhenTheBoundLeavesNoDoubt()
        {
            Assert.Equal("S", InterpretationLibrary.Interpret(ClsiAmpicillinMic, "<=4"));
            Assert.Equal("S?", InterpretationLibrary.Interpret(ClsiAmpicillinMic, "<=16"));
            Assert.Equal("R", InterpretationLibrary.Interpret(ClsiAmpicillinMic, ">=32"));
            Assert.Equal("R?", InterpretationLibrary.Interpret(ClsiAmpicillinMic, ">8"));
            // EUCAST E. coli ampicillin has no I (S <= 8, R > 8): above 8 can only be R
            var eucast = Bp("EUCAST", "eco", "AMP_EM", "MIC", "Human", 16m, "", "", 8m);
            Assert.Equal("R", InterpretationLibrary.Interpret(eucast, ">8"));
            // a zone below the 6 mm disk is R; for zones "<" points towards resistance
            var cefoxitin = Bp("CLSI", "sau", "FOX_ND30", "DISK", "Human", 21m, "", "", 22m);
            Assert.Equal("R", InterpretationLibrary.Interpret(cefoxitin, "<6"));
        }

        [Fact]
        public void WithoutABreakpointNothingIsClaimed()
        {
            var none = Bp("CLSI", "pae", "AMP_NM", "MIC", "Human", 0m, "", "", 0m);
            Assert.Equal("?", InterpretationLibrary.Interpret(none, "8"));
            Assert.Equal("?", InterpretationLibrary.Interpret(ClsiAmpicillinMic, "pos"));
            Assert.Equal("", InterpretationLibrary.Interpret(ClsiAmpicillinMic, " "));
            // only a susceptible limit: anything above it is non-susceptible
            var susceptibleOnly = Bp("CLSI", "sau", "OXA_NM", "MIC", "Human", 0m, "", "", 2m);
            Assert.Equal("NS", InterpretationLibrary.Interpret(susceptibleOnly, "4"));
        }

        [Fact]
        public void EcoffSeparatesWildTypeFromNonWildType()
        {
            // EUCAST E. coli ciprofloxacin ECOFF 0.064 mg/L
            var ecoff = Bp("EUCAST", "eco", "CIP_EM", "MIC", "ECOFF", 0m, "", "", 0m, 0.064m);
            Assert.Equal("WT", InterpretationLibrary.Interpret(ecoff, "0.064"));
            Assert.Equal("NWT", InterpretationLibrary.Interpret(ecoff, "0.125"));
            Assert.Equal("NWT?", InterpretationLibrary.Interpret(ecoff, ">0.03"));
        }

        [Fact]
        public void TablesShippedBesideTheProgramAreFound()
        {
            Assert.Equal("kpn", Organism.MergedOrganisms["kpm"]);
            var cefoxitin = Breakpoint.Breakpoints.Single(bp => bp.GUIDELINES == "CLSI" && bp.ORGANISM_CODE == "sau" && bp.CALNEVIO_TEST == "FOX_ND30");
            Assert.Equal("S", InterpretationLibrary.Interpret(cefoxitin, "22"));
            Assert.Equal("R", InterpretationLibrary.Interpret(cefoxitin, "21"));
        }

        [Fact]
        public void UserDefinedBreakpointsFileIsReadByItsHeaderAndABadRowIsLeftOut()
        {
            var file = Path.GetTempFileName();
            try
            {
                File.WriteAllLines(file, new[]
                {
                    "CALNEVIO_TEST\tORGANISM_CODE\tBREAKPOINT_TYPE\tTEST_METHOD\tS\tR\tI\tECV_ECOFF_TENTATIVE\tDATE_ENTERED",
                    "CIP_NM\teco\tHuman\tMIC\t0.25\t1\t0.5\tX\t2025-03-01",
                    "AMP_NM\teco\tHuman\tMIC\teight\t32\t16\t\t2025-03-01"
                });
                Assert.Throws<FormatException>(() => Breakpoint.LoadBreakpoints(file, true));
                var breakpoints = Breakpoint.LoadBreakpoints(file, false);
                var bp = Assert.Single(breakpoints);
                Assert.True(bp.ECV_ECOFF_TENTATIVE);
                Assert.Equal("I", InterpretationLibrary.Interpret(bp, "0.5"));
                Assert.Empty(Breakpoint.LoadBreakpoints(file + ".missing", true));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
