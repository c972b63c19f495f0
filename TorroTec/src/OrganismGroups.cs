using System.Collections.Generic;
using TorroTec.TorroTec_Resources;

namespace TorroTec
{
    /// <summary>
    /// The eight broad organism types. Each TypeValue equals its index in GetOrganismTypes; TypeString is
    /// the one-letter type of the organism list, Code the group code used in analyses and filters.
    /// </summary>
    public static class OrganismGroups
    {
        public static Organism GramPositiveOrganisms { get; } = new Organism("GM+", "+", 0, "Gram positive organisms");
        public static Organism GramNegativeOrganisms { get; } = new Organism("GM-", "-", 1, "Gram negative organisms");
        public static Organism Anaerobes { get; } = new Organism("ANA", "a", 2, "Anaerobes");
        public static Organism Mycobacteria { get; } = new Organism("MYC", "m", 3, "Mycobacteria");
        public static Organism Fungi { get; } = new Organism("FUN", "f", 4, "Fungi");
        public static Organism Parasites { get; } = new Organism("PAR", "w", 5, "Parasites");
        public static Organism OtherBacteria { get; } = new Organism("BAC", "b", 6, "Other bacteria");
        public static Organism OtherOrganisms { get; } = new Organism("OTH", "o", 7, "Other organisms");

        /// <summary>
        /// Organism code type of a breakpoint for the anaerobe groups AN- and AN+: the anaerobe flag together with
        /// the subkingdom (Gram) code.
        /// </summary>
        public const string AnaerobePlusSubkingdomCode = "ANAEROBE+SUBKINGDOM_CODE";

        /// <summary>
        /// A new array on every call, indexed by TypeValue.
        /// </summary>
        public static Organism[] GetOrganismTypes()
        {
            return new Organism[] { GramPositiveOrganisms, GramNegativeOrganisms, Anaerobes, Mycobacteria, Fungi, Parasites, OtherBacteria, OtherOrganisms };
        }
    }

    /// <summary>
    /// Organism type codes (the one-letter types) with their display text in the current language.
    /// DefaultList starts with the unknown type, followed by the known ones.
    /// </summary>
    public static class OrganismTypeCodes
    {
        public static CodeText Unknown { get; private set; }
        public static CodeText GramPositiveOrganisms { get; private set; }
        public static CodeText GramNegativeOrganisms { get; private set; }
        public static CodeText Anaerobes { get; private set; }
        public static CodeText Mycobacteria { get; private set; }
        public static CodeText Fungi { get; private set; }
        public static CodeText Parasites { get; private set; }
        public static CodeText Insect { get; private set; }
        public static CodeText Virus { get; private set; }
        public static CodeText OtherBacteria { get; private set; }
        public static CodeText OtherOrganisms { get; private set; }
        public static CodeText[] DefaultList { get; private set; }

        static OrganismTypeCodes()
        {
            ResetLanguage();
        }

        /// <summary>
        /// Rebuilds the texts from the resources after the user interface language changed.
        /// </summary>
        public static void ResetLanguage()
        {
            Unknown = new CodeText(" ", Resources.Unknown);
            GramPositiveOrganisms = new CodeText(OrganismGroups.GramPositiveOrganisms.TypeString, Resources.GramPositiveOrganisms);
            GramNegativeOrganisms = new CodeText(OrganismGroups.GramNegativeOrganisms.TypeString, Resources.GramNegativeOrganisms);
            Anaerobes = new CodeText(OrganismGroups.Anaerobes.TypeString, Resources.Anaerobes);
            Mycobacteria = new CodeText(OrganismGroups.Mycobacteria.TypeString, Resources.Mycobacteria);
            Fungi = new CodeText(OrganismGroups.Fungi.TypeString, Resources.Fungi);
            Parasites = new CodeText(OrganismGroups.Parasites.TypeString, Resources.Parasites);
            Insect = new CodeText("i", Resources.Insect);
            Virus = new CodeText("v", "Virus");
            OtherBacteria = new CodeText(OrganismGroups.OtherBacteria.TypeString, Resources.OtherBacteria);
            OtherOrganisms = new CodeText(OrganismGroups.OtherOrganisms.TypeString, Resources.OtherOrganisms);
            DefaultList = new CodeText[] { Unknown, GramPositiveOrganisms, GramNegativeOrganisms, Anaerobes, Mycobacteria, Fungi, Parasites, Insect, Virus, OtherBacteria, OtherOrganisms };
        }
    }
}
