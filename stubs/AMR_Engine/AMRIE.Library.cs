// Stand-in for the product maker's AMR interpretation engine (not to be had): its older namespace AMRIE.Library,
// the same API as AMR_Engine. The classes derive from the AMR_Engine ones, so a configuration or breakpoint made
// on either side can be used on the other wherever the AMR_Engine type is named.
using System.Collections.Generic;

namespace AMRIE.Library
{
    public static class Constants
    {
        public const int BreakpointTableRevisionYear = AMR_Engine.Constants.BreakpointTableRevisionYear;
        public const int BreakpointTableRevisionMinorChangeNumber = AMR_Engine.Constants.BreakpointTableRevisionMinorChangeNumber;

        public static class InterpretationCodes
        {
            public const string Susceptible = AMR_Engine.Constants.InterpretationCodes.Susceptible;
            public const string Intermediate = AMR_Engine.Constants.InterpretationCodes.Intermediate;
            public const string Resistant = AMR_Engine.Constants.InterpretationCodes.Resistant;
            public const string NonSusceptible = AMR_Engine.Constants.InterpretationCodes.NonSusceptible;
            public const string SusceptibleDoseDependent = AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent;
            public const string WildType = AMR_Engine.Constants.InterpretationCodes.WildType;
            public const string NonWildType = AMR_Engine.Constants.InterpretationCodes.NonWildType;
            public const string QuestionMark = AMR_Engine.Constants.InterpretationCodes.QuestionMark;
            public const string ExclamationPoint = AMR_Engine.Constants.InterpretationCodes.ExclamationPoint;
            public const string Asterisk = AMR_Engine.Constants.InterpretationCodes.Asterisk;

            public static IEnumerable<string> SingleInterpretationCodes => AMR_Engine.Constants.InterpretationCodes.SingleInterpretationCodes;
        }
    }

    public class Breakpoint : AMR_Engine.Breakpoint
    {
        protected Breakpoint()
        {
        }
    }

    public class InterpretationConfiguration : AMR_Engine.InterpretationConfiguration
    {
    }

    public class Antibiotic : AMR_Engine.Antibiotic
    {
        protected Antibiotic()
        {
        }
    }
}
