// Stand-in for the product maker's AMR interpretation engine (not to be had): the pattern of a numeric test result.
using System.Text.RegularExpressions;

namespace AMR_Engine
{
    public static class InterpretationLibrary
    {
        /// <summary>A numeric test result: an optional sign (&lt;, &lt;=, =, &gt;=, &gt;) and a number, e.g. "&lt;=0.5", "22".</summary>
        public static Regex NumericAntibioticResultRegex { get; } = new Regex(@"^\s*(<=|>=|<|>|=)?\s*(\d+(?:\.\d*)?|\.\d+)\s*$");
    }
}
