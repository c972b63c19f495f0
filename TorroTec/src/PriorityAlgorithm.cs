using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing; //for priority group color
using System.Linq;

namespace TorroTec
{
    public static class PriorityAlgorithm
    {
        /// <summary>
        /// Built once, on the first read of PrioritySets, and shared after that; several profiles
        /// point at the same list object, so editing one list changes every profile that uses it.
        /// </summary>
        private static Dictionary<string, List<Tuple<decimal, int, Color>>> s_myPrioritySets;
        public static Dictionary<string, List<Tuple<decimal, int, Color>>> PrioritySets
        {
            get
            {
                if (s_myPrioritySets == null)
                {
                    s_myPrioritySets = new Dictionary<string, List<Tuple<decimal, int, Color>>>();
                    // Each tuple is (minimum percent tested, minimum number of distinct
                    // three-letter drug codes, display colour). The list is tried in order, so it
                    // must run from strictest to loosest, and the closing (0, 1) entry accepts any
                    // lab with at least one qualifying drug.
                    var gramPositive = new List<Tuple<decimal, int, Color>>() {
                        new Tuple<decimal, int, Color>( 96.5M, 8, System.Drawing.Color.LightGreen ),
                        new Tuple<decimal, int, Color>( 95.0M, 8, System.Drawing.Color.LightGreen ),
                        new Tuple<decimal, int, Color>( 96.5M, 6, System.Drawing.Color.LightGreen ),
                        new Tuple<decimal, int, Color>( 95.0M, 6, System.Drawing.Color.LightGreen ),
                        new Tuple<decimal, int, Color>( 90.0M, 8, System.Drawing.Color.Yellow ),
                        new Tuple<decimal, int, Color>( 90.0M, 6, System.Drawing.Color.Yellow ),
                        new Tuple<decimal, int, Color>( 85.0M, 6, System.Drawing.Color.Yellow ),
                        new Tuple<decimal, int, Color>( 96.5M, 4, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>( 95.0M, 4, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>( 90.0M, 4, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>( 85.0M, 4, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>(  0.0M, 1, System.Drawing.Color.Red ),
                    };
                    s_myPrioritySets.Add("Staphylococcus sp.", gramPositive);
                    s_myPrioritySets.Add("Pseudomonas sp.", gramPositive);

                    var gramNegative = new List<Tuple<decimal, int, Color>>() {
                        new Tuple<decimal, int, Color>( 96.5M, 6, System.Drawing.Color.LightGreen ),
                        new Tuple<decimal, int, Color>( 95.0M, 6, System.Drawing.Color.LightGreen ),
                        new Tuple<decimal, int, Color>( 96.5M, 4, System.Drawing.Color.Yellow ),
                        new Tuple<decimal, int, Color>( 95.0M, 4, System.Drawing.Color.Yellow ),
                        new Tuple<decimal, int, Color>( 96.5M, 3, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>( 95.0M, 3, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>( 90.0M, 3, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>( 85.0M, 3, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>(  0.0M, 1, System.Drawing.Color.Red ),
                    };
                    s_myPrioritySets.Add("Gram negative", gramNegative);
                    s_myPrioritySets.Add("Non-fermenters", gramNegative);
                    s_myPrioritySets.Add("Salmonella sp.", gramNegative);
                    s_myPrioritySets.Add("Shigella sp.", gramNegative);
                    s_myPrioritySets.Add("Enterococcus sp.", gramNegative);
                    s_myPrioritySets.Add("Streptococcus pneumoniae", gramNegative);

                    var gramNegativeIntermediate = new List<Tuple<decimal, int, Color>>() {
                        new Tuple<decimal, int, Color>( 96.5M, 4, System.Drawing.Color.LightGreen ),
                        new Tuple<decimal, int, Color>( 95.0M, 4, System.Drawing.Color.LightGreen ),
                        new Tuple<decimal, int, Color>( 96.5M, 3, System.Drawing.Color.Yellow ),
                        new Tuple<decimal, int, Color>( 95.0M, 3, System.Drawing.Color.Yellow ),
                        new Tuple<decimal, int, Color>( 96.5M, 2, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>( 95.0M, 2, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>( 90.0M, 2, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>( 85.0M, 2, System.Drawing.Color.LightPink ),
                        new Tuple<decimal, int, Color>(  0.0M, 1, System.Drawing.Color.Red ),
                    };
                    s_myPrioritySets.Add("Campylobacter sp.", gramNegativeIntermediate);
                    s_myPrioritySets.Add("Haemophilus sp.", gramNegativeIntermediate);
                    s_myPrioritySets.Add("Streptococcus viridans", gramNegativeIntermediate);
                    s_myPrioritySets.Add("Streptococcus sp.", gramNegativeIntermediate);
                    s_myPrioritySets.Add("Streptococcus pyogenes", gramNegativeIntermediate);
                }

                return s_myPrioritySets;
            }
        }


        /// <summary>
        /// Matched by prefix against the upper-cased drug code, so any code starting with one of
        /// these entries is never counted or selected.
        /// </summary>
        public static List<string> AlwaysExcludedDrugs { get; private set; } = new List<string>(new string[] { "AMC", "SAM", "CEP", "NIT", "BETA", "ESBL" });

        /// <summary>
        ///  This algorith attempts to find the highest priority set to use based on the comparison of the selected criteria (PrioritySets) to the data that is available for each laboratory. 
        ///  If the lab doesn't meet one set then the next lower priority is attempted
        /// </summary>
        /// <param name="rowGroup"></param>
        /// <param name="profile"></param>
        /// <param name="includedAbx"></param>
        /// <param name="excludedAbx"></param>
        /// <param name="priority"></param>
        /// <param name="drugsForThisLab"></param>
        public static void GenerateGroupedPriorities(List<DataRow> rowGroup, string profile, ref string includedAbx, ref string excludedAbx, ref string priority, Dictionary<string, Drug> drugsForThisLab)
        {
            string tempIncludedAbx = string.Empty;
            string tempExcludedAbx = string.Empty;
            string tempPriority = string.Empty;
            //Group data by time period (output data)
            var matchFound = false;
            if (PriorityAlgorithm.PrioritySets.ContainsKey(profile)) //This always should be the case because we are getting this from the same list
            {
                PriorityAlgorithm.PrioritySets[profile].ForEach(
                    prioritizedFilter =>
                    {
                        // ForEach cannot break, so this flag makes every entry after the first
                        // match a no-op.
                        if (!matchFound) //until we find something
                        {
                            //first make sure the set constraints are met by checking the minimum antibiotic constraint
                            if (rowGroup.Where(r =>
                                {
                                    var drugCode = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]).ToUpper();
                                    return DatabaseHelper.NullSafeDouble(r[ProfileGenerator.ProfileSchema.PercentTested]) >= (double)prioritizedFilter.Item1 && 
                                        //Check to see if drug is on always excluded list
                                        !AlwaysExcludedDrugs.Exists(excluded => drugCode.StartsWith(excluded));
                                })
                                .GroupBy(r => new { ParentDrug = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]).Substring(0, 3) }).Count()
                                    >= prioritizedFilter.Item2)
                            {
                                //Determine Antibiotics That are available for that priority filter
                                var allPossiblyIncludedDrugCodes = rowGroup.Where(r =>
                                {
                                    var drugCode = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]).ToUpper();
                                    return DatabaseHelper.NullSafeDouble(r[ProfileGenerator.ProfileSchema.PercentTested]) >= (double)prioritizedFilter.Item1 &&
                                        //Check to see if drug is on always excluded list
                                        !AlwaysExcludedDrugs.Exists(excluded => drugCode.StartsWith(excluded));
                                }).Select(r => DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode])).Distinct().ToList();
                                //Convert these drug codes to their corresponding drugs
                                var allPossiblyIncludedDrugs = drugsForThisLab.Where(kvp => allPossiblyIncludedDrugCodes.Contains(kvp.Key)).Select(kvp => kvp.Value).ToList();

                                //from these determine the antibitoics to that should be included, For now we are just using the primary drug, because
                                //that will most likely be what we want to choose from a given drug class
                                List<Drug> prioritizedByDrugType = new List<Drug>();
                                // Grouping is by the three-letter drug code, as in the count
                                // above, so GetPreferedDrug chooses one of the tested variants
                                // (for example AMP_ND10 and AMP_NM) of each drug.
                                allPossiblyIncludedDrugs.GroupBy(d => new { ParentDrug = d.DrugCodeComplete.Substring(0, 3) }).ToList().ForEach(g =>
                                {
                                    var drug = Drug.GetPreferedDrug(g.ToList());
                                    prioritizedByDrugType.Add(drug);
                                });

                                // Included codes are sorted by English drug name, not by code.
                                tempIncludedAbx = string.Join(",", prioritizedByDrugType.OrderBy(d => d.DrugNameEnglish).Select(d => d.DrugCodeComplete));

                                // Determine all other possible antibiotics that could have been selected
                                var exl = rowGroup.Where(r =>
                                    {
                                        var thisDrugCode = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]).ToUpper();
                                        return !allPossiblyIncludedDrugs.Exists(d => (d.DrugCodeComplete ?? "") == (thisDrugCode ?? ""));
                                    })
                                    .OrderBy(r => drugsForThisLab[DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]).ToUpper()].DrugNameEnglish)
                                    .Select(r => DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]))
                                    .Distinct().ToList();

                                tempExcludedAbx = string.Join(",", exl);

                                // Stored as "percent,count" in invariant culture, for example
                                // "95.0,6", so that the decimal point does not depend on the
                                // machine's culture.
                                tempPriority = string.Join(",", prioritizedFilter.Item1.ToInvariant(),
                                                                prioritizedFilter.Item2.ToInvariant());
                                matchFound = true;
                            }
                        } //end if an acceptable filter hasn't be found,
                    } //end foreach priority filter
                ); //end foreach priority filter list
            } //end if profile in priority filter list (should always be the case

            if (matchFound)
            {
                includedAbx = tempIncludedAbx;
                excludedAbx = tempExcludedAbx;
                priority = tempPriority;
            }
            else
            {
                // With no set met, every row of the group is listed as excluded. Unlike the
                // matched path there is no Distinct here, so repeated codes stay repeated.
                var exl = rowGroup.OrderBy(r => drugsForThisLab[DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]).ToUpper()].DrugNameEnglish)
                                .Select(r => DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode])).ToList();
                excludedAbx = string.Join(",", exl);
            }
        }

        /// <summary>
        /// Uses the same first-match rule as GenerateGroupedPriorities, but writes "percent,count"
        /// into the Priority column of each qualifying row of dt. Rows that do not qualify keep
        /// their current value.
        /// </summary>
        public static void GenerateDetailPriorities(DataTable dt, string profile)
        {
            var matchFound = false;
            if (PriorityAlgorithm.PrioritySets.ContainsKey(profile)) //This always should be the case because we are getting this from the same list
            {
                PriorityAlgorithm.PrioritySets[profile].ForEach(
                    prioritizedFilter =>
                    {
                        if (!matchFound) //until we find something
                        {
                            //first make sure the set constraints are met by checking the minimum antibiotic constraint
                            if (dt.Select().Where(r =>
                                {
                                    var drugCode = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]).ToUpper();
                                    return DatabaseHelper.NullSafeDouble(r[ProfileGenerator.ProfileSchema.PercentTested]) >= (double)prioritizedFilter.Item1 && 
                                        //Check to see if drug is on always excluded list
                                        !AlwaysExcludedDrugs.Exists(excluded => drugCode.StartsWith(excluded));
                                })
                                .GroupBy(r => new { ParentDrug = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]).Substring(0, 3) }).Count()
                                    >= prioritizedFilter.Item2)
                            {
                                dt.Select().ToList().ForEach(r =>
                                {
                                    var drugCode = DatabaseHelper.NullSafeString(r[ProfileGenerator.ProfileSchema.DrugCode]).ToUpper();
                                    if (DatabaseHelper.NullSafeDouble(r[ProfileGenerator.ProfileSchema.PercentTested]) >= (double)prioritizedFilter.Item1 &&
                                        //Check to see if drug is on always excluded list
                                        !AlwaysExcludedDrugs.Exists(excluded => drugCode.StartsWith(excluded)))
                                    {
                                        r[ProfileGenerator.ProfileSchema.Priority] = string.Join(",", prioritizedFilter.Item1.ToInvariant(), prioritizedFilter.Item2.ToInvariant());
                                    }
                                });
                                matchFound = true;
                            }
                        } //end if an acceptable filter hasn't be found,
                    } //end anon func
                ); //end foreach priority filter list
            } //end if profile in priority list
        }

    }
}
