/*
 * Builds the lists of organism group codes and display names used when configuring the program,
 * and loads such lists into data tables. Each entry is one string holding a code, a tab, then a
 * display name. Display names come either from the Resources strings or from
 * DynamicTranslator.Organism applied to a fixed name. Both list properties build a new list on
 * every read, so names reflect whatever those lookups return at that moment.
 * PopulateDataTableWithCodeList splits each entry at the tab and adds the code and name as a row.
 */
using AMRIE.Library;
using TorroTec;
using System.Data;
using System.Linq;
using System.Collections.Generic;
using TorroTec.TorroTec_Resources;


namespace CALNEVIO
{
    internal static partial class modConfigurationRoutines
    {
        /// <summary>
        /// Entries run in three parts: the ALL entry first, then the groups returned by
        /// OrganismGroups.GetOrganismTypes, then a fixed set of codes in the order written.
        /// </summary>
        public static List<string> OrganismGroupsFullList
        {
            get
            {
                List<string> ol = new List<string>();
                // ALL always heads the list, ahead of any group.
                ol.Add("ALL\t" + Resources.AllOrganisms);
                // Each group contributes its own Code, and its Name is passed through
                // DynamicTranslator.Organism for display, so the middle of the list depends on
                // what GetOrganismTypes returns.
                ol.AddRange(OrganismGroups.GetOrganismTypes().Select(g => g.Code + "\t" + DynamicTranslator.Organism(g.Name)));
                // This fixed block is appended after the returned groups and is not checked
                // against them. A code appearing in both places would be listed twice.
                ol.AddRange(new string[] {   "EBC\t" + Resources.Enterobacterales,
                                "NFR\t" + Resources.NonfermentingGramNegativeRods,
                                "ECO\t" + Resources.AllEscherichiaColi,
                                "XXX\t" + Resources.NoGrowthAndNegativeResults,
                                "CMS\t" + Resources.CommonCommensals,
                                "AC-\t" + DynamicTranslator.Organism("Acinetobacter sp."),
                                "AEC\t" + DynamicTranslator.Organism("Aerococcus sp."),
                                "AER\t" + DynamicTranslator.Organism("Aeromonas sp."),
                                "BCS\t" + DynamicTranslator.Organism("Bacillus sp."),
                                "BAC\t" + DynamicTranslator.Organism("Bacteroides sp."),
                                "BD-\t" + DynamicTranslator.Organism("Bordetella sp."),
                                "BCX\t" + DynamicTranslator.Organism("Burkholderia cepacia complex"),
                                "BUK\t" + DynamicTranslator.Organism("Burkholderia sp."),
                                "CAM\t" + DynamicTranslator.Organism("Campylobacter sp."),
                                "CAN\t" + DynamicTranslator.Organism("Candida sp."),
                                "CI-\t" + DynamicTranslator.Organism("Citrobacter sp."),
                                "CDF\t" + DynamicTranslator.Organism("Clostridium difficile"),
                                "COR\t" + DynamicTranslator.Organism("Corynebacterium sp."),
                                "EN-\t" + DynamicTranslator.Organism("Enterobacter sp."),
                                "ENT\t" + DynamicTranslator.Organism("Enterococcus sp."),
                                "ESC\t" + DynamicTranslator.Organism("Escherichia sp."),
                                "FLA\t" + DynamicTranslator.Organism("Flavobacterium sp."),
                                "FRA\t" + DynamicTranslator.Organism("Francisella sp."),
                                "HIN\t" + DynamicTranslator.Organism("Haemophilus influenzae"),
                                "HA-\t" + DynamicTranslator.Organism("Haemophilus sp."),
                                "KL-\t" + DynamicTranslator.Organism("Klebsiella sp."),
                                "LIS\t" + DynamicTranslator.Organism("Listeria sp."),
                                "MO-\t" + DynamicTranslator.Organism("Moraxella sp."),
                                "MOR\t" + DynamicTranslator.Organism("Morganella sp."),
                                "MYC\t" + DynamicTranslator.Organism("Mycobacterium sp."),
                                "MAX\t" + DynamicTranslator.Organism("Mycobacterium avium complex"),
                                "MTX\t" + DynamicTranslator.Organism("Mycobacterium tuberculosis complex"),
                                "SGM\t" + DynamicTranslator.Organism("Other slow-growing Mycobacteria"),
                                "RGM\t" + DynamicTranslator.Organism("Rapidly-growing Mycobacteria"),
                                "NE-\t" + DynamicTranslator.Organism("Neisseria sp."),
                                "NME\t" + DynamicTranslator.Organism("Neisseria meningitidis"),
                                "PR-\t" + DynamicTranslator.Organism("Proteus sp."),
                                "PRV\t" + DynamicTranslator.Organism("Providencia sp."),
                                "PS-\t" + DynamicTranslator.Organism("Pseudomonas sp."),
                                "SAL\t" + DynamicTranslator.Organism("Salmonella sp."),
                                "GRA\t" + DynamicTranslator.Organism("Salmonella sp., Group A"),
                                "GRB\t" + DynamicTranslator.Organism("Salmonella sp., Group B"),
                                "GRC\t" + DynamicTranslator.Organism("Salmonella sp., Group C"),
                                "GRD\t" + DynamicTranslator.Organism("Salmonella sp., Group D"),
                                "SE-\t" + DynamicTranslator.Organism("Serratia sp."),
                                "SHI\t" + DynamicTranslator.Organism("Shigella sp."),
                                "STA\t" + DynamicTranslator.Organism("Staphylococcus sp."),
                                "SCN\t" + DynamicTranslator.Organism("Staphylococcus, coagulase negative"),
                                "STE\t" + DynamicTranslator.Organism("Stenotrophomonas sp."),
                                "STR\t" + DynamicTranslator.Organism("Streptococcus sp."),
                                "SVI\t" + DynamicTranslator.Organism("Streptococcus viridans"),
                                "BSA\t" + DynamicTranslator.Organism("Streptococcus, Streptococcus, beta-haem. Group A"),
                                "BSB\t" + DynamicTranslator.Organism("Streptococcus, Streptococcus, beta-haem. Group B"),
                                "BS-\t" + DynamicTranslator.Organism("Streptococcus, beta-hemolytic"),
                                "VI-\t" + DynamicTranslator.Organism("Vibrio sp."),
                                "YER\t" + DynamicTranslator.Organism("Yersinia sp."),
});
                // A fresh list is returned on every read, so callers may modify it without
                // affecting later reads.
                return ol;
            }
        }
        /// <summary>
        /// This is a shorter list for breakpoint configuration. Its first entries combine group
        /// codes taken from OrganismGroups with resource names, and the rest are fixed codes with
        /// translated organism names.
        /// </summary>
        public static List<string> OrganismGroupsForBreakpoints
        {
            get
            {
                // The capacity of 26 equals the number of entries written below: ten group or
                // category entries, then sixteen organism entries. Adding entries only makes the
                // list grow past that capacity.
                return new List<string>(26) { OrganismGroups.GramPositiveOrganisms.Code + "\t" + Resources.GramPositiveOrganisms,
                           OrganismGroups.GramNegativeOrganisms.Code + "\t" + Resources.GramNegativeOrganisms,
                           "EBC\t" + Resources.Enterobacterales,
                           "NFR\t" + Resources.NonfermentingGramNegativeRods,
                           OrganismGroups.Anaerobes.Code + "\t" + Resources.Anaerobes,
                           "AN-\t" + Resources.Anaerobes +", " +Resources.GramNegative,
                           "AN+\t" + Resources.Anaerobes + ", " + Resources.GramPositive,
                           "ECO\t" + Resources.AllEscherichiaColi,
                           "XXX\t" + Resources.NoGrowthAndNegativeResults,
                           "CMS\t" + Resources.CommonCommensals,
                           "AC-\t" + DynamicTranslator.Organism("Acinetobacter sp."),
                           "BAC\t" + DynamicTranslator.Organism("Bacteroides sp."),
                           "BD-\t" + DynamicTranslator.Organism("Bordetella sp."),
                           "CAM\t" + DynamicTranslator.Organism("Campylobacter sp."),
                           "COR\t" + DynamicTranslator.Organism("Corynebacterium sp."),
                           "ENB\t" + DynamicTranslator.Organism("Enterobacter sp."),
                           "ENT\t" + DynamicTranslator.Organism("Enterococcus sp."),
                           "HAE\t" + DynamicTranslator.Organism("Haemophilus sp."),
                           "KL-\t" + DynamicTranslator.Organism("Klebsiella sp."),
                           "PS-\t" + DynamicTranslator.Organism("Pseudomonas sp."),
                           "SHI\t" + DynamicTranslator.Organism("Shigella sp."),
                           "SAL\t" + DynamicTranslator.Organism("Salmonella sp."),
                           "STA\t" + DynamicTranslator.Organism("Staphylococcus sp."),
                           "SCN\t" + DynamicTranslator.Organism("Staphylococcus, coagulase negative"),
                           "STR\t" + DynamicTranslator.Organism("Streptococcus sp."),
                           "SVI\t" + DynamicTranslator.Organism("Streptococcus viridans")
                };
            }
        }
        /// <summary>
        /// Replaces the rows of valueTable with one row per well-formed entry in valueList. The
        /// table needs at least two columns, because the code and name are added by position into
        /// the first two. A null valueList throws when the loop starts.
        /// </summary>
        public static void PopulateDataTableWithCodeList(DataTable valueTable, List<string> valueList)
        {
            // Existing rows are removed first, so repeated calls replace the contents rather than
            // appending. An empty list leaves the table empty.
            valueTable.Rows.Clear();
            foreach (string v in valueList)
            {
                // The separator is the first character of the one-character string "\t", which is
                // the tab. For example, "ECO\t" followed by a name splits into "ECO" and that
                // name.
                string[] a = v.Split("\t".First());
                // Only entries that split into exactly two parts are kept. An entry with no tab,
                // or with a second tab inside the name, is skipped without any error.
                if (a.Count() == 2)
                {
                    // The code becomes the first column value and the display name the second.
                    valueTable.Rows.Add(a[0], a[1]);
                }
            }
            // Accepting changes marks every new row as unchanged, so the loaded list is treated as
            // the table's baseline state. Later edits then show up as the only pending changes.
            valueTable.AcceptChanges();
        }
    }
}
