/*
 * Turns one patient's susceptibility flags and counts into the running per-drug tallies used by
 * the analysis reports, under whichever one-per-patient rule the analysis options select. Around
 * that sit smaller helpers. Some read a drug's breakpoints and its result from a data reader row.
 * Others fill positional parameters of prepared SQLite commands and name the current analysis type
 * in English or in the translated resource text. Further helpers look up organism attributes,
 * create the alert summary table in the session database, and validate patient IDs by a mod-11
 * check digit. Most of them read and write shared static state in Globals and in this partial
 * class, so each call depends on the current drug lists and options already being loaded.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using AMRIE.Library;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using CALNEVIO;
using TorroTec;
using TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Fills the breakpoint outputs for one position in a combined drug numbering, where
        /// positions 1 to UBound(theDrugs) are main lab drugs and later positions are additional
        /// breakpoints. For example, with UBound 10, theDrugNum 12 selects additional breakpoint 2
        /// and sets theAdditionalBreakpointNumber to 2. The values are read from
        /// Globals.s_analysisCurrentLabDrugs or Globals.s_analysisCurrentDrugAdditionalBreakpoints,
        /// not from theDrugs, which only sets the split point. intermediateRangeIsSDD is true
        /// whenever the entry has a non-empty SDD_Range.
        /// </summary>
        private static void GetAntibioticBreakpointIndividual(
            CurrentDrug[] theDrugs,
            int theDrugNum,
            ref int theCurrentDrugNumber,
            ref int theAdditionalBreakpointNumber,
            ref int theTestMethod,
            ref float theLowBreakpoint,
            ref float theHighBreakpoint,
            ref string theOrganism,
            ref string theBreakpointType,
            ref bool intermediateRangeIsSDD)
        {
            // Positions up to and including the upper bound are main drugs, so the test is <=
            // rather than <.
            if (theDrugNum <= Information.UBound(theDrugs, 1)) // Main drug
            {
                // Zero marks "not an additional breakpoint" for callers that branch on this value.
                theAdditionalBreakpointNumber = 0;
                var drug = Globals.s_analysisCurrentLabDrugs[theDrugNum];
                theCurrentDrugNumber = drug.DrugNumber;
                theLowBreakpoint = drug.LowBreakPoint;
                theHighBreakpoint = drug.HighBreakPoint;
                theOrganism = drug.CurrentOrganism;
                theBreakpointType = drug.BreakpointType;
                intermediateRangeIsSDD = !String.IsNullOrEmpty(drug.SDD_Range);
            }
            else // Additional breakpoint
            {
                // Subtracting the main-drug upper bound re-bases the position so the first
                // additional breakpoint gets index 1.
                theAdditionalBreakpointNumber = theDrugNum - Information.UBound(theDrugs, 1);
                var drug = Globals.s_analysisCurrentDrugAdditionalBreakpoints[theAdditionalBreakpointNumber];
                theCurrentDrugNumber = drug.DrugNumber;
                theLowBreakpoint = drug.LowBreakPoint;
                theHighBreakpoint = drug.HighBreakPoint;
                theOrganism = drug.CurrentOrganism;
                theBreakpointType = drug.BreakpointType;
                intermediateRangeIsSDD = !String.IsNullOrEmpty(drug.SDD_Range);
            }
            // The test method is taken from the lab drug list indexed by the entry's own
            // DrugNumber. Because of this, an additional breakpoint inherits the test method of
            // the drug it belongs to.
            theTestMethod = (int)s_analysisLabDrugs[theCurrentDrugNumber].TestMethod;
        }

        /// <summary>
        /// Reads one drug's raw result from the current reader row, using the drug's full column
        /// code, and also returns its numeric form through the ref argument. If the drug was not
        /// found in the file or the cell is blank, the result is an empty or blank string with
        /// value 0. Because GetDrugResultValue takes the string by ref, the returned string is
        /// whatever that call left in it, not necessarily the raw cell text.
        /// </summary>
        private static string GetAntibioticResultIndividualString(
            SQLiteDataReader inputReader,
            int theTestMethod,
            int theDrugNumber,
            ref float theAntibioticResultIndividualValue)
        {
            string drugResultString = string.Empty;
            float drugResultValue = 0;

            // Checking DrugFoundInFile first avoids reading a column that the reader does not
            // contain.
            if (Globals.s_analysisCurrentLabDrugs[theDrugNumber].DrugFoundInFile)
            {
                drugResultString = DatabaseHelper.NullSafeString(
                    inputReader[modAnalysisRoutines.s_analysisLabDrugs[theDrugNumber].DrugCodeComplete]
                );

                if (!string.IsNullOrWhiteSpace(drugResultString)) // Only proceed if we have a result
                {
                    // The int test method is cast back to Drug.TestCodes so the parser can
                    // interpret the text for that method.
                    drugResultValue = GetDrugResultValue(ref drugResultString, (Drug.TestCodes)theTestMethod);
                }
            }

            // Always assigned, so a stale value from an earlier drug never survives a skipped or
            // blank result.
            theAntibioticResultIndividualValue = drugResultValue;
            return drugResultString;
        }

        /// <summary>
        /// Called once a patient's results have been gathered into the per-drug flag and count
        /// arrays. It adds that patient's contribution to the running rate arrays and tested
        /// totals, then clears the flags. The rate arrays hold sums, not percentages. Under the
        /// averaging rule they gain a fraction per patient; under the other rules they gain whole
        /// counts. Dividing by s_numTestedByDrug later yields a share of patients.
        /// </summary>
        private static void SummaryEpisodePhenotype()
        {
            {
                // Drugs and additional breakpoints share one 1-based index range, so the loop runs
                // over both upper bounds added together.
                int numDrugs = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                for (int ab = 1; ab <= numDrugs; ab++)
                {
                    switch (Globals.s_analysisOptions.OnePerPatientOption)
                    {
                        // Each patient weighs the same no matter how many isolates they had. For
                        // one drug, 2 resistant and 1 susceptible results give a total of 3, so
                        // resistant rate gains 0.667, susceptible rate gains 0.333 and the tested
                        // count gains 1.
                        case AnalysisOptions.OnePerPatientOptions.AverageResultByAbx:
                        {
                            var total = s_resistantCount[ab]
                                + s_intermediateCount[ab]
                                + s_intermediateCountUnk[ab]
                                + s_susceptibleCount[ab]
                                + s_unknownCount[ab]
                                + s_nonSusceptibleCount[ab]
                                + s_nonSusceptibleUnkCount[ab]
                                + s_resistantUnkCount[ab]
                                + s_susceptibleUnkCount[ab]
                                + s_wildTypeCount[ab]
                                + s_wildTypeUnkCount[ab]
                                + s_nonWildTypeCount[ab]
                                + s_nonWildTypeUnkCount[ab]
                                + s_susceptibleDoseDependentCount[ab]
                                + s_susceptibleDoseDependentUnkCount[ab];
                            // A patient with no results for this drug contributes nothing and is
                            // not counted as tested, which also avoids dividing by zero.
                            if (total == 0)
                            {
                                continue;
                            }

                            // Each division is done in double and cast back to float, so the
                            // integer counts are not truncated by integer division.
                            s_resistantRates[ab] = (float)(s_resistantRates[ab]
                                + ((double)s_resistantCount[ab] / total));
                            s_intermediateRates[ab] = (float)(s_intermediateRates[ab]
                                + ((double)s_intermediateCount[ab] / total));
                            s_susceptibleRates[ab] = (float)(s_susceptibleRates[ab]
                                + ((double)s_susceptibleCount[ab] / total));
                            s_unknownRates[ab] = (float)(s_unknownRates[ab]
                                + ((double)s_unknownCount[ab] / total));
                            s_resistantUnknownRates[ab] = (float)(s_resistantUnknownRates[ab]
                                + ((double)s_resistantUnkCount[ab] / total));
                            s_intermediateUnknownRates[ab] = (float)(s_intermediateUnknownRates[ab]
                                + ((double)s_intermediateCountUnk[ab] / total));
                            s_susceptibleUnknownRates[ab] = (float)(s_susceptibleUnknownRates[ab]
                                + ((double)s_susceptibleUnkCount[ab] / total));
                            s_nonSusceptibleRates[ab] = (float)(s_nonSusceptibleRates[ab]
                                + ((double)s_nonSusceptibleCount[ab] / total));
                            s_nonSusceptibleUnknownRates[ab] = (float)(s_nonSusceptibleUnknownRates[ab]
                                + ((double)s_nonSusceptibleUnkCount[ab] / total));
                            s_susceptibleDoseDependentRates[ab] = (float)(s_susceptibleDoseDependentRates[ab]
                                + ((double)s_susceptibleDoseDependentCount[ab] / total));
                            s_susceptibleDoseDependentUnknownRates[ab] = (float)(s_susceptibleDoseDependentUnknownRates[ab]
                                + ((double)s_susceptibleDoseDependentUnkCount[ab] / total));
                            s_wildTypeRates[ab] = (float)(s_wildTypeRates[ab]
                                + ((double)s_wildTypeCount[ab] / total));
                            s_wildTypeUnknownRates[ab] = (float)(s_wildTypeUnknownRates[ab]
                                + ((double)s_wildTypeUnkCount[ab] / total));
                            s_nonWildTypeRates[ab] = (float)(s_nonWildTypeRates[ab]
                                + ((double)s_nonWildTypeCount[ab] / total));
                            s_nonWildTypeUnknownRates[ab] = (float)(s_nonWildTypeUnknownRates[ab]
                                + ((double)s_nonWildTypeUnkCount[ab] / total));
                            // Counted once per patient, matching the per-patient fractions added
                            // above, which sum to about 1 for the patient.
                            Globals.s_numTestedByDrug[ab] += 1;
                            break;
                        }

                        // Each patient lands in exactly one category, the most resistant one
                        // flagged, in this order: resistant, resistant unknown, non-susceptible,
                        // non-susceptible unknown, intermediate, intermediate unknown, SDD, SDD
                        // unknown, susceptible, susceptible unknown, unknown.
                        case AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx:
                        {
                            if (s_resistantFlag[ab] == 1)
                            {
                                s_resistantRates[ab] += 1;
                            }
                            else if (s_resistantUnkFlag[ab] == 1)
                            {
                                s_resistantUnknownRates[ab] += 1;
                            }
                            else if (s_nonSusceptibleFlag[ab] == 1)
                            {
                                s_nonSusceptibleRates[ab] += 1;
                            }
                            else if (s_nonSusceptibleUnkFlag[ab] == 1)
                            {
                                s_nonSusceptibleUnknownRates[ab] += 1;
                            }
                            else if (s_intermediateFlag[ab] == 1)
                            {
                                s_intermediateRates[ab] += 1;
                            }
                            else if (s_intermediateUnkFlag[ab] == 1)
                            {
                                s_intermediateUnknownRates[ab] += 1;
                            }
                            else if (s_susceptibleDoseDependentFlag[ab] == 1)
                            {
                                s_susceptibleDoseDependentRates[ab] += 1;
                            }
                            else if (s_susceptibleDoseDependentUnknownFlag[ab] == 1)
                            {
                                s_susceptibleDoseDependentUnknownRates[ab] += 1;
                            }
                            else if (s_susceptibleFlag[ab] == 1)
                            {
                                s_susceptibleRates[ab]++;
                            }
                            else if (s_susceptibleUnkFlag[ab] == 1)
                            {
                                s_susceptibleUnknownRates[ab] += 1;
                            }
                            else if (s_unknownFlag[ab] == 1)
                            {
                                s_unknownRates[ab] += 1;
                            }

                            // The patient counts as tested for this drug if any listed flag is
                            // set, regardless of which category received the tally.
                            if (new int[]
                                {
                                    s_resistantFlag[ab], s_intermediateFlag[ab], s_susceptibleFlag[ab], s_unknownFlag[ab],
                                    s_nonSusceptibleFlag[ab], s_nonSusceptibleUnkFlag[ab], s_resistantUnkFlag[ab],
                                    s_susceptibleUnkFlag[ab], s_susceptibleDoseDependentFlag[ab], s_susceptibleDoseDependentUnknownFlag[ab],
                                    s_intermediateUnkFlag[ab]
                                }.Any(v => v > 0))
                            {
                                Globals.s_numTestedByDrug[ab] += 1;
                            }

                            break;
                        }
                        // The priority order is the reverse of the most-resistant case.
                        // Susceptible categories are checked first, and the plain unknown flag is
                        // used only when no interpretation was flagged at all.
                        case AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx:
                        {
                            if (s_susceptibleFlag[ab] == 1)
                            {
                                s_susceptibleRates[ab] += 1;
                            }
                            else if (s_susceptibleUnkFlag[ab] == 1)
                            {
                                s_susceptibleUnknownRates[ab] += 1;
                            }
                            else if (s_susceptibleDoseDependentFlag[ab] == 1)
                            {
                                s_susceptibleDoseDependentRates[ab] += 1;
                            }
                            else if (s_susceptibleDoseDependentUnknownFlag[ab] == 1)
                            {
                                s_susceptibleDoseDependentUnknownRates[ab] += 1;
                            }
                            else if (s_intermediateFlag[ab] == 1)
                            {
                                s_intermediateRates[ab] += 1;
                            }
                            else if (s_intermediateUnkFlag[ab] == 1)
                            {
                                s_intermediateUnknownRates[ab] += 1;
                            }
                            else if (s_nonSusceptibleFlag[ab] == 1)
                            {
                                s_nonSusceptibleRates[ab] += 1;
                            }
                            else if (s_nonSusceptibleUnkFlag[ab] == 1)
                            {
                                s_nonSusceptibleUnknownRates[ab] += 1;
                            }
                            else if (s_resistantFlag[ab] == 1)
                            {
                                s_resistantRates[ab] += 1;
                            }
                            else if (s_resistantUnkFlag[ab] == 1)
                            {
                                s_resistantUnknownRates[ab] += 1;
                            }
                            else if (s_unknownFlag[ab] == 1)
                            {
                                s_unknownRates[ab] += 1;
                            }

                            // Same tested rule as the most-resistant case: any listed flag set
                            // counts the patient once.
                            if (new int[]
                                {
                                    s_resistantFlag[ab], s_intermediateFlag[ab], s_susceptibleFlag[ab], s_unknownFlag[ab],
                                    s_nonSusceptibleFlag[ab], s_nonSusceptibleUnkFlag[ab], s_resistantUnkFlag[ab],
                                    s_susceptibleUnkFlag[ab], s_susceptibleDoseDependentFlag[ab], s_susceptibleDoseDependentUnknownFlag[ab],
                                    s_intermediateUnkFlag[ab]
                                }.Any(v => v > 0))
                            {
                                Globals.s_numTestedByDrug[ab] += 1;
                            }

                            break;
                        }

                        // Every flagged interpretation is tallied independently. A patient with
                        // both resistant and susceptible isolates adds 1 to each, so category sums
                        // can exceed the tested count, which still rises by at most 1.
                        case AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
                        {
                            if (s_resistantFlag[ab] == 1)
                            {
                                s_resistantRates[ab] += 1;
                            }

                            if (s_intermediateFlag[ab] == 1)
                            {
                                s_intermediateRates[ab] += 1;
                            }

                            if (s_intermediateUnkFlag[ab] == 1)
                            {
                                s_intermediateUnknownRates[ab] += 1;
                            }

                            if (s_susceptibleFlag[ab] == 1)
                            {
                                s_susceptibleRates[ab] += 1;
                            }

                            if (s_unknownFlag[ab] == 1)
                            {
                                s_unknownRates[ab] += 1;
                            }

                            if (s_resistantUnkFlag[ab] == 1)
                            {
                                s_resistantUnknownRates[ab] += 1;
                            }

                            if (s_susceptibleUnkFlag[ab] == 1)
                            {
                                s_susceptibleUnknownRates[ab] += 1;
                            }

                            if (s_nonSusceptibleFlag[ab] == 1)
                            {
                                s_nonSusceptibleRates[ab] += 1;
                            }

                            if (s_nonSusceptibleUnkFlag[ab] == 1)
                            {
                                s_nonSusceptibleUnknownRates[ab] += 1;
                            }

                            if (s_susceptibleDoseDependentFlag[ab] == 1)
                            {
                                s_susceptibleDoseDependentRates[ab] += 1;
                            }

                            if (s_susceptibleDoseDependentUnknownFlag[ab] == 1)
                            {
                                s_susceptibleDoseDependentUnknownRates[ab] += 1;
                            }

                            // The patient is counted as tested once however many interpretations
                            // were tallied above.
                            if (new int[]
                                {
                                    s_resistantFlag[ab], s_intermediateFlag[ab], s_susceptibleFlag[ab], s_unknownFlag[ab],
                                    s_nonSusceptibleFlag[ab], s_nonSusceptibleUnkFlag[ab], s_resistantUnkFlag[ab],
                                    s_susceptibleUnkFlag[ab], s_susceptibleDoseDependentFlag[ab], s_susceptibleDoseDependentUnknownFlag[ab],
                                    s_intermediateUnkFlag[ab]
                                }.Any(v => v > 0))
                            {
                                Globals.s_numTestedByDrug[ab]++;
                            }

                            break;
                        }
                    }
                }
            }

            // The beta and esbl tallies follow the same per-patient rules as the drugs, but they
            // are done once per patient rather than once per drug.
            switch (Globals.s_analysisOptions.OnePerPatientOption)
            {
                case AnalysisOptions.OnePerPatientOptions.AverageResultByAbx:
                {
                    // Averaging again splits one patient across positive and negative. For
                    // example, 1 positive and 3 negative give s_betapos +0.25, s_betaneg +0.75 and
                    // s_betatot +1. A zero total leaves everything unchanged.
                    int bn_total = s_betaPosCount + s_betaNegCount;
                    if (bn_total != 0)
                    {
                        s_betapos = (float)(s_betapos + (s_betaPosCount * 1.0 / bn_total));
                        s_betaneg = (float)(s_betaneg + (s_betaNegCount * 1.0 / bn_total));
                        s_betatot++;
                    }

                    int esbl_total = s_esblPosCount + s_esblNegCount;
                    if (esbl_total != 0)
                    {
                        s_esblpos = (float)(s_esblpos + s_esblPosCount * 1.0 / esbl_total);
                        s_esblneg = (float)(s_esblneg + s_esblNegCount * 1.0 / esbl_total);
                        s_esbltot++;
                    }

                    break;
                }

                case AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx:
                {
                    // Positive wins over negative, so a patient with both flags counts only as
                    // positive.
                    if (s_betaPosFlag == 1)
                    {
                        s_betapos++;
                    }
                    else if (s_betaNegFlag == 1)
                    {
                        s_betaneg++;
                    }

                    // The total grows if either flag is set, whichever branch took the tally.
                    if (s_betaPosFlag + s_betaNegFlag > 0)
                    {
                        s_betatot++;
                    }

                    if (s_esblPosFlag == 1)
                    {
                        s_esblpos++;
                    }
                    else if (s_esblNegFlag == 1)
                    {
                        s_esblneg++;
                    }

                    if (s_esblPosFlag + s_esblNegFlag > 0)
                    {
                        s_esbltot++;
                    }

                    break;
                }

                case AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx:
                {
                    // The reverse precedence applies here: negative wins when both flags are set.
                    if (s_betaNegFlag == 1)
                    {
                        s_betaneg++;
                    }
                    else if (s_betaPosFlag == 1)
                    {
                        s_betapos++;
                    }

                    if (s_betaPosFlag + s_betaNegFlag > 0)
                    {
                        s_betatot++;
                    }

                    if (s_esblNegFlag == 1)
                    {
                        s_esblneg++;
                    }
                    else if (s_esblPosFlag == 1)
                    {
                        s_esblpos++;
                    }

                    if (s_esblPosFlag + s_esblNegFlag > 0)
                    {
                        s_esbltot++;
                    }

                    break;
                }

                // Both positive and negative can be tallied for one patient, while the total still
                // grows by only 1.
                case AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
                {
                    if (s_betaPosFlag == 1)
                    {
                        s_betapos++;
                    }

                    if (s_betaNegFlag == 1)
                    {
                        s_betaneg++;
                    }

                    if (s_betaPosFlag + s_betaNegFlag > 0)
                    {
                        s_betatot++;
                    }

                    if (s_esblPosFlag == 1)
                    {
                        s_esblpos++;
                    }

                    if (s_esblNegFlag == 1)
                    {
                        s_esblneg++;
                    }

                    if (s_esblPosFlag + s_esblNegFlag > 0)
                    {
                        s_esbltot++;
                    }

                    break;
                }
            }

            // Reset all RIS flags for next isolate
            RisAnalysisRoutines.InitializeRisOnePerPatientFlags(false,
                Information.UBound(Globals.s_analysisCurrentLabDrugs, 1)
                + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1));
        }

        /// <summary>
        /// Assigns a value to the parameter at paramIndex and advances the index, so successive
        /// calls fill a prepared command's parameters in their declared order. The parameter at
        /// that position must already exist on the command.
        /// </summary>
        private static void AddOrderedParameter(SQLiteCommand cmd, object paramValue, ref int paramIndex)
        {
            cmd.Parameters[paramIndex].Value = paramValue;
            paramIndex++;
        }

        /// <summary>
        /// Looks up the parameter's position through paramDictionary and sets its value there. A
        /// name missing from the dictionary throws KeyNotFoundException from the dictionary
        /// indexer.
        /// </summary>
        public static void AddParameterByName(SQLiteCommand cmd, string paramName, Dictionary<string, int> paramDictionary, object paramValue)
        {
            cmd.Parameters[paramDictionary[paramName]].Value = paramValue;
        }

        /// <summary>
        /// Sets every parameter of the command to DBNull, so a value left from the previous row
        /// cannot carry into the next execution when a later fill skips that parameter.
        /// </summary>
        private static void ResetAllParameters(SQLiteCommand cmd)
        {
            for (int i = 0; i < cmd.Parameters.Count; i++)
            {
                cmd.Parameters[i].Value = DBNull.Value;
            }
        }

        /// <summary>
        /// Returns a readable name for the current analysis type, built from Globals.Analysis.Study
        /// and, for some studies, a secondary option. If translation is asked for and the resource
        /// text is non-empty, the translated text is returned; otherwise the English text is. A
        /// study type not listed leaves both strings empty, so the result is an empty string.
        /// </summary>
        internal static string GetAnalysisDescription(bool translateDescription)
        {
            string description = string.Empty;
            string translatedDescription = string.Empty;
            var analysis = Globals.Analysis;
            switch (analysis.Study)
            {
                case AnalysisStudyTypes.RIS:
                {
                    description = "RIS and test measurements";
                    translatedDescription = Resources.RisAndTestMeasurements;
                    break;
                }

                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                {
                    description = "Scatterplot";
                    translatedDescription = Resources.Scatterplot;
                    // Both scatterplot study types share this name. The qualitative flag appends
                    // the interpretations note to both the English and the translated text.
                    if (Globals.Analysis.ScatterPlotQualitative)
                    {
                        description += " (with test interpretations)";
                        translatedDescription += string.Format(" ({0})", Resources.WithTestInterpretations);
                    }

                    break;
                }

                // If the profile option matches none of the three cases, both strings stay empty
                // for this study.
                case AnalysisStudyTypes.ResistanceProfiles:
                {
                    switch (analysis.ProfileListingAndSummaryOption)
                    {
                        case ResistanceProfileAnalysisOptions.Listing:
                            description = "Resistance profiles listing";
                            translatedDescription = Resources.ResistanceProfilesListing;
                            break;
                        case ResistanceProfileAnalysisOptions.Summary:
                            description = "Resistance profiles summary";
                            translatedDescription = Resources.ResistanceProfilesSummary;
                            break;
                        case ResistanceProfileAnalysisOptions.ListingAndSummary:
                            description = "Resistance profiles listing and summary";
                            translatedDescription = Resources.ResistanceProfilesListingAndSummary;
                            break;
                    }

                    break;
                }

                case AnalysisStudyTypes.SusceptibilitySummary:
                {
                    description = "Susceptibility summary";
                    translatedDescription = Resources.SusceptibilitySummary;
                    break;
                }

                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                {
                    if (analysis.MultiSuscAndRis)
                    {
                        description = "Multi-File %RIS and susceptibility summary";
                        translatedDescription = Resources.MultiFilePercentRisAndSusceptibilitySummary;
                    }
                    else
                    {
                        description = "Multi-File susceptibility summary";
                        translatedDescription = Resources.MultiFileSusceptibilitySummary;
                    }

                    break;
                }

                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                {
                    description = "Multi-File %RIS and distributions";
                    translatedDescription = Resources.MultiFilePercentRisAndDistributions;
                    break;
                }

                case AnalysisStudyTypes.IsolateListing:
                {
                    if (analysis.LineListingAndSummary)
                    {
                        description = "Isolate listing and summary";
                        translatedDescription = Resources.IsolateListingAndSummary;
                    }
                    else
                    {
                        description = "Isolate listing";
                        translatedDescription = Resources.IsolateListing;
                    }

                    break;
                }

                case AnalysisStudyTypes.IsolateListingSummary:
                {
                    description = "Isolate listing summary";
                    translatedDescription = Resources.IsolateListingSummary;
                    break;
                }

                // The BacTrack study is described as dictionary creation.
                case AnalysisStudyTypes.BacTrack:
                {
                    description = "Create dictionary";
                    translatedDescription = Resources.CreateDictionary;
                    break;
                }

                // The English text and the translated resource use different wording for this
                // study.
                case AnalysisStudyTypes.IsolateAlerts:
                {
                    description = "Isolate alerts";
                    translatedDescription = Resources.MicrobiologicalAlerts;
                    break;
                }

                case AnalysisStudyTypes.CompareDictionaries:
                {
                    description = "Compare dictionaries";
                    translatedDescription = Resources.CompareDictionaries;
                    break;
                }

                case AnalysisStudyTypes.ClusterAlerts:
                {
                    description = "Cluster alerts";
                    translatedDescription = Resources.ClusterAlerts;
                    break;
                }

                case AnalysisStudyTypes.SynchronizeClusters:
                {
                    description = "Synchronize clusters";
                    translatedDescription = Resources.SynchronizeClusters;
                    break;
                }
            }

            // The English text is the fallback whenever translation is off or the resource
            // returned nothing.
            if (!translateDescription || string.IsNullOrEmpty(translatedDescription))
            {
                return description;
            }

            return translatedDescription;
        }

        /// <summary>
        /// Builds a field array that keeps one default (null) slot at index 0 and then the input
        /// from index 2 onward. The input's entries at 0 and 1 are therefore dropped, and the
        /// result is one shorter than the input. For example, input [x, rowIdx, a, b] gives [null,
        /// a, b]. An input shorter than 2 gives just [null].
        /// </summary>
        public static DataField[] RemoveRowIndexField(DataField[] inputFields)
        {
            var fields = new List<DataField>();
            // The empty slot keeps index 0 unused, so the remaining fields keep 1-based positions
            // after the shift.
            fields.AddRange(new DataField[1]);
            fields.AddRange(inputFields.Skip(2));
            return fields.ToArray();
        }

        /// <summary>
        /// Applies the same trim as RemoveRowIndexField to the parallel other-info array, so both
        /// arrays stay aligned index for index.
        /// </summary>
        public static DataFieldOtherInfo[] RemoveRowIndexFieldOtherInfo(DataFieldOtherInfo[] otherInfo)
        {
            var fields = new List<DataFieldOtherInfo>();
            fields.AddRange(new DataFieldOtherInfo[1]);
            fields.AddRange(otherInfo.Skip(2));
            return fields.ToArray();
        }

        /// <summary>
        /// Starts at -1 and can only be changed inside this class.
        /// </summary>
        public static int NoneOptionValue { get; private set; } = -1;
        public static string StudyDataTable = string.Empty;
        public static string IsolateLineListingTable = string.Empty;
        public static DataField[] IsolateLineListingFields = Array.Empty<DataField>();

        public static string IsolateSummaryLineListingTable = string.Empty;



        /// <summary>
        /// Default output table name for scatterplot results.
        /// </summary>
        public static string ScatterplotTable { get; private set; } = "ANALYSISOUTPUT";
        /// <summary>
        /// Kept at a 1 by 1 size until DefineAlertSummaryTable reallocates it with one row per
        /// combined expert rule.
        /// </summary>
        private static int[,] s_expertRuleByLaboratoryCount = new int[1, 1];

        // s_labFieldsFieldNumber is declared once, in modAnalysisRoutines.AnalysisTempFile.cs

        private static string s_isolateAlertsSummaryTableName = string.Empty;

        //RIS
        private static string s_multiRisTableName = string.Empty;

        //SUSC SUMMARY
        private static string s_multiSuscTableName = string.Empty;

        public static string ProfileListingTableName = string.Empty;
        private static string s_profileOrgTotalsTableName = string.Empty;
        public static string ProfileSummaryTableName = string.Empty;
        public static string ClusterAlertsDetailsTableName = string.Empty;
        public static string ClusterAlertsSummaryTableName = string.Empty;

        public static string BacTrackDictionaryParametersTableName = string.Empty;
        public static string BacTrackAntibioticsTableName = string.Empty;
        public static string BacTrackRisDictionaryTableName = string.Empty;

        private static int[] s_numDrugQuantResults = new int[1];
        private static float[,] s_drugQuantResults = new float[1, 1];
        private static float[,] s_micRange = new float[2, 1];
        private static int[,] s_nxy = new int[1, 1];

        /// <summary>
        /// Location type codes are stored in lower case. HashSet uses the default case-sensitive
        /// string comparer here, so a key must be lowercased before lookup to match.
        /// </summary>
        private static readonly HashSet<string> s_inpatientLocationTypes = new HashSet<string>
        {
            "in", "inx", "icu", "int", "i",
        };

        /// <summary>
        /// These are lowercase outpatient location codes, with the same case-sensitivity rule as
        /// the inpatient set.
        /// </summary>
        private static readonly HashSet<string> s_outpatientLocationTypes = new HashSet<string>
        {
            "out", "com", "eme", "nur", "o",
        };

        /// <summary>
        /// These fields start as empty arrays or new objects rather than null, so Length and member
        /// access work before anything assigns them.
        /// </summary>
        private static Organism[] s_analysisOrganismsPrevious = Array.Empty<Organism>();
        private static Criteria[] s_analysisCriteriaPrevious = Array.Empty<Criteria>();
        private static Criteria[] s_analysisDrugCriteriaPrevious = Array.Empty<Criteria>();
        private static FileNameInfo[] s_analysisDataFiles = Array.Empty<FileNameInfo>();
        private static Analysis s_analysisPrevious = new Analysis();
        private static AnalysisOptions s_analysisOptionsPrevious = new AnalysisOptions();

        public static bool DataProtectionOptionsChanged { get; set; } = false;

        /// <summary>
        /// Matches a string made of exactly one decimal-digit character. CheckChileanPatientID uses
        /// it to test the final check character.
        /// </summary>
        private static readonly Regex s_decimalDigit = new Regex(@"^\d$", RegexOptions.Compiled);

        /// <summary>
        /// Looks up the organism type for the organism at indexScope.x by passing its TypeString
        /// and the "ORGTYPE" key to CodeLookup.FindSpecies. The input string goes by ref, so
        /// whatever the lookup leaves in it is written back onto the organism before the result is
        /// returned.
        /// </summary>
        private static string FindOrganismTypeString(ref OrganismListScope organismScope, ref OrganismIndexScope indexScope)
        {
            string inputString = organismScope.organisms[indexScope.x].TypeString;
            string resultType = "ORGTYPE";
            var lookupResult = CodeLookup.FindSpecies(ref inputString, ref resultType, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            organismScope.organisms[indexScope.x].TypeString = inputString;
            return lookupResult;
        }

        /// <summary>
        /// Like FindOrganismTypeString, except that it sends the organism Code with the "GROUP" key
        /// and writes the possibly altered code back.
        /// </summary>
        private static string FindOrganismGroup(ref OrganismListScope organismScope, ref OrganismIndexScope indexScope)
        {
            string inputString = organismScope.organisms[indexScope.x].Code;
            string resultType = "GROUP";
            var lookupResult = CodeLookup.FindSpecies(ref inputString, ref resultType, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            organismScope.organisms[indexScope.x].Code = inputString;
            return lookupResult;
        }

        /// <summary>
        /// Same pattern, with the organism Code and the "SUB_GROUP" key.
        /// </summary>
        private static string FindOrganismSubGroup(ref OrganismListScope organismScope, ref OrganismIndexScope indexScope)
        {
            string inputString = organismScope.organisms[indexScope.x].Code;
            string resultType = "SUB_GROUP";
            var lookupResult = CodeLookup.FindSpecies(ref inputString, ref resultType, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            organismScope.organisms[indexScope.x].Code = inputString;
            return lookupResult;
        }

        /// <summary>
        /// Same pattern, with the organism Code and the "SPECIES" key.
        /// </summary>
        private static string FindOrganismSpecies(ref OrganismListScope organismScope, ref OrganismIndexScope indexScope)
        {
            string inputString = organismScope.organisms[indexScope.x].Code;
            string resultType = "SPECIES";
            var lookupResult = CodeLookup.FindSpecies(ref inputString, ref resultType, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            organismScope.organisms[indexScope.x].Code = inputString;
            return lookupResult;
        }

        /// <summary>
        /// Same pattern, with the organism Code and the "COMMON_COMMENSAL" key.
        /// </summary>
        private static string FindOrganismCommonCommensal(ref OrganismListScope organismScope, ref OrganismIndexScope indexScope)
        {
            string inputString = organismScope.organisms[indexScope.x].Code;
            string resultType = "COMMON_COMMENSAL";
            var lookupResult = CodeLookup.FindSpecies(ref inputString, ref resultType, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            organismScope.organisms[indexScope.x].Code = inputString;
            return lookupResult;
        }

        /// <summary>
        /// Same pattern, with the organism Code and the "GENUS" key.
        /// </summary>
        private static string FindOrganismGenus(ref OrganismListScope organismScope, ref OrganismIndexScope indexScope)
        {
            string inputString = organismScope.organisms[indexScope.x].Code;
            string resultType = "GENUS";
            var lookupResult = CodeLookup.FindSpecies(ref inputString, ref resultType, Globals.s_currentOrganismsTable, Globals.s_narmsLab);
            organismScope.organisms[indexScope.x].Code = inputString;
            return lookupResult;
        }

        /// <summary>
        /// Prepares the alert summary output. First it resets the expert-rule counters and the
        /// laboratory code list. It then names the table for the current file and organism
        /// iteration and has modReports fill the shared m1_ field arrays. Next it creates the table
        /// in the session SQLite file. Last, it trims the row-index entry from the in-memory field
        /// lists.
        /// </summary>
        private static void DefineAlertSummaryTable()
        {
            // Sized UBound+1 so that every index from 0 up to the last combined expert rule is
            // valid.
            s_expertRuleCount = new int[Information.UBound(Globals.s_expertRulesAlertCombined, 1) + 1];
            s_expertRuleByLaboratoryCount = new int[Information.UBound(Globals.s_expertRulesAlertCombined, 1) + 1, 1];
            // The laboratory code list restarts with a single slot, matching the one laboratory
            // column allocated just above.
            s_laboratorCodesFound = new string[1];
            {
                string tableName = "AlertSummary";
                // The base name is adjusted with the current file and organism iteration numbers,
                // so each iteration writes to its own table.
                s_isolateAlertsSummaryTableName = AdjustOutputRecordsetName(
                    ref tableName,
                    ref m1_AnalysisFileIterationNumber,
                    ref m1_OrganismIterationNumber);
                int numSummaryFields = 0;
                int numFieldsOtherInfo = 0;
                string outputPathName = "";
                // Both dates are set to the earliest DateTime date and passed by ref for
                // DefineOutputDataFields to use.
                DateTime firstCollectionDateRange = DateTime.Parse("0001-01-01");
                DateTime lastCollectionDateRange = DateTime.Parse("0001-01-01");
                modReports.DefineOutputDataFields(
                    ref s_isolateAlertsSummaryTableName,
                    ref m1_AnalysisLabDataFields,
                    ref m1_OutputFileFields,
                    ref m1_OutputFileFieldsOtherInfo,
                    ref m1_SummaryColumnHeadings,
                    ref numSummaryFields,
                    ref m1_ProfileDrugsTotalCurrent,
                    ref numFieldsOtherInfo,
                    ref outputPathName,
                    ref firstCollectionDateRange,
                    ref lastCollectionDateRange,
                    true);
                // The table is created from the full field list before the trim below, so the
                // stored table keeps every field that DefineOutputDataFields produced.
                SQLite_Database.CreateSQLiteTableDef(
                    Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite,
                    s_isolateAlertsSummaryTableName,
                    m1_OutputFileFields);
            }

            // From here on the shared field and other-info arrays are one shorter and shifted, and
            // both are trimmed together so their positions still line up.
            m1_OutputFileFields = RemoveRowIndexField(m1_OutputFileFields);
            m1_OutputFileFieldsOtherInfo = RemoveRowIndexFieldOtherInfo(m1_OutputFileFieldsOtherInfo);
        }

        /// <summary>
        /// Parses the text as a whole integer and stores it as a float through retVal. Text such as
        /// "12.5" or "&lt;4" fails. On failure int.TryParse yields 0, so retVal is always
        /// overwritten, with 0 in that case.
        /// </summary>
        internal static bool TryParseIntegerResult(ref string drugResultString, ref float retVal)
        {
            bool parsed = int.TryParse(drugResultString, out int parsedValue);
            retVal = parsedValue;
            return parsed;
        }

        /// <summary>
        /// Validates a national patient ID by its mod-11 check character, after stripping dots and
        /// dashes. Empty IDs and IDs starting with "atcc" or "nctc" in any case are accepted
        /// without a check. For "12.345.678-5", the body "12345678" weighted from the right by
        /// 2,3,4,5,6,7,2,3 sums to 138. Then 138 % 11 = 6 and 11 - 6 = 5, which matches the final
        /// 5.
        /// </summary>
        private static bool CheckChileanPatientID(ref string theOriginalID)
        {
            // An empty ID passes, so a missing value is never reported as invalid.
            if (string.IsNullOrEmpty(theOriginalID))
            {
                return true;
            }

            if ((Strings.Left(theOriginalID, 4).NullSafeLowerInvariant() ?? "") == "atcc" || (Strings.Left(theOriginalID, 4).NullSafeLowerInvariant() ?? "") == "nctc")
            {
                return true;
            }

            // Test for numeric
            if (Conversion.Val(theOriginalID) == 0.0d)
            {
                // Conversion.Val reads only the leading number and gives 0 for text that does not
                // start with digits, so such IDs and IDs that read as zero are rejected.
                return false;
            }

            // Dots and dashes are removed so that only the body digits and the final check
            // character remain.
            var tempString = theOriginalID.Replace(".", "");
            tempString = tempString.Replace("-", "");
            // The body is everything except the last character.
            var modCol = Strings.Left(tempString, tempString.Length - 1);
            // More than 9 characters after stripping, body plus check character, is rejected.
            if (tempString.Length > 9)
            {
                return false;
            }

            // The check character is uppercased, so a lowercase k is accepted as K.
            var check = Strings.Right(tempString, 1).NullSafeUpperInvariant() ?? "";
            string actual;
            if (s_decimalDigit.IsMatch(check))
            {
                actual = Strings.Right(tempString, 1);
            }
            else if (check == "K")
            {
                // K stands for a calculated check value of 10.
                actual = "10";
            }
            else
            {
                // The value 12 cannot equal a calculated check, which always lies between 1 and
                // 11, so any other check character makes the ID fail.
                actual = "12";
            }

            // ID is numeric, calculate check digit
            int tally = 0;
            for (int i = 1, loopTo = modCol.Length; i <= loopTo; i++)
            {
                int addComponent; // the component this digit will add to tally
                // invert is the digit's position counted from the right of the body, with 1 for
                // the rightmost digit.
                int invert = modCol.Length - i + 1;
                // Weights cycle 2 to 7 from the right. Positions 1 to 6 get 2 to 7, position 7
                // gets 7 % 7 + 2 = 2, position 8 gets 3, and so on.
                switch (invert)
                {
                    case var @case when 1 <= @case && @case <= 6:
                        addComponent = invert + 1;
                        break;
                    default:
                        addComponent = invert % 7 + 2;
                        break;
                }

                // A non-digit inside the body is read by Val as 0 and adds nothing to the tally.
                tally = (int)Math.Round(tally + Conversion.Val(Strings.Mid(modCol, i, 1)) * addComponent);
            }

            // Because tally % 11 ranges from 0 to 10, the calculated check ranges from 1 to 11.
            int calculatedCheck = 11 - tally % 11;
            // A calculated 11 is written as check character 0, so that pair is accepted.
            if (Conversions.ToDouble(actual) == 0.0d && calculatedCheck == 11)
            {
                return true;
            }
            else if (calculatedCheck == Conversions.ToDouble(actual))
            {
                // Every other case passes only on an exact match, which includes 10 matching K.
                return true;
            }

            // Any remaining mismatch rejects the ID.
            return false;
        }
    }
}
