/*
 * A species-specific breakpoint of the laboratory: for one antibiotic (DrugNumber, DrugCodeComplete)
 * and one organism code, the low and high breakpoints that replace the general ones.
 */
namespace CALNEVIO
{
    internal struct SpecialBreakpoint
    {
        public int DrugNumber;
        public string DrugCodeComplete;
        public string OrganismCode;
        public float LowSpecial;
        public float HighSpecial;
        public string IntermediateRange;
        public string SDD_Range;
        public string BreakpointType;
        public string SiteOfInfection;
        public string Host;
    }
}
