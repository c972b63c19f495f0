/*
 * The result counts of one antibiotic in a %RIS table, for the stacked RIS graphs of the MIMETIA
 * report: resistant, intermediate, susceptible, not tested and without breakpoints. Each share is
 * a percentage of all of them.
 */
namespace CALNEVIO
{
    internal class RIS_Stats
    {
        public RIS_Stats(int r, int i, int s, int notTested, int noBreakpoints)
        {
            R = r;
            I = i;
            S = s;
            NotTested = notTested;
            NoBreakpoints = noBreakpoints;
        }

        public int R { get; private set; }
        public int I { get; private set; }
        public int S { get; private set; }
        public int NotTested { get; private set; }
        public int NoBreakpoints { get; private set; }

        public int Total => R + I + S + NotTested + NoBreakpoints;

        public double Ratio(int count) => Total == 0 ? 0d : count * 100d / Total;
    }
}
