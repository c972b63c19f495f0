// Stand-in for the product maker's AMR interpretation engine (not to be had): the organism list.
using System.Collections.Generic;
using System.Linq;

namespace AMR_Engine
{
    /// <summary>
    /// One organism of AMR_Engine/Organisms.txt with the groups a breakpoint can name through its
    /// ORGANISM_CODE_TYPE (CALNEVIO_ORG_CODE, GENUS_CODE, FAMILY_CODE, ...).
    /// </summary>
    public class Organism
    {
        public string CALNEVIO_ORG_CODE { get; private set; } = string.Empty;
        public string ORGANISM { get; private set; } = string.Empty;
        public string TAXONOMIC_STATUS { get; private set; } = string.Empty;
        public bool COMMON { get; private set; }
        public string ORGANISM_TYPE { get; private set; } = string.Empty;
        public string FAMILY_CODE { get; private set; } = string.Empty;
        public string GENUS_GROUP { get; private set; } = string.Empty;
        public string GENUS_CODE { get; private set; } = string.Empty;
        public string SPECIES_GROUP { get; private set; } = string.Empty;
        public string SEROVAR_GROUP { get; private set; } = string.Empty;
        public string SCT_CODE { get; private set; } = string.Empty;
        public string SCT_TEXT { get; private set; } = string.Empty;
        public bool COMMON_COMMENSAL { get; private set; }

        /// <summary>Code of the organism this one was merged into (a code no longer in use).</summary>
        public string MERGED_INTO { get; private set; } = string.Empty;

        protected Organism()
        {
        }

        public static List<Organism> AllOrganisms => s_allOrganisms ??= CodeTables.Load<Organism>(CodeTables.PathOf("Organisms.txt"));

        private static List<Organism> s_allOrganisms;

        /// <summary>Old organism code to the code that replaced it.</summary>
        public static Dictionary<string, string> MergedOrganisms =>
            s_mergedOrganisms ??= AllOrganisms.Where(o => o.MERGED_INTO.Length > 0).ToDictionary(o => o.CALNEVIO_ORG_CODE, o => o.MERGED_INTO);

        private static Dictionary<string, string> s_mergedOrganisms;
    }
}
