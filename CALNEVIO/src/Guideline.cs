/*
 * A breakpoint guideline the program knows (code, name, year and the variable it is stored under).
 */
namespace CALNEVIO
{
    internal struct Guideline
    {
        public string GuidelinesCode;
        public string GuidelinesName;
        public int GuidelinesYear;
        public string GuidelinesVariable;
    }
}
