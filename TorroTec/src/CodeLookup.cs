/*
 * Loads the code tables (countries, data fields, antibiotics, expert rules and MIC panels) from
 * delimited text files into DataTables, and answers lookups against them. For each file, the
 * header line maps column names to positions. Organism rows come from AMR_Engine.Organism's lists
 * rather than a file: LoadOrganismLists builds that table, and GetOrganismFromDataRow turns its
 * rows into Organism values. MatchOrganism and OrganismReplacementReverseLookup build static
 * dictionaries from an organism table on their first call and reuse them afterwards. Each nested
 * *Columns class holds static DataColumn objects naming one table's columns. Because a DataColumn
 * can belong to only one table, their NewTable methods renew or clone those objects before
 * building a table.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;

namespace TorroTec
{
    public static partial class CodeLookup
    {
        /// <summary>
        /// Builds a display name by putting whichever of guidelines and potency are non-empty in
        /// parentheses after the antibiotic, joined by a hyphen when both are present. ("AMP", "",
        /// "10") gives "AMP (10)", ("AMP", "GL", "") gives "AMP (GL)", and ("AMP", "GL", "10")
        /// gives "AMP (GL-10)". With both empty or null, the antibiotic text comes back unchanged.
        /// </summary>
        public static string MakeFullAntibioticName(string locAntibiotic, string locGuidelines, string locPotency)
        {
            if (string.IsNullOrEmpty(locGuidelines))
            {
                if (string.IsNullOrEmpty(locPotency))
                {
                    return locAntibiotic;
                }
                return $"{locAntibiotic} ({locPotency})";
            }
            else
            {
                if(string.IsNullOrEmpty(locPotency))
                {
                    return $"{locAntibiotic} ({locGuidelines})";
                } 
                return $"{locAntibiotic} ({locGuidelines}-{locPotency})";
            }
        }

        /// <summary>
        /// Builds an Organism from a row of the organism table, reading cells by the names held in
        /// OrganismColumns. It therefore also works on a row not yet added to a table, which is how
        /// LoadOrganismLists uses it.
        /// </summary>
        public static Organism GetOrganismFromDataRow(DataRow r)
        {
            // Starts from the default value and lets Initialize prepare it before any field is
            // assigned.
            Organism currOrg = default(Organism);
            currOrg.Initialize();
            currOrg.Code = DatabaseHelper.NullSafeString(r[CodeLookup.OrganismColumns.OrgCode.ColumnName]);
            currOrg.Name = DatabaseHelper.NullSafeString(r[CodeLookup.OrganismColumns.Organism.ColumnName]);
            currOrg.TypeString = DatabaseHelper.NullSafeString(r[CodeLookup.OrganismColumns.Gram.ColumnName]);
            currOrg.GenusCode = DatabaseHelper.NullSafeString(r[CodeLookup.OrganismColumns.GenusCode.ColumnName]);

            var groupHash = new HashSet<string>();
            // ORG_GROUP holds group codes joined by '|', as LoadOrganismLists writes them; the
            // HashSet drops repeats, so "F1|G2|F1" gives the set {F1, G2}.
            foreach (var OrgGroup in DatabaseHelper.NullSafeString(r[CodeLookup.OrganismColumns.OrganismGroup.ColumnName]).Split('|'))
            {
                groupHash.Add(OrgGroup);
            }
            currOrg.SetGroups(groupHash);
            // SCT_CODE is a long column that stays DBNull when LoadOrganismLists could not parse
            // the source code. NullSafeLong is given 0 as its fallback, and the number is stored
            // as text.
            currOrg.SnomedCode = DatabaseHelper.NullSafeLong(r[CodeLookup.OrganismColumns.SnomedCode.ColumnName], 0).ToString();
            currOrg.SnomedText = DatabaseHelper.NullSafeString(r[CodeLookup.OrganismColumns.SnomedDisplayText.ColumnName]);
            // The raw GRAM text goes through GetOrganismType, which may rewrite both the numeric
            // type and the text; a GRAM of "7", for example, becomes the gram-positive group's
            // value and string. The locals carry the values in, and the results are stored back on
            // the organism.
            int orgTypeValue = currOrg.TypeValue;
            string orgTypeString = currOrg.TypeString;
            CodeLookup.GetOrganismType(ref orgTypeValue, ref orgTypeString);
            currOrg.TypeValue = orgTypeValue;
            currOrg.TypeString = orgTypeString;
            return currOrg;
        }

        /// <summary>
        /// Organisms from rows with STATUS 'C', keyed by lowercased, row-filter-escaped code. It is
        /// null until MatchOrganism first builds it and is not rebuilt afterwards.
        /// </summary>
        private static Dictionary<string, Organism> OrganismLookup { get; set; }

        /// <summary>
        /// Fills a fresh OrganismLookup from rows whose STATUS is 'C'. The key transform here must
        /// stay identical to the one MatchOrganism applies to the code it looks up, or codes stop
        /// matching. Two rows whose codes differ only in case give the same key, and Dictionary.Add
        /// then throws ArgumentException.
        /// </summary>
        private static void SetupOrganismLookup(DataTable gAllOrganismsTable)
        {
            OrganismLookup = new Dictionary<string, Organism>();

            var dv = new DataView(gAllOrganismsTable);
            dv.RowFilter = "[STATUS] = 'C'";
            // The using block disposes the view once enumeration ends.
            using (dv)
            {
                foreach (DataRowView rv in dv)
                {
                    Organism newOrg = GetOrganismFromDataRow(rv.Row);
                    OrganismLookup.Add(newOrg.Code.ToLowerInvariant().EscapeRowFilterTerm(), newOrg);
                }
            }
        }

        /// <summary>
        /// Maps the code of a row that has been replaced to the Organism that replaces it; built
        /// together with OrganismLookup in MatchOrganism.
        /// </summary>
        private static Dictionary<string, Organism> ReplacementLookup { get; set; }

        /// <summary>
        /// Reads rows with STATUS 'O' and a non-empty REPLACED_BY, and records the organism each
        /// one is replaced by. The replacing code is looked up in OrganismLookup, so
        /// SetupOrganismLookup must run first. A code whose replacement is not in that dictionary
        /// is left out, and when one code appears in several rows, the first row seen wins.
        /// </summary>
        private static void SetupReplacementLookups(DataTable gAllOrganismsTable)
        {
            ReplacementLookup = new Dictionary<string, Organism>();
            var dv = new DataView(gAllOrganismsTable);
            dv.RowFilter = "[STATUS] = 'O' AND [REPLACED_BY] <> ''";
            using (dv)
            {

                foreach (DataRowView rv in dv)
                {
                    string currCode = DatabaseHelper.NullSafeString(rv.Row[CodeLookup.OrganismColumns.OrgCode.ColumnName]);
                    string replacedByCode = DatabaseHelper.NullSafeString(rv.Row[CodeLookup.OrganismColumns.ReplacedBy.ColumnName]);
                    // Also drops whitespace-only codes, which the row filter's <> '' test lets
                    // through.
                    if (!String.IsNullOrWhiteSpace(replacedByCode))
                    {
                        if (!(ReplacementLookup.ContainsKey(currCode)))
                        {
                            if (OrganismLookup.ContainsKey(replacedByCode))
                            {
                                ReplacementLookup.Add(currCode, OrganismLookup[replacedByCode]);
                            }
                        }
                    }
                }

            }
        }

        /// <summary>
        /// Maps a replacing code to the list of codes that name it in REPLACED_BY, in view order;
        /// built only by OrganismReplacementReverseLookup.
        /// </summary>
        private static Dictionary<string, List<string>> ReplacementReverseLookup { get; set; }

        /// <summary>
        /// Unlike SetupReplacementLookups, it needs no OrganismLookup and keeps every matching row.
        /// A code listed twice therefore appears twice in its list, and a whitespace-only
        /// REPLACED_BY becomes a key of its own.
        /// </summary>
        private static void SetupReplacementReverseLookup(DataTable gAllOrganismsTable)
        {
            ReplacementReverseLookup = new Dictionary<string, List<string>>();
            var dv = new DataView(gAllOrganismsTable);
            dv.RowFilter = "[STATUS] = 'O' AND [REPLACED_BY] <> ''";
            using (dv)
            {

                foreach (DataRowView rv in dv)
                {
                    string currCode = DatabaseHelper.NullSafeString(rv.Row[CodeLookup.OrganismColumns.OrgCode.ColumnName]);
                    string replacedByCode = DatabaseHelper.NullSafeString(rv.Row[CodeLookup.OrganismColumns.ReplacedBy.ColumnName]);
                    // Groups replaced codes under their replacement: rows (A→N) and (B→N) give N →
                    // [A, B].
                    if (ReplacementReverseLookup.ContainsKey(replacedByCode))
                    {
                        ReplacementReverseLookup[replacedByCode].Add(currCode);
                    }
                    else
                    {
                        ReplacementReverseLookup.Add(replacedByCode, new List<string>(1) { currCode });
                    }
                }
            }
        }

        /// <summary>
        /// Returns the codes replaced by newCode, or null when none point at it. The table is read
        /// only while the cache is still null, so later calls ignore the argument. ToList hands
        /// back a new list, so callers may change it without touching the cache. The lookup is
        /// case-sensitive and uses newCode exactly as given.
        /// </summary>
        public static List<string> OrganismReplacementReverseLookup(string newCode, DataTable g_AllOrganismsTable)
        {
            if (ReplacementReverseLookup == null)
            {
                SetupReplacementReverseLookup(g_AllOrganismsTable);
            }
            if (ReplacementReverseLookup.ContainsKey(newCode))
            {
                return ReplacementReverseLookup[newCode].ToList();
            }
            return null;
        }

        /// <summary>
        /// Resolves TheOrganism.Code to a full Organism: first among STATUS 'C' codes, then among
        /// replaced codes. On a hit it replaces TheOrganism in place and returns true; on a miss it
        /// returns false and leaves TheOrganism as it was. Both dictionaries are built on the first
        /// call from the given table and reused afterwards.
        /// </summary>
        public static bool MatchOrganism(ref Organism TheOrganism, DataTable g_AllOrganismsTable)
        {
            if (OrganismLookup == null)
            {
                // Order matters here, because SetupReplacementLookups reads OrganismLookup.
                SetupOrganismLookup(g_AllOrganismsTable);
                SetupReplacementLookups(g_AllOrganismsTable);
            }
            // Same lowercase-and-escape transform as the OrganismLookup keys, so "ABC" and "abc"
            // find the same entry.
            string targetOrg = TheOrganism.Code.ToLowerInvariant().EscapeRowFilterTerm();
            if (OrganismLookup.ContainsKey(targetOrg))
            {
                Organism matchedOrg = OrganismLookup[targetOrg];
                // A direct match keeps the caller's code as written and its DynamicGroupCode;
                // every other field comes from the stored organism.
                matchedOrg.Code = TheOrganism.Code;
                matchedOrg.DynamicGroupCode = TheOrganism.DynamicGroupCode;
                TheOrganism = matchedOrg;
                return true;
            }
            if (ReplacementLookup.ContainsKey(targetOrg))
            {
                // A replaced code resolves to its replacement, which keeps the replacement's own
                // code; only DynamicGroupCode is carried over from the caller.
                Organism matchedOrg = ReplacementLookup[targetOrg];
                matchedOrg.DynamicGroupCode = TheOrganism.DynamicGroupCode;
                TheOrganism = matchedOrg;
                return true;
            }
            return false;
        }

        public static bool OrgTypeExists(string orgType)
        {
            // True when any type from OrganismGroups.GetOrganismTypes has this TypeString; null
            // and "" compare equal on both sides.
            return Array.Exists(OrganismGroups.GetOrganismTypes(), o => (o.TypeString ?? "") == (orgType ?? ""));
        }

        /// <summary>
        /// Returns the organism codes selected by sType and theOrganismCode, each followed by a tab
        /// (for example "bsa\tspy\t"), or an empty string when none are found. The sType selector
        /// is matched case-insensitively. SPECIES uses fixed code lists; every other selector
        /// builds a row filter over g_CurrentOrganismsTable and collects its ORG column.
        /// </summary>
        public static string FindSpecies(ref string theOrganismCode, ref string sType, DataTable g_CurrentOrganismsTable, bool g_NarmsLab)
        {
            string selectTerm = string.Empty;
            List<string> organismCodeList = new List<string>();

            // A null sType matches no case and leaves the filter empty, the same as ALL or an
            // unknown selector.
            switch ((sType is null ? null : sType.ToUpperInvariant()) ?? "")
            {
                case "ORGTYPE":
                    {
                        selectTerm = $"GRAM = '{theOrganismCode}'";
                        break;
                    }

                case "GROUP":
                    {
                        // A substring match on the '|'-joined group list, so the code may match
                        // anywhere in it, including inside a longer group code.
                        selectTerm = $"ORG_GROUP LIKE '%{theOrganismCode}%'";
                        break;
                    }

                case "SUB_GROUP":
                    {
                        selectTerm = $"SUB_GROUP = '{theOrganismCode}'";
                        break;
                    }

                case "GENUS":
                    {
                        selectTerm = $"GENUS_CODE = '{theOrganismCode}'";
                        break;
                    }

                case "COMMON_COMMENSAL":
                    {
                        // This selector ignores theOrganismCode and takes every row whose flag is
                        // "X".
                        selectTerm = "COMMON_COMMENSAL = 'X'";
                        break;
                    }

                case "SPECIES":
                    {
                        // Codes are compared exactly as given; a code not listed here leaves the
                        // list empty, and the method returns "".
                        switch (theOrganismCode ?? "")
                        {
                            case "BSA":
                                {
                                    organismCodeList.AddRange(new[] { "bsa", "spy" });
                                    break;
                                }

                            case "BSB":
                                {
                                    organismCodeList.AddRange(new[] { "bsb", "sgc" });
                                    break;
                                }

                            case "CDF":
                                {
                                    organismCodeList.AddRange(new[] { "cdf", "cd+", "cd-" });
                                    break;
                                }

                            case "HIN":
                                {
                                    organismCodeList.AddRange(new[] { "hin", "hxt", "hxb", "hib" });
                                    break;
                                }

                            case "NME":
                                {
                                    organismCodeList.AddRange(new[] { "nme", "nmo", "nma", "nmb", "nmc" });
                                    break;
                                }
                        }

                        break;
                    }

                case "ALL":
                    {
                        // ALL keeps selectTerm empty, and an empty RowFilter passes every row of
                        // the table.
                        break;
                    }
            }

            // This comparison ignores case, as the switch above does.
            if (sType.NullSafeUpperInvariant() != "SPECIES")
            {
                // Skipped for SPECIES, whose codes were fixed above without reading the table.
                var dv0 = new DataView(g_CurrentOrganismsTable);
                dv0.RowFilter = selectTerm;
                if (dv0.Count > 0)
                {
                    foreach (DataRowView rowView in dv0)
                    {
                        var row = rowView.Row;
                        organismCodeList.Add(DatabaseHelper.NullSafeString(row["ORG"]));
                    }

                    // The extra "epr" code is added only for GENUS with code "ENT" when g_NarmsLab
                    // is set, and only if the filter matched at least one row.
                    if (((sType is null ? null : sType.ToUpperInvariant()) ?? "") == "GENUS" & g_NarmsLab & theOrganismCode == "ENT")
                    {
                        organismCodeList.Add("epr");
                    }
                }
            }

            if (organismCodeList.Count > 0)
            {
                // Every code, the last included, ends with a tab: ["a", "b"] gives "a\tb\t".
                return string.Join("\t", organismCodeList) + "\t";
            }
            return string.Empty;
        }

        /// <summary>
        /// Finds the longest form of the search that still matches at least one row of dt. A term
        /// matches a row when the code column starts with it, or when the display column has a word
        /// starting with it at its start or after a space, hyphen, opening parenthesis or slash.
        /// When there are several terms, all must match the same row. Returns an empty string when
        /// nothing matches or the search is blank; searchString must not be null, since Trim is
        /// called on it.
        /// </summary>
        public static string DetermineInitialSearchString(string searchString, DataTable dt, string codeColumnName, string displayColumnName)
        {
            searchString = searchString.Trim();
            // Splitting on single spaces and dropping blanks turns "staph  aur" into ["staph",
            // "aur"].
            var allSearchTerms = searchString.Split(' ').Where(str => !string.IsNullOrWhiteSpace(str)).ToList();

            List<string> searchTerms = allSearchTerms.ToList();
            using (var dv = new DataView(dt))
            {
                // First stage: drop whole terms from the end until the rest match together. "staph
                // aur xq" tries "staph aur xq", then "staph aur", then "staph".
                while (searchTerms.Count > 0)
                {
                    // Builds one parenthesised OR group per term, joined with AND; each term is
                    // escaped before it goes into the filter text.
                    string currSearchString = string.Join(" AND ", searchTerms.Select(term => $"([{codeColumnName}] LIKE '{term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '{term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '% {term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '%-{term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '%[(]{term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '%/{term.EscapeRowFilterTerm()}%')"));
                    dv.RowFilter = currSearchString;
                    if (dv.Count > 0)
                    {
                        return string.Join(" ", searchTerms);
                    }
                    else
                    {
                        searchTerms.RemoveAt(searchTerms.Count - 1);
                    }
                }
                // Second stage, reached when not even the first term matches: the first later term
                // that matches on its own is returned, so "zz aur" can still give "aur".
                foreach (string currTerm in allSearchTerms)
                {
                    string currSearchString = $"([{codeColumnName}] LIKE '{currTerm.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '{currTerm.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '% {currTerm.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '%-{currTerm.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '%[(]{currTerm.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '%/{currTerm.EscapeRowFilterTerm()}%')";
                    dv.RowFilter = currSearchString;
                    if (dv.Count > 0)
                    {
                        return currTerm;
                    }
                }
                // Third stage: cut characters off the end of the trimmed search one at a time,
                // down to its first character, and retry with the terms left. "stq" tries "st",
                // then "s". Unlike the first stage, this can split the last word.
                for (int i = 1, loopTo = searchString.Length - 1; i <= loopTo; i++)
                {
                    var truncSearchTerms = searchString.Substring(0, searchString.Length - i).Trim().Split(' ').Where(str => !string.IsNullOrWhiteSpace(str)).ToList();
                    string currSearchString = string.Join(" AND ", truncSearchTerms.Select(term => $"([{codeColumnName}] LIKE '{term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '{term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '% {term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '%-{term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '%[(]{term.EscapeRowFilterTerm()}%' OR [{displayColumnName}] LIKE '%/{term.EscapeRowFilterTerm()}%')"));
                    dv.RowFilter = currSearchString;
                    if (dv.Count > 0)
                    {
                        return string.Join(" ", truncSearchTerms);
                    }
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// Builds the organism table from AMR_Engine.Organism.AllOrganisms and collects the
        /// organisms flagged COMMON. commonOrganisms ends with a default Organism at index 0,
        /// followed by the common organisms sorted by name, so three common organisms give an array
        /// of four. Returns true when the table has any row.
        /// </summary>
        public static bool LoadOrganismLists(ref Organism[] commonOrganisms, ref DataTable allOrganisms)
        {
            // Index 0 starts as a placeholder; each common organism is appended after it.
            commonOrganisms = new Organism[1];
            allOrganisms = OrganismColumns.NewTable();
            foreach (var org in AMR_Engine.Organism.AllOrganisms)
            {
                DataRow r = allOrganisms.NewRow();
                // ORG
                r[CodeLookup.OrganismColumns.OrgCode] = org.CALNEVIO_ORG_CODE;

                // A code found in MergedOrganisms stores its mapped code as REPLACED_BY. Other
                // codes get an empty REPLACED_BY, which the row filters in the replacement setup
                // methods exclude.
                if (AMR_Engine.Organism.MergedOrganisms.ContainsKey(org.CALNEVIO_ORG_CODE))
                {
                    r[CodeLookup.OrganismColumns.ReplacedBy] = AMR_Engine.Organism.MergedOrganisms[org.CALNEVIO_ORG_CODE];
                }
                else
                {
                    r[CodeLookup.OrganismColumns.ReplacedBy] = String.Empty;
                }
                // GRAM
                r[CodeLookup.OrganismColumns.Gram] = org.ORGANISM_TYPE;
                // ORGANISM
                r[CodeLookup.OrganismColumns.Organism] = org.ORGANISM;
                // ORG_CLEAN
                r[CodeLookup.OrganismColumns.OrganismClean] = org.ORGANISM;
                // STATUS
                r[CodeLookup.OrganismColumns.Status] = org.TAXONOMIC_STATUS;
                // Flag columns are set to "X" only when true and stay DBNull otherwise;
                // FindSpecies's COMMON_COMMENSAL filter looks for "X".
                if (org.COMMON)
                {
                    // COMMON
                    r[CodeLookup.OrganismColumns.Common] = "X";
                }
                // COMMON_COMMENSAL is flagged like COMMON. The ORG_GROUP cell that follows joins
                // family, genus-group and species-group codes with '|', skipping empty ones: F1,
                // "", S3 give "F1|S3", the form GetOrganismFromDataRow splits.
                if (org.COMMON_COMMENSAL)
                {
                    // COMMON_COMMENSAL
                    r[CodeLookup.OrganismColumns.CommonCommensal] = "X";
                }
                // ORG_GROUP
                r[CodeLookup.OrganismColumns.OrganismGroup] = String.Join("|", new string[] { org.FAMILY_CODE, org.GENUS_GROUP, org.SPECIES_GROUP }.Where(v => !string.IsNullOrEmpty(v)));
                // SUB_GROUP
                r[CodeLookup.OrganismColumns.SubGroup] = org.SEROVAR_GROUP;
                // GENUS_CODE
                r[CodeLookup.OrganismColumns.GenusCode] = org.GENUS_CODE;
                // SNOMED_CODE
                if (long.TryParse(org.SCT_CODE, out long tmp))
                {
                    // SCT_CODE is stored as a long only when the text parses; otherwise the cell
                    // stays DBNull.
                    r[CodeLookup.OrganismColumns.SnomedCode] = tmp;
                }
                // SNOMED_DISPLAY_TEXT
                r[CodeLookup.OrganismColumns.SnomedDisplayText] = org.SCT_TEXT;
                // The common organism is built from the row before it is added, so it holds the
                // same values as the table row.
                if (org.COMMON)
                {
                    // The array grows by one for each common organism, so each append copies it.
                    Array.Resize(ref commonOrganisms, commonOrganisms.Length + 1);
                    commonOrganisms[commonOrganisms.Length - 1] = CodeLookup.GetOrganismFromDataRow(r);
                }
                allOrganisms.Rows.Add(r);
            }
            // Sorting DefaultView orders views of the table by organism name but leaves Rows in
            // source order.
            allOrganisms.DefaultView.Sort = $"[{CodeLookup.OrganismColumns.Organism.ColumnName}] ASC";
            // Marks all new rows as Unchanged.
            allOrganisms.AcceptChanges();

            var tmpSortedList = new Organism[1];
            // The placeholder at index 0 is left out of the sort, and a fresh default element is
            // put back in front, so the array keeps its leading placeholder.
            Organism[] commonSorted = new List<Organism>(tmpSortedList.Concat(commonOrganisms.Skip(1).OrderBy(o => o.Name))).ToArray();
            commonOrganisms = commonSorted;
            return allOrganisms.Rows.Count > 0;
        }

        /// <summary>
        /// Names of the code files; each loader appends one to codePath by plain concatenation, so
        /// codePath must end with a directory separator.
        /// </summary>
        public class CodeFiles
        {
            /// <summary>
            /// File names as present in code folder
            /// </summary>
            public const string CountryTable = "COUNTRY.txt", LegacyGeneralBreakpointsTable = "LEGACY_GENERAL_BREAKPOINTS.txt", DataFieldTable = "FIELDLST.txt", ExpertRulesTable = "ExpertRules.txt", MIC_PanelsTable = "MIC_Panels.txt";
        }

        /// <summary>
        /// Reads COUNTRY.txt into a table keyed by ISO3_97. Header names locate each column, so the
        /// columns may come in any order and extra ones are ignored. A missing required name throws
        /// KeyNotFoundException, and the two code-page columns must parse as integers. countryTable
        /// is always replaced by a new table; the result is false when the file is missing or has
        /// no data rows.
        /// </summary>
        public static bool LoadCountryTable(string codePath, ref DataTable countryTable)
        {
            string fileName = codePath + CodeFiles.CountryTable;
            countryTable = CountryColumns.NewTable();
            if (File.Exists(fileName))
            {
                using (var sr = new StreamReader(fileName))
                {
                    // The file must start with a header line.
                    var header = sr.ReadLine().Split(TextConstants.TabChar);
                    var columnDictionary = new Dictionary<string, int>();
                    for (int i = 0, loopTo = header.Count() - 1; i <= loopTo; i++)
                    {
                        // Maps each header name to its index: "ISO3_97\tCOUNTRY" gives ISO3_97→0
                        // and COUNTRY→1. A repeated header name makes Add throw.
                        columnDictionary.Add(header[i], i);
                    }

                    while (!sr.EndOfStream)
                    {
                        var columns = sr.ReadLine().Split(TextConstants.TabChar);
                        var r = countryTable.NewRow();
                        r[CountryColumns.ISO3_97] = columns[columnDictionary[CountryColumns.ISO3_97.ColumnName]];
                        r[CountryColumns.ISO2_97] = columns[columnDictionary[CountryColumns.ISO2_97.ColumnName]];
                        r[CountryColumns.WHO_REGION] = columns[columnDictionary[CountryColumns.WHO_REGION.ColumnName]];
                        r[CountryColumns.COUNTRY] = columns[columnDictionary[CountryColumns.COUNTRY.ColumnName]];
                        r[CountryColumns.DEFAULT_ANSI_CODE_PAGE] = int.Parse(columns[columnDictionary[CountryColumns.DEFAULT_ANSI_CODE_PAGE.ColumnName]]);
                        r[CountryColumns.DEFAULT_OEM_CODE_PAGE] = int.Parse(columns[columnDictionary[CountryColumns.DEFAULT_OEM_CODE_PAGE.ColumnName]]);
                        // ISO3_97 is the primary key, so a repeated country code makes Rows.Add
                        // throw.
                        countryTable.Rows.Add(r);
                    }
                    countryTable.AcceptChanges();
                    return countryTable.Rows.Count > 0;
                }
            }

            return false;
        }

        /// <summary>
        /// Returns the ANSI code page for an ISO3 code, found through the table's primary key, or 0
        /// when the code is blank or not in the table.
        /// </summary>
        public static int LookupDefaultANSICodePage(DataTable countryTable, string countryCode)
        {
            if (!string.IsNullOrWhiteSpace(countryCode))
            {
                var rowInQuestion = countryTable.Rows.Find(countryCode);
                if (rowInQuestion != null)
                {
                    // The column is typed int, so the unboxing cast matches the stored value.
                    return (int)rowInQuestion[CountryColumns.DEFAULT_ANSI_CODE_PAGE.ColumnName];
                }
            }
            return 0;
        }

        /// <summary>
        /// Same lookup as LookupDefaultANSICodePage, for the OEM code page.
        /// </summary>
        public static int LookupDefaultOEMCodePage(DataTable countryTable, string countryCode)
        {
            if (!string.IsNullOrWhiteSpace(countryCode))
            {
                var rowInQuestion = countryTable.Rows.Find(countryCode);
                if (rowInQuestion != null)
                {
                    return (int)rowInQuestion[CountryColumns.DEFAULT_OEM_CODE_PAGE.ColumnName];
                }
            }
            return 0;
        }

        /// <summary>
        /// Reads the data-field file named by the caller into a DataFieldColumns table, locating
        /// columns by header name as LoadCountryTable does. Returns false when the file is missing
        /// or has no data rows.
        /// </summary>
        public static bool LoadDataFields(string codePath, string fileName, ref DataTable dataFieldsTable)
        {
            string filePath = codePath + fileName;
            dataFieldsTable = DataFieldColumns.NewTable();
            if (File.Exists(filePath))
            {
                using (var sr = new StreamReader(filePath))
                {
                    var header = sr.ReadLine().Split(TextConstants.TabChar);
                    var columnDictionary = new Dictionary<string, int>();
                    for (int i = 0, loopTo = header.Count() - 1; i <= loopTo; i++)
                    {
                        columnDictionary.Add(header[i], i);
                    }

                    while (!sr.EndOfStream)
                    {
                        var columns = sr.ReadLine().Split(TextConstants.TabChar);
                        var r = dataFieldsTable.NewRow();
                        // Cells are set by column name, not by DataColumn object: the static
                        // DataFieldColumns columns belong to the template table, and a DataRow
                        // rejects a column object from another table.
                        r[DataFieldColumns.Module_.ColumnName] = columns[columnDictionary[DataFieldColumns.Module_.ColumnName]];
                        r[DataFieldColumns.FieldDescription.ColumnName] = columns[columnDictionary[DataFieldColumns.FieldDescription.ColumnName]];
                        r[DataFieldColumns.FieldName.ColumnName] = columns[columnDictionary[DataFieldColumns.FieldName.ColumnName]];
                        r[DataFieldColumns.FieldLength.ColumnName] = columns[columnDictionary[DataFieldColumns.FieldLength.ColumnName]];
                        r[DataFieldColumns.FieldType.ColumnName] = columns[columnDictionary[DataFieldColumns.FieldType.ColumnName]];
                        r[DataFieldColumns.Section.ColumnName] = columns[columnDictionary[DataFieldColumns.Section.ColumnName]];
                        r[DataFieldColumns.CodeFile.ColumnName] = columns[columnDictionary[DataFieldColumns.CodeFile.ColumnName]];
                        r[DataFieldColumns.CodeField.ColumnName] = columns[columnDictionary[DataFieldColumns.CodeField.ColumnName]];
                        r[DataFieldColumns.DescriptionField.ColumnName] = columns[columnDictionary[DataFieldColumns.DescriptionField.ColumnName]];
                        // The six flag columns are true only for the exact text "1"; anything
                        // else, including a blank, gives false.
                        r[DataFieldColumns.IsolateListing.ColumnName] = columns[columnDictionary[DataFieldColumns.IsolateListing.ColumnName]] == "1";
                        r[DataFieldColumns.Human.ColumnName] = columns[columnDictionary[DataFieldColumns.Human.ColumnName]] == "1";
                        r[DataFieldColumns.Animal.ColumnName] = columns[columnDictionary[DataFieldColumns.Animal.ColumnName]] == "1";
                        r[DataFieldColumns.Food.ColumnName] = columns[columnDictionary[DataFieldColumns.Food.ColumnName]] == "1";
                        r[DataFieldColumns.Feed.ColumnName] = columns[columnDictionary[DataFieldColumns.Feed.ColumnName]] == "1";
                        r[DataFieldColumns.Plant.ColumnName] = columns[columnDictionary[DataFieldColumns.Plant.ColumnName]] == "1";
                        r[DataFieldColumns.Environment.ColumnName] = columns[columnDictionary[DataFieldColumns.Environment.ColumnName]] == "1";
                        dataFieldsTable.Rows.Add(r);
                    }
                    dataFieldsTable.AcceptChanges();
                    return dataFieldsTable.Rows.Count > 0;
                }
            }

            return false;
        }

        /// <summary>
        /// Builds the antibiotics table with one column per public instance property of
        /// AMR_Engine.Antibiotic, plus one text column per file header from the fourth column on.
        /// It adds one row per antibiotic in AMR_Engine.Antibiotic.AllAntibiotics, and the file
        /// fills the extra columns, matched by CALNEVIO_ABX_CODE and POTENCY. Returns true whenever
        /// the file exists, even if no rows are added. When the file is missing, the table keeps
        /// only the property columns and no rows, and the result is false.
        /// </summary>
        public static bool LoadAntibiotics(string codePath, ref DataTable antibioticsTable)
        {
            string fileName = codePath + CodeFiles.LegacyGeneralBreakpointsTable;
            antibioticsTable = new DataTable();
            var properties = typeof(AMR_Engine.Antibiotic).GetProperties(BindingFlags.Public | BindingFlags.Instance);
            foreach (var propInfo in properties)
            {
                antibioticsTable.Columns.Add(propInfo.Name, propInfo.PropertyType);
            }

            if (File.Exists(fileName))
            {
                var hardCodeColumns = new Dictionary<string, Dictionary<string, List<string>>>();
                var columnDictionary = new Dictionary<string, int>();
                using (var sr = new StreamReader(fileName))
                {
                    var header = sr.ReadLine().Split(TextConstants.TabChar);
                    for (int i = 0, loopTo = header.Count() - 1; i <= loopTo; i++)
                    {
                        columnDictionary.Add(header[i], i);
                        // Header columns before index 3 are not added to the table. From index 3
                        // on, each name becomes a text column; a name that repeats a property name
                        // makes Columns.Add throw DuplicateNameException.
                        if (i >= 3)
                        {
                            antibioticsTable.Columns.Add(header[i], typeof(string));
                        }
                    }
                    while (!sr.EndOfStream)
                    {
                        var columns = sr.ReadLine().Split(TextConstants.TabChar);
                        // The header must contain CALNEVIO_ABX_CODE and POTENCY, which together
                        // key the saved cells.
                        string sCalnevioCode = DatabaseHelper.NullSafeString(columns[columnDictionary["CALNEVIO_ABX_CODE"]]);
                        string sPotency = DatabaseHelper.NullSafeString(columns[columnDictionary["POTENCY"]]);
                        // Builds a two-level map, code → potency → cells from index 3 on. The
                        // first row for each code and potency pair is kept; later duplicates are
                        // skipped.
                        if (hardCodeColumns.ContainsKey(sCalnevioCode))
                        {
                            if (!hardCodeColumns[sCalnevioCode].ContainsKey(sPotency))
                            {
                                var columns2 = columns.Skip(3).ToList();
                                hardCodeColumns[sCalnevioCode].Add(sPotency, columns2);
                            }
                        }
                        else
                        {
                            var columns2 = columns.Skip(3).ToList();
                            var newDict = new Dictionary<string, List<string>>() {
                                {
                                    sPotency,
                                    columns2
                                }
                            };
                            hardCodeColumns.Add(sCalnevioCode, newDict);
                        }
                    }
                }
                antibioticsTable.AcceptChanges();
                foreach (var antibiotic in AMR_Engine.Antibiotic.AllAntibiotics)
                {
                    var r = antibioticsTable.NewRow();
                    foreach (var propInfo in properties)
                    {
                        // Each property value goes into the column of the same name and type
                        // created above.
                        r[propInfo.Name] = propInfo.GetValue(antibiotic);
                    }

                    string sCalnevioCode = DatabaseHelper.NullSafeString(antibiotic.CALNEVIO_ABX_CODE);
                    string sPotency = DatabaseHelper.NullSafeString(antibiotic.POTENCY);

                    // An antibiotic with no matching file row keeps DBNull in every file column.
                    if (hardCodeColumns.ContainsKey(sCalnevioCode) && hardCodeColumns[sCalnevioCode].ContainsKey(sPotency))
                    {
                        foreach (var pair in columnDictionary)
                        {
                            if (pair.Value >= 3)
                            {
                                // File column k is saved at list index k - 3, so header column 5
                                // reads element 2 of the saved list.
                                r[pair.Key] = hardCodeColumns[sCalnevioCode][sPotency][pair.Value - 3];
                            }
                        }
                    }
                    antibioticsTable.Rows.Add(r);
                }
                antibioticsTable.AcceptChanges();
                return true;
            }

            return false;
        }

        /// <summary>
        /// Returns one row per distinct MODULE value of the data-field table, using
        /// DataView.ToTable with distinct set; true when there is at least one.
        /// </summary>
        public static bool LoadDistinctModules(DataTable dataFieldsTable, ref DataTable distinctModulesTable)
        {
            var dv = new DataView(dataFieldsTable);
            distinctModulesTable = dv.ToTable(true, new string[] { DataFieldColumns.Module_.ColumnName });
            return distinctModulesTable.Rows.Count > 0;
        }

        /// <summary>
        /// Replaces each static column of the class that already belongs to a table by a new one of
        /// the same name and type, so NewTable can be called again.
        /// </summary>
        private static void RenewColumns(Type columnsClass)
        {
            // Only public static properties of type DataColumn are replaced, so the NewTable
            // methods see the new objects through the same properties.
            foreach (var property in columnsClass.GetProperties(BindingFlags.Public | BindingFlags.Static).Where(p => p.PropertyType == typeof(DataColumn)))
            {
                var column = (DataColumn)property.GetValue(null);
                // A column not yet in a table is kept, so the first NewTable call uses the
                // original objects. Only name, type and AutoIncrement carry over to a replacement.
                if (column.Table != null)
                {
                    property.SetValue(null, new DataColumn(column.ColumnName, column.DataType) { AutoIncrement = column.AutoIncrement });
                }
            }
        }

        /// <summary>
        /// Static columns of the organism table. GetOrganismFromDataRow and the lookup setup read
        /// rows by these names; LoadOrganismLists writes cells through these objects.
        /// </summary>
        public class OrganismColumns
        {
            /// <summary>
            /// Table column filenames, with optional DataType definitions
            /// </summary>
            public static DataColumn OrgCode { get; private set; } = new DataColumn("ORG", typeof(string));
            public static DataColumn ReplacedBy { get; private set; } = new DataColumn("REPLACED_BY", typeof(string));
            public static DataColumn Gram { get; private set; } = new DataColumn("GRAM", typeof(string));
            public static DataColumn Organism { get; private set; } = new DataColumn("ORGANISM", typeof(string));
            public static DataColumn OrganismClean { get; private set; } = new DataColumn("ORG_CLEAN", typeof(string));
            public static DataColumn Status { get; private set; } = new DataColumn("STATUS", typeof(string));
            public static DataColumn Common { get; private set; } = new DataColumn("COMMON", typeof(string));
            public static DataColumn CommonCommensal { get; private set; } = new DataColumn("COMMON_COMMENSAL", typeof(string));
            public static DataColumn OrganismGroup { get; private set; } = new DataColumn("ORG_GROUP", typeof(string));
            public static DataColumn SubGroup { get; private set; } = new DataColumn("SUB_GROUP", typeof(string));
            public static DataColumn GenusCode { get; private set; } = new DataColumn("GENUS_CODE", typeof(string));
            /// <summary>
            /// Typed long, so LoadOrganismLists stores only parsed numbers here.
            /// </summary>
            public static DataColumn SnomedCode { get; private set; } = new DataColumn("SCT_CODE", typeof(long));
            public static DataColumn SnomedDisplayText { get; private set; } = new DataColumn("SCT_TEXT", typeof(string));

            /// <summary>
            /// Adds the shared static DataColumn objects themselves. A DataColumn can belong to
            /// only one DataTable, so a later call first renews them (RenewColumns).
            /// </summary>
            public static DataTable NewTable()
            {
                // A column belongs to one table: a later table (the code files read again) gets new ones.
                RenewColumns(typeof(OrganismColumns));
                // The order in AddRange below is the table's column order.
                DataTable newTable = new DataTable();
                // The static objects themselves join this table, so rows of it can be indexed by
                // them until a later NewTable replaces them.
                newTable.Columns.AddRange(new DataColumn[] { OrgCode, ReplacedBy, Gram, Organism, OrganismClean, Status, Common, CommonCommensal, OrganismGroup, SubGroup, GenusCode, SnomedCode, SnomedDisplayText });
                return newTable;
            }
        }

        /// <summary>
        /// Static columns of the country table; ISO3_97 is its primary key, which the code-page
        /// lookups use.
        /// </summary>
        public class CountryColumns
        {
            /// <summary>
            /// Table column filenames, with optional DataType definitions
            /// </summary>
            public static DataColumn ISO3_97 { get; private set; } = new DataColumn("ISO3_97", typeof(string));
            public static DataColumn ISO2_97 { get; private set; } = new DataColumn("ISO2_97", typeof(string));
            public static DataColumn WHO_REGION { get; private set; } = new DataColumn("WHO_REGION", typeof(string));
            public static DataColumn COUNTRY { get; private set; } = new DataColumn("COUNTRY", typeof(string));
            /// <summary>
            /// Both code-page columns are typed int, so the lookups can cast the cell straight to
            /// int.
            /// </summary>
            public static DataColumn DEFAULT_ANSI_CODE_PAGE { get; private set; } = new DataColumn("DEFAULT_ANSI_CODE_PAGE", typeof(int));
            public static DataColumn DEFAULT_OEM_CODE_PAGE { get; private set; } = new DataColumn("DEFAULT_OEM_CODE_PAGE", typeof(int));

            public static DataTable NewTable()
            {
                // A column belongs to one table: a later table (the code files read again) gets new ones.
                RenewColumns(typeof(CountryColumns));
                DataTable newTable = new DataTable();
                newTable.Columns.AddRange(new DataColumn[] { ISO3_97, ISO2_97, WHO_REGION, COUNTRY, DEFAULT_ANSI_CODE_PAGE, DEFAULT_OEM_CODE_PAGE });
                // The key lets Rows.Find look a country up by its three-letter code and rejects
                // duplicate codes.
                newTable.PrimaryKey = new DataColumn[] { ISO3_97 };
                return newTable;
            }
        }

        /// <summary>
        /// Static columns of the data-field table. Unlike the other column classes, it builds a
        /// template once and hands out clones instead of renewing columns.
        /// </summary>
        public class DataFieldColumns
        {
            /// <summary>
            /// Table column filenames, with optional DataType definitions
            /// </summary>
            public static DataColumn Module_ { get; private set; } = new DataColumn("MODULE", typeof(string));
            public static DataColumn FieldDescription { get; private set; } = new DataColumn("FIELD_DESC", typeof(string));
            public static DataColumn FieldName { get; private set; } = new DataColumn("FIELD_NAME", typeof(string));
            public static DataColumn FieldLength { get; private set; } = new DataColumn("FLD_LENGTH", typeof(string));
            public static DataColumn FieldType { get; private set; } = new DataColumn("FIELD_TYPE", typeof(string));
            public static DataColumn Section { get; private set; } = new DataColumn("SECTION", typeof(string));
            public static DataColumn CodeFile { get; private set; } = new DataColumn("CODE_FILE", typeof(string));
            public static DataColumn CodeField { get; private set; } = new DataColumn("CODE_FIELD", typeof(string));
            public static DataColumn DescriptionField { get; private set; } = new DataColumn("DESC_FIELD", typeof(string));
            public static DataColumn IsolateListing { get; private set; } = new DataColumn("ISOLATE_LISTING", typeof(bool));
            public static DataColumn Human { get; private set; } = new DataColumn("HUMAN", typeof(bool));
            public static DataColumn Animal { get; private set; } = new DataColumn("ANIMAL", typeof(bool));
            public static DataColumn Food { get; private set; } = new DataColumn("FOOD", typeof(bool));
            public static DataColumn Feed { get; private set; } = new DataColumn("FEED", typeof(bool));
            public static DataColumn Plant { get; private set; } = new DataColumn("PLANT", typeof(bool));
            public static DataColumn Environment { get; private set; } = new DataColumn("ENVIRONMENT", typeof(bool));

            /// <summary>
            /// Holds the static columns from the first NewTable call onward; returned tables get
            /// their own copies.
            /// </summary>
            private static DataTable s_tableTemplate;

            public static DataTable NewTable()
            {
                if (s_tableTemplate == null)
                {
                    s_tableTemplate = new DataTable();
                    s_tableTemplate.Columns.AddRange(new DataColumn[] { Module_, FieldDescription, FieldName, FieldLength, FieldType, Section, CodeFile, CodeField, DescriptionField, IsolateListing, Human, Animal, Food, Feed, Plant, Environment });
                }
                // Clone copies the schema without rows, so every call returns an empty table with
                // new column objects of the same names and types.
                return s_tableTemplate.Clone();
            }
        }

        /// <summary>
        /// Static columns of a breakpoints table. RowIndex numbers rows automatically, and
        /// RenewColumns keeps AutoIncrement on its replacement.
        /// </summary>
        public class BreakpointColumns
        {
            /// <summary>
            /// Table column filenames, with optional DataType definitions
            /// </summary>
            public static DataColumn PrimaryKey { get; private set; } = new DataColumn("RowIndex", typeof(int)) { AutoIncrement = true };
            public static DataColumn Guidelines { get; private set; } = new DataColumn("GUIDELINES", typeof(string));
            public static DataColumn TestMethod { get; private set; } = new DataColumn("TESTMETHOD", typeof(string));
            public static DataColumn Potency { get; private set; } = new DataColumn("POTENCY", typeof(string));
            public static DataColumn OrganismCode { get; private set; } = new DataColumn("ORG_CODE", typeof(string));
            public static DataColumn BreakpointType { get; private set; } = new DataColumn("BREAKPOINT_TYPE", typeof(string));
            public static DataColumn Host { get; private set; } = new DataColumn("HOST", typeof(string));
            public static DataColumn SiteOfInfection { get; private set; } = new DataColumn("SITE_INF", typeof(string));
            public static DataColumn ReferenceTable { get; private set; } = new DataColumn("REF_TABLE", typeof(string));
            public static DataColumn ReferenceSequenceNumber { get; private set; } = new DataColumn("REF_SEQ", typeof(int));
            public static DataColumn CALNEVIO_Code { get; private set; } = new DataColumn("WHON5_CODE", typeof(string));
            public static DataColumn CALNEVIO_Test { get; private set; } = new DataColumn("WHON5_TEST", typeof(string));
            /// <summary>
            /// Disk values are ints, MIC values decimals, and the two ranges text.
            /// </summary>
            public static DataColumn Disk_Resistant { get; private set; } = new DataColumn("DISK_R", typeof(int));
            public static DataColumn Disk_Susceptible { get; private set; } = new DataColumn("DISK_S", typeof(int));
            public static DataColumn MIC_Susceptible { get; private set; } = new DataColumn("MIC_S", typeof(decimal));
            public static DataColumn MIC_Resistant { get; private set; } = new DataColumn("MIC_R", typeof(decimal));
            public static DataColumn IntermediateRange { get; private set; } = new DataColumn("I_RANGE", typeof(string));
            public static DataColumn SDD_Range { get; private set; } = new DataColumn("SDD_RANGE", typeof(string));

            public static DataTable NewTable()
            {
                // A column belongs to one table: a later table (the code files read again) gets new ones.
                RenewColumns(typeof(BreakpointColumns));
                DataTable newTable = new DataTable();
                newTable.Columns.AddRange(new DataColumn[] { PrimaryKey, Guidelines, TestMethod, Potency, OrganismCode, BreakpointType, Host, SiteOfInfection, ReferenceTable, ReferenceSequenceNumber, CALNEVIO_Code, CALNEVIO_Test, Disk_Resistant, Disk_Susceptible, MIC_Susceptible, MIC_Resistant, IntermediateRange, SDD_Range });
                return newTable;
            }
        }

        /// <summary>
        /// Static columns of the expert-rules table; LoadExpertRules fills the bool columns from
        /// "X" flags.
        /// </summary>
        public class ExpertRuleColumns
        {
            /// <summary>
            /// Table column filenames, with optional DataType definitions
            /// </summary>
            public static DataColumn RuleSet { get; private set; } = new DataColumn("RuleSet", typeof(string));
            public static DataColumn RuleType { get; private set; } = new DataColumn("EXPERTTYPE", typeof(string));
            public static DataColumn Category { get; private set; } = new DataColumn("CATEGORY", typeof(string));
            public static DataColumn Active { get; private set; } = new DataColumn("ACTIVE", typeof(bool));
            public static DataColumn Priority { get; private set; } = new DataColumn("PRIORITY", typeof(string));
            public static DataColumn OrganismGroup { get; private set; } = new DataColumn("ORG_GROUP", typeof(string));
            public static DataColumn Organisms { get; private set; } = new DataColumn("ORGANISMS", typeof(string));
            public static DataColumn OrganismCodes { get; private set; } = new DataColumn("ORG_CODES", typeof(string));
            public static DataColumn Description { get; private set; } = new DataColumn("DESCRIPTION", typeof(string));
            public static DataColumn AntibioticResults { get; private set; } = new DataColumn("ABX_RESULT", typeof(string));
            public static DataColumn OtherResults { get; private set; } = new DataColumn("OTH_RESULT", typeof(string));
            public static DataColumn Interpretation { get; private set; } = new DataColumn("INTERP", typeof(string));
            public static DataColumn MicrobiologyMessage { get; private set; } = new DataColumn("MICROBIOL", typeof(string));
            public static DataColumn ClinicalMessage { get; private set; } = new DataColumn("CLINICAL", typeof(string));
            public static DataColumn QualityControl { get; private set; } = new DataColumn("QUALITY", typeof(bool));
            public static DataColumn QualityType { get; private set; } = new DataColumn("QUAL_TYPE", typeof(string));
            public static DataColumn ImportantSpecies { get; private set; } = new DataColumn("IMP_SPECIE", typeof(bool));
            public static DataColumn ImportantResistance { get; private set; } = new DataColumn("IMP_RESIST", typeof(bool));
            public static DataColumn SaveIsolate { get; private set; } = new DataColumn("SAVE_ISOL", typeof(bool));
            public static DataColumn SendToReferenceLab { get; private set; } = new DataColumn("SEND_REF", typeof(bool));
            public static DataColumn InfectionControl { get; private set; } = new DataColumn("INF_CONT", typeof(bool));
            public static DataColumn RxComment { get; private set; } = new DataColumn("RX_COMMENT", typeof(bool));

            public static DataTable NewTable()
            {
                // A column belongs to one table: a later table (the code files read again) gets new ones.
                RenewColumns(typeof(ExpertRuleColumns));
                DataTable newTable = new DataTable();
                newTable.Columns.AddRange(new DataColumn[] { RuleSet, RuleType, Category, Active, Priority, OrganismGroup, Organisms, OrganismCodes, Description, AntibioticResults, OtherResults, Interpretation, MicrobiologyMessage, ClinicalMessage, QualityControl, QualityType, ImportantSpecies, ImportantResistance, SaveIsolate, SendToReferenceLab, InfectionControl, RxComment });
                return newTable;
            }
        }

        /// <summary>
        /// Reads ExpertRules.txt into an ExpertRuleColumns table, locating columns by header name;
        /// every named column must appear in the header. Returns false when the file is missing or
        /// has no data rows.
        /// </summary>
        public static bool LoadExpertRules(string codePath, ref DataTable expertRulesTable)
        {
            string fileName = codePath + CodeFiles.ExpertRulesTable;
            expertRulesTable = ExpertRuleColumns.NewTable();

            if (File.Exists(fileName))
            {
                using (var sr = new StreamReader(fileName))
                {
                    var header = sr.ReadLine().Split(TextConstants.TabChar);
                    var columnDictionary = new Dictionary<string, int>();
                    for (int i = 0, loopTo = header.Count() - 1; i <= loopTo; i++)
                    {
                        columnDictionary.Add(header[i], i);
                    }

                    while (!sr.EndOfStream)
                    {
                        var columns = sr.ReadLine().Split(TextConstants.TabChar);
                        var r = expertRulesTable.NewRow();
                        // Unlike LoadDataFields, cells are indexed by DataColumn objects, which
                        // belong to the table NewTable just built.
                        r[ExpertRuleColumns.RuleSet] = columns[columnDictionary[ExpertRuleColumns.RuleSet.ColumnName]];
                        r[ExpertRuleColumns.RuleType] = columns[columnDictionary[ExpertRuleColumns.RuleType.ColumnName]];
                        r[ExpertRuleColumns.Category] = columns[columnDictionary[ExpertRuleColumns.Category.ColumnName]];
                        // A flag is true only for the exact text "X"; a blank, "x" or any other
                        // text gives false. The other bool columns below follow the same rule.
                        r[ExpertRuleColumns.Active] = (columns[columnDictionary[ExpertRuleColumns.Active.ColumnName]] ?? "") == "X";
                        r[ExpertRuleColumns.Priority] = columns[columnDictionary[ExpertRuleColumns.Priority.ColumnName]];
                        r[ExpertRuleColumns.OrganismGroup] = columns[columnDictionary[ExpertRuleColumns.OrganismGroup.ColumnName]];
                        r[ExpertRuleColumns.Organisms] = columns[columnDictionary[ExpertRuleColumns.Organisms.ColumnName]];
                        r[ExpertRuleColumns.OrganismCodes] = columns[columnDictionary[ExpertRuleColumns.OrganismCodes.ColumnName]];
                        r[ExpertRuleColumns.Description] = columns[columnDictionary[ExpertRuleColumns.Description.ColumnName]];
                        r[ExpertRuleColumns.AntibioticResults] = columns[columnDictionary[ExpertRuleColumns.AntibioticResults.ColumnName]];
                        r[ExpertRuleColumns.OtherResults] = columns[columnDictionary[ExpertRuleColumns.OtherResults.ColumnName]];
                        r[ExpertRuleColumns.Interpretation] = columns[columnDictionary[ExpertRuleColumns.Interpretation.ColumnName]];
                        r[ExpertRuleColumns.MicrobiologyMessage] = columns[columnDictionary[ExpertRuleColumns.MicrobiologyMessage.ColumnName]];
                        r[ExpertRuleColumns.ClinicalMessage] = columns[columnDictionary[ExpertRuleColumns.ClinicalMessage.ColumnName]];
                        r[ExpertRuleColumns.QualityControl] = (columns[columnDictionary[ExpertRuleColumns.QualityControl.ColumnName]] ?? "") == "X";
                        r[ExpertRuleColumns.QualityType] = columns[columnDictionary[ExpertRuleColumns.QualityType.ColumnName]];
                        r[ExpertRuleColumns.ImportantSpecies] = (columns[columnDictionary[ExpertRuleColumns.ImportantSpecies.ColumnName]] ?? "") == "X";
                        r[ExpertRuleColumns.ImportantResistance] = (columns[columnDictionary[ExpertRuleColumns.ImportantResistance.ColumnName]] ?? "") == "X";
                        r[ExpertRuleColumns.SaveIsolate] = (columns[columnDictionary[ExpertRuleColumns.SaveIsolate.ColumnName]] ?? "") == "X";
                        r[ExpertRuleColumns.SendToReferenceLab] = (columns[columnDictionary[ExpertRuleColumns.SendToReferenceLab.ColumnName]] ?? "") == "X";
                        r[ExpertRuleColumns.InfectionControl] = (columns[columnDictionary[ExpertRuleColumns.InfectionControl.ColumnName]] ?? "") == "X";
                        r[ExpertRuleColumns.RxComment] = (columns[columnDictionary[ExpertRuleColumns.RxComment.ColumnName]] ?? "") == "X";
                        expertRulesTable.Rows.Add(r);
                    }
                    expertRulesTable.AcceptChanges();
                    return expertRulesTable.Rows.Count > 0;
                }
            }

            return false;
        }

        /// <summary>
        /// Reads MIC_Panels.txt into a table keyed by panel and antibiotic code, with Minimum and
        /// Maximum converted by ToInvariantDecimal. Returns false when the file is missing or has
        /// no data rows.
        /// </summary>
        public static bool LoadMIC_Panels(string codePath, ref DataTable micPanelsTable)
        {
            string fileName = codePath + CodeFiles.MIC_PanelsTable;
            micPanelsTable = MIC_PanelsColumns.NewTable();

            if (File.Exists(fileName))
            {
                using (var sr = new StreamReader(fileName))
                {
                    var header = sr.ReadLine().Split(TextConstants.TabChar);
                    var columnDictionary = new Dictionary<string, int>();
                    for (int i = 0, loopTo = header.Count() - 1; i <= loopTo; i++)
                    {
                        columnDictionary.Add(header[i], i);
                    }

                    while (!sr.EndOfStream)
                    {
                        var columns = sr.ReadLine().Split(TextConstants.TabChar);
                        var r = micPanelsTable.NewRow();
                        r[MIC_PanelsColumns.Panel] = columns[columnDictionary[MIC_PanelsColumns.Panel.ColumnName]];
                        r[MIC_PanelsColumns.Antibiotic] = columns[columnDictionary[MIC_PanelsColumns.Antibiotic.ColumnName]];
                        r[MIC_PanelsColumns.AntibioticCode] = columns[columnDictionary[MIC_PanelsColumns.AntibioticCode.ColumnName]];
                        r[MIC_PanelsColumns.Minimum] = columns[columnDictionary[MIC_PanelsColumns.Minimum.ColumnName]].ToInvariantDecimal();
                        r[MIC_PanelsColumns.Maximum] = columns[columnDictionary[MIC_PanelsColumns.Maximum.ColumnName]].ToInvariantDecimal();
                        // A repeated pair of panel and antibiotic code violates the primary key
                        // and makes Rows.Add throw.
                        micPanelsTable.Rows.Add(r);
                    }
                    micPanelsTable.AcceptChanges();
                    return micPanelsTable.Rows.Count > 0;
                }
            }

            return false;
        }

        /// <summary>
        /// Looks up the Minimum and Maximum of one drug on one panel through the composite primary
        /// key. On a hit it sets testedDilutions to (Minimum, Maximum) and returns true; on a miss
        /// it returns false and leaves testedDilutions unchanged.
        /// </summary>
        public static bool GetTestedDilutions(DataTable micPanelsTable, string micPanel, string drugCode, ref Tuple<decimal, decimal> testedDilutions)
        {
            // Key values must follow the PrimaryKey order: panel first, then antibiotic code.
            var r = micPanelsTable.Rows.Find(new object[] { micPanel, drugCode });
            if (r != null)
            {
                testedDilutions = new Tuple<decimal, decimal>(DatabaseHelper.NullSafeDecimal(r[MIC_PanelsColumns.Minimum]), DatabaseHelper.NullSafeDecimal(r[MIC_PanelsColumns.Maximum]));
                return true;
            }
            return false;
        }

        /// <summary>
        /// Static columns of the MIC panel table.
        /// </summary>
        public class MIC_PanelsColumns
        {
            public static DataColumn Panel { get; private set; } = new DataColumn("Panel", typeof(string));
            public static DataColumn Antibiotic { get; private set; } = new DataColumn("Antibiotic", typeof(string));
            public static DataColumn AntibioticCode { get; private set; } = new DataColumn("AntibioticCode", typeof(string));
            public static DataColumn Minimum { get; private set; } = new DataColumn("Minimum", typeof(decimal));
            public static DataColumn Maximum { get; private set; } = new DataColumn("Maximum", typeof(decimal));

            public static DataTable NewTable()
            {
                // A column belongs to one table: a later table (the code files read again) gets new ones.
                RenewColumns(typeof(MIC_PanelsColumns));
                DataTable newTable = new DataTable();
                newTable.Columns.AddRange(new DataColumn[] { Panel, Antibiotic, AntibioticCode, Minimum, Maximum });
                // The composite key lets one antibiotic appear on many panels, but only once per
                // panel.
                newTable.PrimaryKey = new DataColumn[] { Panel, AntibioticCode };
                return newTable;
            }
        }

        /// <summary>
        /// Turns an organism type given as text into a group's numeric value and type string. A
        /// string that parses as an integer maps to gram-positive for values below 20 and for 25 or
        /// 94, and to gram-negative for any other integer. Otherwise only the first character
        /// counts, compared with the TypeString of each OrganismGroups entry in turn. A blank
        /// string, or a character that matches nothing, gives -1 and " ".
        /// </summary>
        public static void GetOrganismType(ref int orgTypeValue, ref string orgTypeString)
        {
            // If the type is given as an integer
            int iOrgCodeInt = 0;
            // For example, "7" and "25" give the gram-positive group and "30" the gram-negative
            // one; "-4" parses and is below 20, so it is gram-positive too.
            if (orgTypeString.TryToInvariantInt(ref iOrgCodeInt))
            {
                switch (iOrgCodeInt)
                {
                    // The when guard catches every value below 20, including zero and negatives.
                    case var belowTwenty when belowTwenty < 20:
                    case 25:
                    case 94:
                        {
                            orgTypeValue = OrganismGroups.GramPositiveOrganisms.TypeValue;
                            orgTypeString = OrganismGroups.GramPositiveOrganisms.TypeString;
                            break;
                        }

                    default:
                        {
                            orgTypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
                            orgTypeString = OrganismGroups.GramNegativeOrganisms.TypeString;
                            break;
                        }
                }
                // otherwise take the first character of the string that was given by the code generators
            }
            else if (string.IsNullOrWhiteSpace(orgTypeString))
            {
                // Both outputs are overwritten, so no value passed in survives.
                orgTypeValue = -1;
                orgTypeString = " ";
            }
            else
            {
                // Only the first character counts, so "Px" and "P" are treated alike; the
                // comparison is case-sensitive.
                orgTypeString = orgTypeString.Substring(0, 1);
                switch (orgTypeString ?? "")
                {
                    // Cases are tried top to bottom, and the first group whose TypeString equals
                    // the character wins; a later group sharing that character is never chosen.
                    case var @case when @case == (OrganismGroups.GramPositiveOrganisms.TypeString ?? ""):
                        {
                            orgTypeValue = OrganismGroups.GramPositiveOrganisms.TypeValue;
                            orgTypeString = OrganismGroups.GramPositiveOrganisms.TypeString;
                            break;
                        }

                    case var case1 when case1 == (OrganismGroups.GramNegativeOrganisms.TypeString ?? ""):
                        {
                            orgTypeValue = OrganismGroups.GramNegativeOrganisms.TypeValue;
                            orgTypeString = OrganismGroups.GramNegativeOrganisms.TypeString;
                            break;
                        }

                    case var case2 when case2 == (OrganismGroups.Anaerobes.TypeString ?? ""):
                        {
                            orgTypeValue = OrganismGroups.Anaerobes.TypeValue;
                            orgTypeString = OrganismGroups.Anaerobes.TypeString;
                            break;
                        }

                    case var case3 when case3 == (OrganismGroups.Mycobacteria.TypeString ?? ""):
                        {
                            orgTypeValue = OrganismGroups.Mycobacteria.TypeValue;
                            orgTypeString = OrganismGroups.Mycobacteria.TypeString;
                            break;
                        }

                    case var case4 when case4 == (OrganismGroups.Fungi.TypeString ?? ""):
                        {
                            orgTypeValue = OrganismGroups.Fungi.TypeValue;
                            orgTypeString = OrganismGroups.Fungi.TypeString;
                            break;
                        }

                    case var case5 when case5 == (OrganismGroups.Parasites.TypeString ?? ""):
                        {
                            orgTypeValue = OrganismGroups.Parasites.TypeValue;
                            orgTypeString = OrganismGroups.Parasites.TypeString;
                            break;
                        }

                    case var case6 when case6 == (OrganismGroups.OtherBacteria.TypeString ?? ""):
                        {
                            orgTypeValue = OrganismGroups.OtherBacteria.TypeValue;
                            orgTypeString = OrganismGroups.OtherBacteria.TypeString;
                            break;
                        }

                    case var case7 when case7 == (OrganismGroups.OtherOrganisms.TypeString ?? ""):
                        {
                            orgTypeValue = OrganismGroups.OtherOrganisms.TypeValue;
                            orgTypeString = OrganismGroups.OtherOrganisms.TypeString;
                            break;
                        }

                    // The "p" and "h"/"H" cases are reached only when no group above has that
                    // TypeString, and both give value 8. "H" is the only upper-case letter folded
                    // to lower case.
                    case "p":
                        {
                            orgTypeValue = 8;
                            orgTypeString = "p";
                            break;
                        }

                    case "h":
                    case "H":
                        {
                            orgTypeValue = 8;
                            orgTypeString = "h";
                            break;
                        }

                    default:
                        {
                            // Any other character gives the same result as a blank input.
                            orgTypeValue = -1;
                            orgTypeString = " ";
                            break;
                        }
                }
            }
        }
    }
}
