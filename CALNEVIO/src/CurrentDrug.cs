/*
 * One antibiotic of the isolate being analysed or entered: its place in the laboratory's list, the
 * breakpoints that apply to the current organism, and the result with its raw and expert
 * interpretations.
 */
namespace CALNEVIO
{
    internal struct CurrentDrug
    {
        public int DrugNumber;
        public bool DrugFoundInFile;
        public string CurrentOrganism;
        public int CurrentOrganismType;
        public float LowBreakPoint;
        public float HighBreakPoint;
        public string IntermediateRange;
        public string SDD_Range;
        public float LowQCBreakpoint;
        public float HighQCBreakpoint;
        public string BreakpointType;
        public string SiteOfInfection;
        public string Host;
        public string ProxyTestMethodsFound;
        public float TestResultValue;
        public string TestResultString;
        public string TestInterpretationRaw;
        public string TestInterpretationExpert;
    }
}
