// Stand-in for the product maker's AMR interpretation engine (not to be had): the constants its callers use.
using System.Collections.Generic;

namespace AMR_Engine
{
    public static class Constants
    {
        /// <summary>Year of the breakpoint table shipped with the engine (AMR_Engine/Breakpoints.txt).</summary>
        public const int BreakpointTableRevisionYear = 2025;

        public const int BreakpointTableRevisionMinorChangeNumber = 0;

        /// <summary>The codes an interpretation is written with; "?", "!" and "*" are suffixes.</summary>
        public static class InterpretationCodes
        {
            public const string Susceptible = "S";
            public const string Intermediate = "I";
            public const string Resistant = "R";
            public const string NonSusceptible = "NS";
            public const string SusceptibleDoseDependent = "SDD";
            public const string WildType = "WT";
            public const string NonWildType = "NWT";
            public const string QuestionMark = "?";
            public const string ExclamationPoint = "!";
            public const string Asterisk = "*";

            /// <summary>No interpretation possible (the same code as a lone question mark).</summary>
            public const string Uninterpretable = QuestionMark;

            /// <summary>Every single category, plain and uncertain ("?").</summary>
            public static IEnumerable<string> SingleInterpretationCodes { get; } = new[]
            {
                Susceptible, Intermediate, Resistant, NonSusceptible, SusceptibleDoseDependent, WildType, NonWildType,
                Susceptible + QuestionMark, Intermediate + QuestionMark, Resistant + QuestionMark, NonSusceptible + QuestionMark,
                SusceptibleDoseDependent + QuestionMark, WildType + QuestionMark, NonWildType + QuestionMark
            };
        }

        /// <summary>MIC values (mg/L) that can be measured.</summary>
        public static class MIC
        {
            public const decimal MinimumMIC_Measurement = 0.001m;
            public const decimal MaximumMIC_Measurement = 2048m;
        }

        /// <summary>Disk zone diameters (mm) that can be measured; the disk itself is 6 mm.</summary>
        public static class Disk
        {
            public const int MinimumDiskMeasurement = 6;
            public const int MaximumDiskMeasurement = 60;
        }

        /// <summary>The sites of infection a breakpoint can be limited to, in default priority order.</summary>
        public static class SitesOfInfection
        {
            public static IReadOnlyList<string> DefaultOrder { get; } = new[]
            {
                "Non-meningitis", "Meningitis", "Uncomplicated urinary tract infection", "Oral", "Intravenous", "Extraintestinal", "Inhalation"
            };
        }
    }
}
