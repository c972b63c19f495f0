/*
 * Checks that AMR_Engine's organism and breakpoint tables load, and how LoadBreakpoints reads a
 * tab-separated file by its header. A row whose S value is not a number throws when the second
 * argument is true and is dropped when it is false. A missing file gives an empty result.
 */
using System;
using System.IO;
using System.Linq;
using AMR_Engine;
using Xunit;

namespace CSharp.Tests
{
    // The interpretation engine's stand-in: its code tables and the user-defined breakpoints file.
    public class AmrEngineTests
    {
        [Fact]
        public void TablesShippedBesideTheProgramAreFound()
        {
            Assert.Equal("kpn", Organism.MergedOrganisms["kpm"]);
            // Single fails unless exactly one row matches, so this also checks that the table
            // holds no duplicate for this test.
            var cefoxitin = Breakpoint.Breakpoints.Single(bp => bp.GUIDELINES == "CLSI" && bp.ORGANISM_CODE == "sau" && bp.CALNEVIO_TEST == "FOX_ND30");
            Assert.Equal(22m, cefoxitin.S);
            Assert.Equal(21m, cefoxitin.R);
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
                // The AMP row's S value "eight" is not a number.
                Assert.Throws<FormatException>(() => Breakpoint.LoadBreakpoints(file, true));
                var breakpoints = Breakpoint.LoadBreakpoints(file, false);
                var bp = Assert.Single(breakpoints);
                // The flag column's "X" is read as true.
                Assert.True(bp.ECV_ECOFF_TENTATIVE);
                Assert.Equal("0.5", bp.I);
                Assert.Empty(Breakpoint.LoadBreakpoints(file + ".missing", true));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
