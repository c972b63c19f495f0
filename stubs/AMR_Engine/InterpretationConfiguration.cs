// Stand-in for the product maker's AMR interpretation engine (not to be had): the laboratory's interpretation settings.
using System.Collections.Generic;
using System.Linq;

namespace AMR_Engine
{
    public class InterpretationConfiguration
    {
        public int GuidelineYear { get; set; }
        public bool UseIntrinsicResistanceRules { get; set; }
        public bool RoundHalfDilutions { get; set; }
        public List<string> PrioritizedBreakpointTypes { get; set; } = new List<string>();
        public List<string> PrioritizedSitesOfInfection { get; set; } = new List<string>();
        public List<string> DisabledSitesOfInfection { get; set; } = new List<string>();

        /// <summary>Null when no expert rule is chosen.</summary>
        public List<string> EnabledExpertInterpretationRules { get; set; }

        public string UserDefinedBreakpointsFile { get; set; } = string.Empty;
        public List<Breakpoint> UserDefinedBreakpoints { get; set; } = new List<Breakpoint>();

        /// <summary>The engine's defaults: this table's year, human before animal before ECOFF breakpoints, all sites.</summary>
        public static InterpretationConfiguration DefaultConfiguration() => new InterpretationConfiguration
        {
            GuidelineYear = Constants.BreakpointTableRevisionYear,
            UseIntrinsicResistanceRules = true,
            RoundHalfDilutions = true,
            PrioritizedBreakpointTypes = new List<string> { "Human", "Animal", "ECOFF" },
            PrioritizedSitesOfInfection = Constants.SitesOfInfection.DefaultOrder.ToList()
        };

        public InterpretationConfiguration Clone()
        {
            var copy = (InterpretationConfiguration)MemberwiseClone();
            copy.PrioritizedBreakpointTypes = PrioritizedBreakpointTypes?.ToList();
            copy.PrioritizedSitesOfInfection = PrioritizedSitesOfInfection?.ToList();
            copy.DisabledSitesOfInfection = DisabledSitesOfInfection?.ToList();
            copy.EnabledExpertInterpretationRules = EnabledExpertInterpretationRules?.ToList();
            copy.UserDefinedBreakpoints = UserDefinedBreakpoints?.ToList();
            return copy;
        }

        /// <summary>
        /// Brings the site lists in line with the engine's sites: unknown sites are dropped and sites
        /// the priority list lacks are appended in their default order.
        /// </summary>
        public void UpdateSitesOfInfection()
        {
            var known = Constants.SitesOfInfection.DefaultOrder;
            PrioritizedSitesOfInfection = (PrioritizedSitesOfInfection ?? new List<string>()).Where(known.Contains).ToList();
            PrioritizedSitesOfInfection.AddRange(known.Where(s => !PrioritizedSitesOfInfection.Contains(s)));
            DisabledSitesOfInfection = (DisabledSitesOfInfection ?? new List<string>()).Where(known.Contains).ToList();
        }
    }
}
