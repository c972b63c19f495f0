/*
 * Builds lists of organism groups as "code, tab, display name" strings and loads such lists into a
 * two-column DataTable. Both property getters build a new list on every read. They mix codes taken
 * from OrganismGroups with fixed codes, whose display text comes from resource strings or from
 * DynamicTranslator.Organism. PopulateDataTableWithCodeList splits each entry at its tab and turns
 * it into a row, replacing the rows the table already held. An entry whose display text itself
 * contains a tab is therefore left out of the table.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources.Resources;

namespace CALNEVIO
{
    internal static partial class modConfigurationRoutines
    {
        /// <summary>
        /// The full list is built in three stages: the "ALL" entry first, then the organism types
        /// from OrganismGroups, then the fixed codes. Each stage is appended as is and in that
        /// order, so the row order a caller sees follows this sequence.
        /// </summary>
        public static List<string> OrganismGroupsFullList
        {
            get
            {
                List<string> Result = new List<string>();
                // "ALL" stands for every organism and comes first, so it is always the first entry
                // and, once loaded, the first row.
                Result.Add("ALL" + "\t" + TorroTec_Resources.AllOrganisms);
                // Each type from GetOrganismTypes gives its Code and its Name passed through
                // DynamicTranslator.Organism. These entries keep the order in which
                // GetOrganismTypes returns them.
                Result.AddRange(OrganismGroups.GetOrganismTypes().Select(g =>
                       g.Code + "\t" + DynamicTranslator.Organism(g.Name)));
                // Group entries take their names from resource strings. Single organisms pass a
                // fixed name through DynamicTranslator.Organism, so the shown text follows the
                // current translation each time the property is read.
                Result.AddRange(new[]{
                    "EBC" + "\t" + TorroTec_Resources.Enterobacterales,
                    "NFR" + "\t" + TorroTec_Resources.NonfermentingGramNegativeRods,
                    "ECO" + "\t" + TorroTec_Resources.AllEscherichiaColi,
                    "XXX" + "\t" + TorroTec_Resources.NoGrowthAndNegativeResults,
                    "CMS" + "\t" + TorroTec_Resources.CommonCommensals,
                    "AC-" + "\t" + DynamicTranslator.Organism("Acinetobacter sp."),
                    "AEC" + "\t" + DynamicTranslator.Organism("Aerococcus sp."),
                    "AER" + "\t" + DynamicTranslator.Organism("Aeromonas sp."),
                    "BCS" + "\t" + DynamicTranslator.Organism("Bacillus sp."),
                    "BAC" + "\t" + DynamicTranslator.Organism("Bacteroides sp."),
                    "BD-" + "\t" + DynamicTranslator.Organism("Bordetella sp."),
                    "BCX" + "\t" + DynamicTranslator.Organism("Burkholderia cepacia complex"),
                    "BUK" + "\t" + DynamicTranslator.Organism("Burkholderia sp."),
                    "CAM" + "\t" + DynamicTranslator.Organism("Campylobacter sp."),
                    "CAN" + "\t" + DynamicTranslator.Organism("Candida sp."),
                    "CI-" + "\t" + DynamicTranslator.Organism("Citrobacter sp."),
                    "CDF" + "\t" + DynamicTranslator.Organism("Clostridium difficile"),
                    "COR" + "\t" + DynamicTranslator.Organism("Corynebacterium sp."),
                    "EN-" + "\t" + DynamicTranslator.Organism("Enterobacter sp."),
                    "ENT" + "\t" + DynamicTranslator.Organism("Enterococcus sp."),
                    "ESC" + "\t" + DynamicTranslator.Organism("Escherichia sp."),
                    "FLA" + "\t" + DynamicTranslator.Organism("Flavobacterium sp."),
                    "FRA" + "\t" + DynamicTranslator.Organism("Francisella sp."),
                    "HIN" + "\t" + DynamicTranslator.Organism("Haemophilus influenzae"),
                    "HA-" + "\t" + DynamicTranslator.Organism("Haemophilus sp."),
                    "KL-" + "\t" + DynamicTranslator.Organism("Klebsiella sp."),
                    "LIS" + "\t" + DynamicTranslator.Organism("Listeria sp."),
                    "MO-" + "\t" + DynamicTranslator.Organism("Moraxella sp."),
                    "MOR" + "\t" + DynamicTranslator.Organism("Morganella sp."),
                    "MYC" + "\t" + DynamicTranslator.Organism("Mycobacterium sp."),
                    "MAX" + "\t" + DynamicTranslator.Organism("Mycobacterium avium complex"),
                    "MTX" + "\t" + DynamicTranslator.Organism("Mycobacterium tuberculosis complex"),
                    "SGM" + "\t" + DynamicTranslator.Organism("Other slow-growing Mycobacteria"),
                    "RGM" + "\t" + DynamicTranslator.Organism("Rapidly-growing Mycobacteria"),
                    "NE-" + "\t" + DynamicTranslator.Organism("Neisseria sp."),
                    "NME" + "\t" + DynamicTranslator.Organism("Neisseria meningitidis"),
                    "PR-" + "\t" + DynamicTranslator.Organism("Proteus sp."),
                    "PRV" + "\t" + DynamicTranslator.Organism("Providencia sp."),
                    "PS-" + "\t" + DynamicTranslator.Organism("Pseudomonas sp."),
                    "SAL" + "\t" + DynamicTranslator.Organism("Salmonella sp."),
                    "GRA" + "\t" + DynamicTranslator.Organism("Salmonella sp., Group A"),
                    "GRB" + "\t" + DynamicTranslator.Organism("Salmonella sp., Group B"),
                    "GRC" + "\t" + DynamicTranslator.Organism("Salmonella sp., Group C"),
                    "GRD" + "\t" + DynamicTranslator.Organism("Salmonella sp., Group D"),
                    "SE-" + "\t" + DynamicTranslator.Organism("Serratia sp."),
                    "SHI" + "\t" + DynamicTranslator.Organism("Shigella sp."),
                    "STA" + "\t" + DynamicTranslator.Organism("Staphylococcus sp."),
                    "SCN" + "\t" + DynamicTranslator.Organism("Staphylococcus, coagulase negative"),
                    "STE" + "\t" + DynamicTranslator.Organism("Stenotrophomonas sp."),
                    "STR" + "\t" + DynamicTranslator.Organism("Streptococcus sp."),
                    "SVI"  + "\t" + DynamicTranslator.Organism("Streptococcus viridans"),
                    "BSA" + "\t" + DynamicTranslator.Organism("Streptococcus, Streptococcus, beta-haem. Group A"),
                    "BSB" + "\t" + DynamicTranslator.Organism("Streptococcus, Streptococcus, beta-haem. Group B"),
                    "BS-" + "\t" + DynamicTranslator.Organism("Streptococcus, beta-hemolytic"),
                    "VI-" + "\t" + DynamicTranslator.Organism("Vibrio sp."),
                    "YER" + "\t" + DynamicTranslator.Organism("Yersinia sp.")});
                // Because the list is new on each read, a caller that changes it does not affect
                // later reads.
                return Result;
            }
        }

        /// <summary>
        /// This is a shorter list for breakpoints. It starts with the Gram-positive, Gram-negative
        /// and anaerobe codes from OrganismGroups and adds "AN-" and "AN+" subgroups, whose names
        /// join two resource strings with ", ". Some organisms have different codes here than in
        /// the full list, for example Enterobacter is "ENB" here and "EN-" there, and Haemophilus
        /// is "HAE" here and "HA-" there.
        /// </summary>
        public static List<string> OrganismGroupsForBreakpoints
        {
            get {
                // The capacity of 26 equals the number of entries listed: ten group entries
                // followed by sixteen single organisms.
                return new List<string>(26) {
                    OrganismGroups.GramPositiveOrganisms.Code + "\t" + TorroTec_Resources.GramPositiveOrganisms,
                    OrganismGroups.GramNegativeOrganisms.Code + "\t" + TorroTec_Resources.GramNegativeOrganisms,
                    "EBC" + "\t" + TorroTec_Resources.Enterobacterales,
                    "NFR" + "\t" + TorroTec_Resources.NonfermentingGramNegativeRods,
                    OrganismGroups.Anaerobes.Code + "\t" + TorroTec_Resources.Anaerobes,
                    "AN-" + "\t" + TorroTec_Resources.Anaerobes + ", " + TorroTec_Resources.GramNegative,
                    "AN+" + "\t" + TorroTec_Resources.Anaerobes + ", " + TorroTec_Resources.GramPositive,
                    "ECO" + "\t" + TorroTec_Resources.AllEscherichiaColi,
                    "XXX" + "\t" + TorroTec_Resources.NoGrowthAndNegativeResults,
                    "CMS" + "\t" + TorroTec_Resources.CommonCommensals,
                    "AC-" + "\t" + DynamicTranslator.Organism("Acinetobacter sp."),
                    "BAC" + "\t" + DynamicTranslator.Organism("Bacteroides sp."),
                    "BD-" + "\t" + DynamicTranslator.Organism("Bordetella sp."),
                    "CAM" + "\t" + DynamicTranslator.Organism("Campylobacter sp."),
                    "COR" + "\t" + DynamicTranslator.Organism("Corynebacterium sp."),
                    "ENB" + "\t" + DynamicTranslator.Organism("Enterobacter sp."),
                    "ENT" + "\t" + DynamicTranslator.Organism("Enterococcus sp."),
                    "HAE" + "\t" + DynamicTranslator.Organism("Haemophilus sp."),
                    "KL-" + "\t" + DynamicTranslator.Organism("Klebsiella sp."),
                    "PS-" + "\t" + DynamicTranslator.Organism("Pseudomonas sp."),
                    "SHI" + "\t" + DynamicTranslator.Organism("Shigella sp."),
                    "SAL" + "\t" + DynamicTranslator.Organism("Salmonella sp."),
                    "STA" + "\t" + DynamicTranslator.Organism("Staphylococcus sp."),
                    "SCN" + "\t" + DynamicTranslator.Organism("Staphylococcus, coagulase negative"),
                    "STR" + "\t" + DynamicTranslator.Organism("Streptococcus sp."),
                    "SVI" + "\t" + DynamicTranslator.Organism("Streptococcus viridans")
                };
            }
        }

        /// <summary>
        /// Fills valueTable from entries of the form "code, tab, name" and writes the code to
        /// column 0 and the name to column 1. The table must have at least two columns that accept
        /// strings, or Rows.Add throws.
        /// </summary>
        public static void PopulateDataTableWithCodeList(DataTable valueTable, List<string> valueList)
        {
            // Old rows are removed first, so after the call the table holds only the entries from
            // valueList. With an empty list the table ends up empty.
            valueTable.Rows.Clear();
            foreach (string s in valueList)
            {
                // For example, "ECO" followed by a tab and the translated name splits into two
                // parts. "AN-" followed by a tab and "Anaerobes, Gram negative" also gives two
                // parts, because the comma is not a separator.
                string[] codes = s.Split(new[] { '\t'});
                // An entry with no tab (one part) or with a second tab (three parts) is skipped
                // without any error.
                if (codes.Count() == 2)
                {
                    valueTable.Rows.Add(new object[]{codes[0], codes[1]});
                }
            }
            // Marks the loaded rows as Unchanged. After loading, the table then shows no pending
            // changes, and GetChanges returns null until the rows are edited.
            valueTable.AcceptChanges();
        }
    }
}
