/*
 * Builds a table of per-organism drug profiles from every table in an SQLite database whose name
 * matches the RIS pattern. GenerateProfileDataTable reads each table's column names. IsolateQuery
 * then assembles one SELECT per table from fixed SQL fragments, choosing the resistance and
 * exclusion filters from the constructor's flags and mentioning optional columns only when that
 * table has them. The per-table queries are joined with UNION ALL and bound to one shared set of
 * parameters. The result is filled into a DataTable whose organism names are then replaced by
 * profile names through MapOrganismToProfileName.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using TorroTec.DataManipulation;

namespace TorroTec
{
    public class ProfileGenerator
    {
        private string InputDatabase { get; set; }
        private string ConfigFolder { get; set; }
        private string SingleCountryCode { get; set; }
        private string SingleLabCode { get; set; }
        private float MinimumTestedPercentage { get; set; }
        private float MaximumIntermediatePercentage { get; set; }
        private float MaximumUnknownPercentage { get; set; }
        private float MaximumResistantPercentage { get; set; }
        /// <summary>
        /// Static so the static MapOrganismToProfileName can read it; each constructor call
        /// overwrites the value seen by every instance.
        /// </summary>
        private static bool UseEColiForGramNegative { get; set; }
        private bool UseSpecialExclusionRules { get; set; }
        private bool IgnoreMaxResistanceFor_sau_OXA_FOX { get; set; }

        public static string ProfileGeneratorReportName { get; private set; } = "Resistance profile generation.rpt";

        public ProfileGenerator(
            string inputDatabase_,
            string configFolder_,
            string singleCountryCode_,
            string singleLabCode_,
            float minimumTestedPercentage_,
            float maximumIntermediatePercentage_,
            float maximumUnknownPercentage_,
            float maximumResistantPercentage_,
            bool useEColiForGramNegative_,
            bool useSpecialExclusionRules_,
            bool ignoreMaxResistanceFor_sau_OXA_FOX_)
        {
            InputDatabase = inputDatabase_;
            ConfigFolder = configFolder_;
            SingleCountryCode = singleCountryCode_;
            SingleLabCode = singleLabCode_;
            MinimumTestedPercentage = minimumTestedPercentage_;
            MaximumIntermediatePercentage = maximumIntermediatePercentage_;
            MaximumUnknownPercentage = maximumUnknownPercentage_;
            MaximumResistantPercentage = maximumResistantPercentage_;
            UseEColiForGramNegative = useEColiForGramNegative_;
            UseSpecialExclusionRules = useSpecialExclusionRules_;
            IgnoreMaxResistanceFor_sau_OXA_FOX = ignoreMaxResistanceFor_sau_OXA_FOX_;
        }

        /// <summary>
        /// Opens the query. An inner subquery named core takes the largest NUM_TESTED per organism,
        /// skipping rows whose organism is an empty string, and the outer select joins each raw row
        /// back to it. Tested shows the two counts as text and % Tested is their ratio, so 80
        /// tested against a maximum of 200 gives "80 / 200" and 40.0. Dots in drug codes become
        /// underscores in the output.
        /// </summary>
        private static string TopPart { get; set; } = @"SELECT @countryCode AS [" + ProfileSchema.Country + @"], @labCode AS [" + ProfileSchema.Lab + @"], core.[Organisms] AS [" + ProfileSchema.Profile + @"], REPLACE(raw.[DRUG_CODE], '.', '_') AS [" + ProfileSchema.DrugCode + @"], ROUND(raw.[PERC_INT], 1) AS [" + ProfileSchema.PercentInt + @"], CAST(raw.[NUM_TESTED] AS TEXT) || ' / ' || TRIM(CAST(core.[Max Num Tested] AS TEXT)) AS [" + ProfileSchema.Tested + @"], ROUND((CAST(raw.[NUM_TESTED] AS REAL) / core.[Max Num Tested]) * 100, 1) AS [" + ProfileSchema.PercentTested + @"], core.[Max Num Tested] AS [" + ProfileSchema.MaxNumTested + @"] FROM (SELECT [ORGANISMS], MAX([NUM_TESTED]) AS [Max Num Tested] FROM [{0}] WHERE [ORGANISMS] != @emptyString";
        /// <summary>
        /// Appended inside the core subquery, so Staphylococcus aureus rows whose drug code starts
        /// with OXA or FOX, and Enterococcus faecalis rows starting with VAN, do not count toward
        /// the organism's maximum tested number.
        /// </summary>
        private static string SpecialExclusionRule { get; set; } = " AND ([ORGANISMS] NOT IN (@staphAur, @entFaecalis) OR ([ORGANISMS] = @staphAur AND SUBSTR([DRUG_CODE], 1, 3) NOT IN ('OXA', 'FOX')) OR ([ORGANISMS] = @entFaecalis AND SUBSTR([DRUG_CODE], 1, 3) != 'VAN'))";
        /// <summary>
        /// Closes the core subquery and adds the outer filters. A row survives only if its tested
        /// share reaches the minimum, its intermediate percentage (null read as 0) is within the
        /// limit, its unknown percentage is within the limit when the table has PERC_UNK, and its
        /// DRUG_CODE1 is not in the always-excluded list.
        /// </summary>
        private string BottomPart(List<string> fields)
        {
            string queryPart = " GROUP BY [ORGANISMS]) core INNER JOIN [{0}] raw ON raw.[ORGANISMS] = core.[Organisms] WHERE ((CAST(raw.[NUM_TESTED] AS REAL) / core.[Max Num Tested]) * 100) >= @minimumTestedPercentage AND ROUND(COALESCE(raw.[PERC_INT], 0), 1) <= @maximumIntermediate";

            if (fields.Contains("PERC_UNK"))
            {
                queryPart += " AND COALESCE(raw.[PERC_UNK], 0) <= @maximumUnknown";
            }

            // Each excluded drug code becomes a parameter name; GenerateProfileDataTable binds the
            // same names with the code itself as the value.
            var parameters = string.Join(", ", PriorityAlgorithm.AlwaysExcludedDrugs.Select(d => $"@{d}"));
            queryPart += $" AND raw.[DRUG_CODE1] NOT IN ({parameters})";

            return queryPart;
        }

        /// <summary>
        /// Drops rows whose combined non-susceptible share exceeds the resistance limit. PERC_RES
        /// and PERC_INT are always summed; PERC_NS, PERC_NSX and PERC_RESX are added only when the
        /// table has them, with nulls read as 0. For example, 30 resistant plus 5 intermediate plus
        /// 10 NS gives 45, which fails a limit of 40.
        /// </summary>
        private string FilterOutAllOverResistantDrugs(List<string> fields)
        {
            string queryPart = " AND (COALESCE(raw.[PERC_RES], 0) + COALESCE(raw.[PERC_INT], 0)";

            if (fields.Contains("PERC_NS"))
            {
                queryPart += " + COALESCE(raw.[PERC_NS], 0)";
            }

            if (fields.Contains("PERC_NSX"))
            {
                queryPart += " + COALESCE(raw.[PERC_NSX], 0)";
            }

            if (fields.Contains("PERC_RESX"))
            {
                queryPart += " + COALESCE(raw.[PERC_RESX], 0)";
            }

            queryPart += ") <= @maximumResistant";

            return queryPart;
        }

        /// <summary>
        /// Same sum as FilterOutAllOverResistantDrugs, but the final OR lets Staphylococcus aureus
        /// rows whose drug code starts with OXA or FOX pass whatever their resistance.
        /// </summary>
        private string FilterOutAllOverResistantDrugsExcept_sau_OXA_FOX(List<string> fields)
        {
            string queryPart = " AND ((COALESCE(raw.[PERC_RES], 0) + COALESCE(raw.[PERC_INT], 0)";

            if (fields.Contains("PERC_NS"))
            {
                queryPart += " + COALESCE(raw.[PERC_NS], 0)";
            }

            if (fields.Contains("PERC_NSX"))
            {
                queryPart += " + COALESCE(raw.[PERC_NSX], 0)";
            }

            if (fields.Contains("PERC_RESX"))
            {
                queryPart += "+ COALESCE(raw.[PERC_RESX], 0)";
            }

            queryPart += ") <= @maximumResistant OR (core.[ORGANISMS] = @staphAur AND SUBSTR([DRUG_CODE], 1, 3) IN ('OXA', 'FOX')))";

            return queryPart;
        }

        /// <summary>
        /// Picks one of four query shapes from the two flags; the result still holds {0} for the
        /// table name. The first special rule goes before BottomPart because it must sit inside the
        /// core subquery, while the second goes last because it filters the outer rows.
        /// </summary>
        private string IsolateQuery(List<string> fields)
        {
            if (IgnoreMaxResistanceFor_sau_OXA_FOX)
            {
                if (UseSpecialExclusionRules)
                {
                    return (TopPart + SpecialExclusionRule + BottomPart(fields) + FilterOutAllOverResistantDrugsExcept_sau_OXA_FOX(fields) + SecondSpecialExclusionRule);
                }
                else
                {
                    return (TopPart + BottomPart(fields) + FilterOutAllOverResistantDrugsExcept_sau_OXA_FOX(fields));
                }
            }
            else
            {
                if (UseSpecialExclusionRules)
                {
                    return (TopPart + SpecialExclusionRule + BottomPart(fields) + FilterOutAllOverResistantDrugs(fields) + SecondSpecialExclusionRule);
                }
                else
                {
                    return (TopPart + BottomPart(fields) + FilterOutAllOverResistantDrugs(fields));
                }
            }
        }
        /// <summary>
        /// Outer-query counterpart of SpecialExclusionRule: removes the same organism and drug rows
        /// from the output itself, not just from the maximum.
        /// </summary>
        private static string SecondSpecialExclusionRule { get; set; } = " AND (core.[ORGANISMS] NOT IN (@staphAur, @entFaecalis) OR (core.[ORGANISMS] = @staphAur AND SUBSTR([DRUG_CODE], 1, 3) NOT IN ('OXA', 'FOX')) OR (core.[ORGANISMS] = @entFaecalis AND SUBSTR([DRUG_CODE], 1, 3) != 'VAN'))";

        /// <summary>
        /// Column names of the returned table; the SQL aliases and ORDER BY clauses are built from
        /// them.
        /// </summary>
        public class ProfileSchema
        {
            public static string Country { get; private set; } = "Country";
            public static string Lab { get; private set; } = "Lab";
            public static string Profile { get; private set; } = "Profile";
            public static string DrugCode { get; private set; } = "Drug code";
            public static string PercentInt { get; private set; } = "% Int";
            public static string Tested { get; private set; } = "Tested";
            public static string PercentTested { get; private set; } = "% Tested";
            public static string MaxNumTested { get; private set; } = "Max Num Tested";
            public static string Priority { get; private set; } = "Priority";
            public static string Include { get; private set; } = "Include";
        }

        /// <summary>
        /// Returns null when no table matches the RIS pattern. Otherwise it returns the surviving
        /// rows from all matching tables, sorted by country, lab and profile, and closes the
        /// connection on return.
        /// </summary>
        public DataTable GenerateProfileDataTable()
        {
            using (var conn = new SQLiteConnection(SQLite_Database.GetSQLiteConnectionString(InputDatabase, false)))
            {
                conn.Open();

                var tables = SQLite_Database.GetTables(conn);

                Dictionary<string, List<string>> risTablesAndFields = new Dictionary<string, List<string>>();

                // Column names are kept per table so each table's query mentions only the optional
                // percentage columns it actually has.
                DatabaseHelper.GetTablesMatchingPattern(tables, "[%]RIS").ForEach(t =>
                {
                    var tableSchema = SQLite_Database.GetTableSchema(conn, t, true);

                    risTablesAndFields.Add(t, tableSchema.Select(f => f.Key).ToList());
                });

                if (risTablesAndFields.Count == 0)
                {
                    return null;
                }

                // string.Format replaces every {0} across TopPart and BottomPart with the same
                // table name.
                List<string> queryList = risTablesAndFields.Select(tableAndFields =>
                    string.Format(
                        IsolateQuery(tableAndFields.Value),
                        tableAndFields.Key)).ToList();

                string query = string.Empty;

                // With one query, ORDER BY can name core.[Organisms]; a UNION ALL compound may
                // only sort by result columns, so the Profile alias is used instead.
                if (queryList.Count == 1)
                {
                    query = $"{queryList.First()} ORDER BY [{ProfileSchema.Country}] ASC, [{ProfileSchema.Lab}] ASC, core.[Organisms] ASC";
                }
                else
                {
                    query = $"{string.Join(" UNION ALL ", queryList)} ORDER BY [{ProfileSchema.Country}] ASC, [{ProfileSchema.Lab}] ASC, [{ProfileSchema.Profile}] ASC";
                }

                using (var cmd = new SQLiteCommand(query, conn))
                {
                    var parameters = cmd.Parameters;

                    // SQL built under either flag mentions @staphAur, and the special rules also
                    // mention @entFaecalis, so both are bound whenever either flag is set.
                    if (IgnoreMaxResistanceFor_sau_OXA_FOX || UseSpecialExclusionRules)
                    {
                        parameters.AddWithValue("@staphAur", "Staphylococcus aureus ss. aureus");
                        parameters.AddWithValue("@entFaecalis", "Enterococcus faecalis");
                    }

                    parameters.AddWithValue("@countryCode", SingleCountryCode);
                    parameters.AddWithValue("@labCode", SingleLabCode);
                    parameters.AddWithValue("@emptyString", string.Empty);
                    parameters.AddWithValue("@minimumTestedPercentage", MinimumTestedPercentage);
                    parameters.AddWithValue("@maximumIntermediate", MaximumIntermediatePercentage);

                    // Bound only when some table has PERC_UNK, matching BottomPart, which
                    // references @maximumUnknown only then.
                    if (risTablesAndFields.Any(tAndFs => tAndFs.Value.Contains("PERC_UNK")))
                    {
                        parameters.AddWithValue("@maximumUnknown", MaximumUnknownPercentage);
                    }

                    foreach (var drug in PriorityAlgorithm.AlwaysExcludedDrugs)
                    {
                        parameters.AddWithValue($"@{drug}", drug);
                    }

                    parameters.AddWithValue("@maximumResistant", MaximumResistantPercentage);

                    using (var adapter = new SQLiteDataAdapter(cmd))
                    {
                        var table = new DataTable();
                        adapter.Fill(table);

                        // Profile names are applied after the query, so sorting used the original
                        // organism names, and rows of different organisms may end up with the same
                        // profile.
                        foreach (var row in table.Select())
                        {
                            row[ProfileSchema.Profile] = MapOrganismToProfileName(DatabaseHelper.NullSafeString(row[ProfileSchema.Profile]));
                        }

                        return table;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the organism unchanged unless it equals the DynamicTranslator.Organism result
        /// for one of the listed names, in which case the fixed profile label is returned; only the
        /// first match applies.
        /// </summary>
        private static string MapOrganismToProfileName(string organism)
        {
            string profile = organism;

            if (organism == DynamicTranslator.Organism("Staphylococcus aureus ss. aureus"))
            {
                profile = "Staphylococcus sp.";
            }
            else if (organism == DynamicTranslator.Organism("Haemophilus influenzae"))
            {
                profile = "Haemophilus sp.";
            }
            else if (organism == DynamicTranslator.Organism("Streptococcus, beta-haem. Group A"))
            {
                profile = "Streptococcus sp.";
            }
            else if (organism == DynamicTranslator.Organism("Streptococcus viridans") || organism == DynamicTranslator.Organism("Streptococcus viridans, alpha-hem."))
            {
                profile = "Streptococcus viridans";
            }
            else if (organism == DynamicTranslator.Organism("Salmonella sp."))
            {
                profile = "Salmonella sp.";
            }
            else if (organism == DynamicTranslator.Organism("Enterococcus faecalis"))
            {
                profile = "Enterococcus sp.";
            }
            else if (organism == DynamicTranslator.Organism("Streptococcus pneumoniae"))
            {
                profile = "Streptococcus pneumoniae";
            }
            else if (organism == DynamicTranslator.Organism("Escherichia coli"))
            {
                // Escherichia coli and Klebsiella pneumoniae compete for the "Gram negative"
                // label. With the flag set, E. coli gets it and Klebsiella keeps its name; with
                // the flag cleared, the reverse holds.
                if (UseEColiForGramNegative)
                {
                    profile = "Gram negative";
                }
            }
            else if (organism == DynamicTranslator.Organism("Klebsiella pneumoniae ss. pneumoniae"))
            {
                if (!UseEColiForGramNegative)
                {
                    profile = "Gram negative";
                }
            }
            else if (organism == DynamicTranslator.Organism("Pseudomonas aeruginosa"))
            {
                profile = "Pseudomonas sp.";
            }
            else if ((organism == DynamicTranslator.Organism("Acinetobacter baumannii")) ||
                (organism == DynamicTranslator.Organism("Acinetobacter calcoaceticus-baumannii complex")) ||
                (organism == DynamicTranslator.Organism("Acinetobacter sp.")))
            {
                profile = "Non-fermenters";
            }

            return profile;
        }
    }
}
