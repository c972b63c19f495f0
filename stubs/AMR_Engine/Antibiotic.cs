// Stand-in for the product maker's AMR interpretation engine (not to be had): the antibiotic list.
using System.Collections.Generic;

namespace AMR_Engine
{
    /// <summary>
    /// One antibiotic and potency of AMR_Engine/Antibiotics.txt. The guideline columns (CLSI, EUCAST,
    /// SFM) are true (1 in the file) where that guideline has breakpoints for it.
    /// </summary>
    public class Antibiotic
    {
        public string CALNEVIO_ABX_CODE { get; private set; } = string.Empty;
        public string ANTIBIOTIC { get; private set; } = string.Empty;
        public string POTENCY { get; private set; } = string.Empty;
        public string CLASS { get; private set; } = string.Empty;
        public string SUBCLASS { get; private set; } = string.Empty;
        public string ATC_CODE { get; private set; } = string.Empty;
        public string WHO_CODE { get; private set; } = string.Empty;
        public bool CLSI { get; private set; }
        public bool EUCAST { get; private set; }
        public bool SFM { get; private set; }
        public bool HUMAN { get; private set; }
        public bool VETERINARY { get; private set; }
        public bool ANIMAL_GP { get; private set; }

        protected Antibiotic()
        {
        }

        public static List<Antibiotic> AllAntibiotics => s_allAntibiotics ??= CodeTables.Load<Antibiotic>(CodeTables.PathOf("Antibiotics.txt"));

        private static List<Antibiotic> s_allAntibiotics;

        public static class GuidelineNames
        {
            public const string CLSI = "CLSI";
            public const string EUCAST = "EUCAST";
            public const string SFM = "SFM";
        }
    }
}
