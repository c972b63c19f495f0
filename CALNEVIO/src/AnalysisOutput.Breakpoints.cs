using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal partial class AnalysisOutput : FormTemplate
    {
        /// <summary>
        /// The breakpoints and quality-control range a histogram marks for one antibiotic of the
        /// results. Numbers up to the upper bound of s_analysisCurrentLabDrugs are the lab's
        /// antibiotics, higher ones the additional breakpoints (counted on from there), as the
        /// analysis numbered them; S is the low breakpoint and R the high one.
        /// </summary>
        private static void GetCurrentBreakpoints(ref int breakpointDrugNumber, ref float breakpointS, ref float breakpointR, ref float qcLow, ref float qcHigh)
        {
            int lastLabDrug = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);
            var drug = breakpointDrugNumber <= lastLabDrug
                ? Globals.s_analysisCurrentLabDrugs[breakpointDrugNumber]
                : Globals.s_analysisCurrentDrugAdditionalBreakpoints[breakpointDrugNumber - lastLabDrug];

            breakpointS = drug.LowBreakPoint;
            breakpointR = drug.HighBreakPoint;
            qcLow = drug.LowQCBreakpoint;
            qcHigh = drug.HighQCBreakpoint;
        }
    }
}
