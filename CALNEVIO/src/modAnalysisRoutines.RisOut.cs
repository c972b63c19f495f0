/*
 * The output of a %RIS row group: when the analysis leaves an organism (or a summary row), the
 * per-drug sums gathered by RisIn and SummaryEpisodePhenotype are turned into percentages of the
 * isolates (or patients) tested and written, one row per antibiotic, into the RIS table of the
 * run (a susceptibility summary writes one row of the group, MakeSuscSummaryTempFile); the sums
 * then start again from zero for the next group.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class RisAnalysisRoutines
        {
            internal static void RisOut(SQLiteConnection connection, string theOrganism, ref string theSummaryValue1, ref string theSummaryValue2, ref string theSummaryValue3)
            {
                int numDrugs = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                // The %RIS table of the study, or of the multi-file study (MRIS: one row group per file)
                bool multiFileRis = Globals.Analysis.Study == AnalysisStudyTypes.MultiFileRisAndDistributions || (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileSusceptibilitySummary && Globals.Analysis.MultiSuscAndRis);
                bool susceptibilitySummary = Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary || Globals.Analysis.Study == AnalysisStudyTypes.MultiFileSusceptibilitySummary;
                bool anyTested = false;
                for (int ab = 1; (Globals.Analysis.Study == AnalysisStudyTypes.RIS || multiFileRis || susceptibilitySummary) && ab <= numDrugs; ab++)
                {
                    if (Globals.s_numTestedByDrug[ab] == 0) continue;
                    ConvertSumsToPercentages(ab, Globals.s_numTestedByDrug[ab]);
                    anyTested = true;
                }
                if ((Globals.Analysis.Study == AnalysisStudyTypes.RIS || multiFileRis) && !string.IsNullOrEmpty(s_multiRisTableName))
                {
                    var parameters = new Dictionary<string, int>();
                    using (SQLiteCommand insert = SQLite_Database.CreateInsertCommand(connection, s_multiRisTableName, m1_OutputFileFields, ref parameters))
                    {
                        for (int ab = 1; ab <= numDrugs; ab++)
                        {
                            int tested = Globals.s_numTestedByDrug[ab];
                            // only the study antibiotics the user chose (all where none were chosen)
                            if (tested == 0 || !IfAntibioticSelectedByUser(ref ab)) continue;
                            // With dynamic breakpoints the engine's breakpoints (the additional ones) interpret an antibiotic in
                            // place of the laboratory's own: its own row is left out where the engine gave it breakpoints
                            // (unless the engine's results are counted under it, ResultsUnderLabDrugs)
                            if (Globals.s_analysisOptions.UseDynamicBreakpoints && !ResultsUnderLabDrugs && ab <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1)
                                && Globals.s_analysisCurrentDrugAdditionalBreakpoints.Skip(1).Any(breakpoint => breakpoint.DrugNumber == ab)) continue;

                            CurrentDrug currentDrug = ab <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1)
                                ? Globals.s_analysisCurrentLabDrugs[ab]
                                : Globals.s_analysisCurrentDrugAdditionalBreakpoints[ab - Information.UBound(Globals.s_analysisCurrentLabDrugs, 1)];
                            Drug drug = Globals.s_labDrugs[currentDrug.DrugNumber];
                            var index = new DrugIndexState { i = ab };

                            ResetAllParameters(insert);
                            var values = new Dictionary<string, object>
                            {
                                ["@" + CommonFields.AnalysisOutput.MacroName] = Globals.Analysis.MacroName,
                                // Organisms analysed together (ALL, a group, grouped organisms) are named as the analysis
                                // names them, not by the organism of the group's last record
                                ["@ORGANISMS"] = string.IsNullOrEmpty(theOrganism) || s_groupOrganisms || s_groupOrganismCodeIteration ? m1_CurrentAnalysisOrg.Name : theOrganism,
                                // the complete code (test method and potency), which the report sections match; the plain code beside it
                                ["@DRUG_CODE"] = drug.DrugCodeComplete,
                                ["@DRUG_CODE1"] = drug.DrugCodeDisplay,
                                ["@DRUG_NAME"] = drug.DrugName,
                                ["@CLASS"] = drug.DrugClass,
                                ["@SUBCLASS"] = drug.DrugSubClass,
                                ["@" + CommonFields.RIS.WHO_AWaRe] = drug.DrugWhoAware,
                                ["@DRUG_NUM"] = currentDrug.DrugNumber,
                                ["@DRUG_NUM1"] = ab,
                                ["@FILENAME"] = s_currentAnalysisFilename?.FileName,
                                ["@CODE1"] = theSummaryValue1,
                                ["@CODE2"] = theSummaryValue2,
                                ["@CODE3"] = theSummaryValue3,
                                ["@BP_TYPE"] = currentDrug.BreakpointType,
                                ["@HOST"] = currentDrug.Host,
                                ["@SITE_INF"] = currentDrug.SiteOfInfection,
                                // a row that the engine's breakpoints interpreted (ResultsUnderLabDrugs) shows none of the laboratory's
                                ["@BREAKPOINT"] = s_labDrugsReadByEngine.Contains(ab) ? null : BreakpointText(currentDrug, drug),
                                // The wild-type limit of an ECOFF row, "WT <= 4" (MIC) or "WT >= 20" (disk), whose third word the screen colours by
                                ["@ECOFF"] = currentDrug.BreakpointType != "ECOFF" ? null : Globals.s_mic[(int)drug.TestMethod] == 0 ? $"WT >= {currentDrug.HighBreakPoint + 1}" : $"WT <= {currentDrug.LowBreakPoint}",
                                ["@" + CommonFields.RIS.NumberTested] = tested,
                                ["@PERC_RES"] = s_resistantRates[ab],
                                ["@PERC_RESX"] = s_resistantUnknownRates[ab],
                                ["@PERC_INT"] = s_intermediateRates[ab],
                                ["@PERC_INTX"] = s_intermediateUnknownRates[ab],
                                ["@PERC_NS"] = s_nonSusceptibleRates[ab],
                                ["@PERC_NSX"] = s_nonSusceptibleUnknownRates[ab],
                                ["@PERC_SDD"] = s_susceptibleDoseDependentRates[ab],
                                ["@PERC_SDDX"] = s_susceptibleDoseDependentUnknownRates[ab],
                                ["@PERC_SUSC"] = s_susceptibleRates[ab],
                                ["@PERC_SUSCX"] = s_susceptibleUnknownRates[ab],
                                ["@PERC_UNK"] = s_unknownRates[ab],
                                ["@PERC_WT"] = s_wildTypeRates[ab],
                                ["@PERC_WTX"] = s_wildTypeUnknownRates[ab],
                                ["@PERC_NWT"] = s_nonWildTypeRates[ab],
                                ["@PERC_NWTX"] = s_nonWildTypeUnknownRates[ab],
                                ["@RES_CI"] = GetResistantConfidenceInterval(ref index),
                                ["@SUSC_CI"] = GetSusceptibleConfidenceInterval(ref index),
                                ["@NUM_QUANT"] = s_numDrugQuantResults[ab],
                            };
                            // In counts mode (NUM_ columns) each rate is the isolates of its category, and NUM_NT the isolates not tested
                            foreach (string rate in values.Keys.Where(key => key.StartsWith("@PERC_")).ToList())
                                values["@NUM_" + rate.Substring(6)] = (int)Math.Round(Convert.ToSingle(values[rate]) * tested / 100f);
                            values["@NUM_NT"] = (int)s_notTested[ab];
                            AddTestMeasurements(values, ab, drug);
                            // The table holds the columns its definition chose (percentages or numbers)
                            foreach (var value in values)
                            {
                                if (parameters.ContainsKey(value.Key)) AddParameterByName(insert, value.Key, parameters, value.Value ?? (object)DBNull.Value);
                            }
                            insert.ExecuteNonQuery();
                        }
                    }
                }

                // The susceptibility summaries write the group's row of rates (a group already written,
                // its sums started again, has nothing tested)
                if (susceptibilitySummary && anyTested)
                {
                    MakeSuscSummaryTempFile(connection, theOrganism, ref theSummaryValue2, ref theSummaryValue3);
                }

                // The next organism or summary row starts from zero
                s_labDrugsReadByEngine.Clear();
                bool preserveValues = false;
                InitializeRisStats(ref preserveValues, ref numDrugs);
            }

            /// <summary>
            /// Organisms analysed together (ALL, a group, grouped organisms), or test methods combined with the engine's
            /// breakpoints, count each antibiotic's results under its laboratory position, the same for every organism
            /// (one for a drug code's test methods): the engine's additional breakpoints stand at positions of their own
            /// organism's list, which stand for other antibiotics for other organisms, and one per test method.
            /// </summary>
            internal static bool ResultsUnderLabDrugs => s_groupOrganisms || s_groupOrganismCodeIteration || Globals.s_analysisOptions.CombineTestMethods && Globals.s_analysisOptions.UseDynamicBreakpoints;

            /// <summary>
            /// The laboratory antibiotic at position l as RisIn counts it: under ResultsUnderLabDrugs with dynamic
            /// breakpoints, the first of the engine's breakpoints of its drug (of the drug code's test methods in their
            /// order of priority, where combined) that interprets the isolate's result, the position then noted (its row shows
            /// no laboratory breakpoints); else the laboratory's own.
            /// </summary>
            internal static CurrentDrug LabDrugResult(int l)
            {
                if (!ResultsUnderLabDrugs || !Globals.s_analysisOptions.UseDynamicBreakpoints) return Globals.s_analysisCurrentLabDrugs[l];
                int[] drugs = Globals.s_analysisOptions.CombineTestMethods ? (s_analysisLabDrugs[l].ProxyDrugNumbers ?? "").Split(new[] { '^' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse).ToArray() : new[] { l };
                CurrentDrug engine = drugs.SelectMany(drug => Globals.s_analysisCurrentDrugAdditionalBreakpoints.Skip(1).Where(breakpoint => breakpoint.DrugNumber == drug))
                    .FirstOrDefault(breakpoint => !string.IsNullOrEmpty(breakpoint.TestInterpretationRaw) && breakpoint.TestInterpretationRaw != "-");
                if (engine.DrugNumber == 0) return Globals.s_analysisCurrentLabDrugs[l];
                s_labDrugsReadByEngine.Add(l);
                return engine;
            }

            /// <summary>The laboratory positions of the row group whose results LabDrugResult read through the engine's breakpoints.</summary>
            private static readonly HashSet<int> s_labDrugsReadByEngine = new HashSet<int>();

            /// <summary>
            /// The breakpoints that interpreted the row, as the output screen colours the zone and MIC columns
            /// by them and the data quality report lists the antibiotics without them: disk the intermediate
            /// zones ("14 - 16", "SDD = 14 - 16") or "S >= 17" where there are none; MIC "S <= 0.25 R >= 1"
            /// (R where set); "(None)" without breakpoints; empty for ECOFF and intrinsic rows (the screen reads ECOFF, BP_TYPE).
            /// </summary>
            private static string BreakpointText(CurrentDrug breakpoint, Drug drug)
            {
                bool disk = Globals.s_mic[(int)drug.TestMethod] == 0;
                string sdd = string.IsNullOrEmpty(breakpoint.SDD_Range) ? "" : disk ? "SDD = " : "(SDD) ";
                if (breakpoint.BreakpointType == "ECOFF" || breakpoint.BreakpointType == "Intrinsic") return string.Empty;
                if ((disk ? breakpoint.HighBreakPoint : breakpoint.LowBreakPoint) == 0f) return $"({TorroTec.TorroTec_Resources.Resources.None})";
                if (disk) return breakpoint.LowBreakPoint != 0f && breakpoint.LowBreakPoint <= breakpoint.HighBreakPoint ? $"{sdd}{breakpoint.LowBreakPoint} - {breakpoint.HighBreakPoint}" : $"S >= {breakpoint.HighBreakPoint + 1}";
                return $"S <= {breakpoint.LowBreakPoint}" + (breakpoint.HighBreakPoint > 0f ? $" {sdd}R >= {breakpoint.HighBreakPoint}" : "");
            }

            /// <summary>
            /// The test measurements of the row from the histogram RisIn keeps (bar 1 the 6 mm zones or the first MIC of
            /// s_micUsualValues): each ZONE_ or MIC_ column the share of the quantitative results (their number in counts
            /// mode), named as the output screen and its graphs read them; for MIC the bars that reach half and nine tenths
            /// of the results (MIC50, MIC90, as the columns are headed), the dilutions from the first to the last bar with
            /// results ("0.064-4", which the screen colours within), the geometric mean and the range of the MICs read.
            /// </summary>
            private static void AddTestMeasurements(Dictionary<string, object> values, int ab, Drug drug)
            {
                int quantitative = s_numDrugQuantResults[ab];
                bool disk = Globals.s_mic[(int)drug.TestMethod] == 0;
                int bars = Globals.s_analysisOptions.NumBarsHistogram[disk ? 0 : 1];
                float cumulative = 0f, lowest = 0f, highest = 0f;
                for (int bar = 1; bar <= bars && quantitative > 0; bar++)
                {
                    float count = s_drugQuantResults[bar, ab];
                    string field = disk ? "ZONE_" + (bar != bars ? (5 + bar).ToString() : ">" + (bars + 4)) : "MIC_" + Globals.s_micUsualValues[bar].Trim();
                    values[modDatabaseTools.ValidateDBaseFieldName(field).ToParameterName()] = Globals.s_analysisOptions.RISCounts ? count : 100f * count / quantitative;
                    if (disk || count == 0f) continue;
                    string heading = Globals.s_micUsualValues[bar].Replace("L", "<=").Replace("G", ">").Trim();
                    if (cumulative * 2f < quantitative && (cumulative + count) * 2f >= quantitative) values["@MIC50"] = heading;
                    if (cumulative * 10f < quantitative * 9f && (cumulative + count) * 10f >= quantitative * 9f) values["@MIC90"] = heading;
                    cumulative += count;
                    highest = float.Parse(Globals.s_micUsualValues[bar].Trim().TrimStart('L', 'G'), System.Globalization.CultureInfo.InvariantCulture);
                    if (lowest == 0f) lowest = highest;
                }
                if (disk || quantitative == 0) return;
                values["@DILUTIONS"] = lowest == highest ? $"{lowest}" : $"{lowest}-{highest}";
                values["@GEOM_MEAN"] = Math.Pow(2.0, s_logmicsum[ab] / quantitative);
                values["@MIC_RANGE"] = s_micRange[0, ab] == s_micRange[1, ab] ? $"{s_micRange[0, ab]}" : $"{s_micRange[0, ab]}-{s_micRange[1, ab]}";
            }

            /// <summary>
            /// The rate arrays hold sums of isolates (or of patients' shares); as percentages of the
            /// number tested they are what the confidence intervals and the output expect.
            /// </summary>
            private static void ConvertSumsToPercentages(int ab, int tested)
            {
                foreach (float[] rates in new[] { s_resistantRates, s_resistantUnknownRates, s_intermediateRates, s_intermediateUnknownRates, s_nonSusceptibleRates, s_nonSusceptibleUnknownRates,
                    s_susceptibleDoseDependentRates, s_susceptibleDoseDependentUnknownRates, s_susceptibleRates, s_susceptibleUnknownRates, s_unknownRates,
                    s_wildTypeRates, s_wildTypeUnknownRates, s_nonWildTypeRates, s_nonWildTypeUnknownRates })
                {
                    rates[ab] = 100f * rates[ab] / tested;
                }
            }
        }
    }
}
