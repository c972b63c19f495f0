/*
 * Allocates, resizes and fills the per-drug interpretation tallies used by the RIS and
 * susceptibility summaries, and sets up the SQLite output tables for both study types.
 * InitializeRisOnePerPatientFlags prepares the flag and count arrays, and InitializeRisStats
 * prepares the rate, MIC and quantitative-result arrays; both also reset the beta-lactamase and
 * ESBL scalars when not preserving. RisInSummarizeEpisodePhenotype walks the current episode's
 * phenotype strings and hands each selected one to GetRISResultsFromPhenotype, which reads one
 * position per drug and bumps the matching flag and count. The arrays must already be sized for
 * the current drug list before phenotypes are tallied, because the tally loop indexes them
 * directly.
 */
using System;
using Vb2CSharp;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using AMR_Engine;
using MultiDrugMDR;

namespace CALNEVIO
{
                  internal static partial class modAnalysisRoutines {

        internal partial class RisAnalysisRoutines
        {
            // Changing enumerator name will break support for older versions
            private enum RIS_InterpretationIndexes : int
            {
                /// <summary>
                /// Tested starts at 0 and each later member is one more than the one before it, so
                /// Susceptible is 5 and NonSusceptibleUnknown is 16; inserting or reordering
                /// members shifts every value after that point.
                /// </summary>
                Tested = 0,
                Resistant,
                ResistantUnknown,
                NonSusceptible,
                Intermediate,
                Susceptible,
                SusceptibleUnknown,
                Unknown,
                NotTested,
                WildType,
                WildTypeUnknown,
                NonWildType,
                NonWildTypeUnknown,
                SusceptibleDoseDependent,
                SusceptibleDoseDependentUnknown,
                IntermediateUnknown,
                NonSusceptibleUnknown
            }

            /// <summary>
            /// Clears and resizes the resistance, MIC, and quantitative results arrays
            /// prepares arrays for RIS analyses, CumulativeRIS analyses, Trimstat and antibiotic excel summary
            /// </summary>
            /// <param name="preserveValues">keeps current data in analysis arrays but resizes</param>
            /// <param name="numDrugs">size to set the arrays to</param>
            public static void InitializeRisOnePerPatientFlags(bool preserveValues, int numDrugs)
            {
                // Arrays are sized numDrugs + 1 because the tally loop in
                // GetRISResultsFromPhenotype indexes drugs from 1, so element 0 is never written
                // there.
                if (preserveValues)
                {
                    // Array.Resize keeps existing elements up to the smaller of the old and new
                    // lengths, fills any added slots with zero, and creates a new array when the
                    // field is null; shrinking drops the trailing drugs.
                    Array.Resize(ref s_resistantFlag, numDrugs + 1);
                    Array.Resize(ref s_intermediateFlag, numDrugs + 1);
                    Array.Resize(ref s_intermediateUnkFlag, numDrugs + 1);
                    Array.Resize(ref s_susceptibleFlag, numDrugs + 1);
                    Array.Resize(ref s_unknownFlag, numDrugs + 1);
                    Array.Resize(ref s_nonSusceptibleFlag, numDrugs + 1);
                    Array.Resize(ref s_nonSusceptibleUnkFlag, numDrugs + 1);
                    Array.Resize(ref s_resistantUnkFlag, numDrugs + 1);
                    Array.Resize(ref s_susceptibleUnkFlag, numDrugs + 1);
                    Array.Resize(ref s_susceptibleDoseDependentFlag, numDrugs + 1);
                    Array.Resize(ref s_susceptibleDoseDependentUnknownFlag, numDrugs + 1);
                    Array.Resize(ref s_wildTypeFlag, numDrugs + 1);
                    Array.Resize(ref s_wildTypeUnkFlag, numDrugs + 1);
                    Array.Resize(ref s_nonWildTypeFlag, numDrugs + 1);
                    Array.Resize(ref s_nonWildTypeUnkFlag, numDrugs + 1);

                    // Count arrays accumulate across isolates, while each flag array marks that a
                    // category was seen at least once for a drug.
                    Array.Resize(ref s_resistantCount, numDrugs + 1);
                    Array.Resize(ref s_intermediateCount, numDrugs + 1);
                    Array.Resize(ref s_intermediateCountUnk, numDrugs + 1);
                    Array.Resize(ref s_susceptibleCount, numDrugs + 1);
                    Array.Resize(ref s_susceptibleDoseDependentCount, numDrugs + 1);
                    Array.Resize(ref s_susceptibleDoseDependentUnknownFlag, numDrugs + 1);
                    Array.Resize(ref s_unknownCount, numDrugs + 1);
                    Array.Resize(ref s_nonSusceptibleCount, numDrugs + 1);
                    Array.Resize(ref s_nonSusceptibleUnkCount, numDrugs + 1);
                    Array.Resize(ref s_resistantUnkCount, numDrugs + 1);
                    Array.Resize(ref s_susceptibleUnkCount, numDrugs + 1);
                    Array.Resize(ref s_wildTypeCount, numDrugs + 1);
                    Array.Resize(ref s_wildTypeUnkCount, numDrugs + 1);
                    Array.Resize(ref s_nonWildTypeCount, numDrugs + 1);
                    Array.Resize(ref s_nonWildTypeUnkCount, numDrugs + 1);

                }
                else
                {
                    // The non-preserving branch replaces every array with a fresh zero-filled one,
                    // discarding all earlier flags and counts.
                    s_resistantFlag = new int[numDrugs + 1];
                    s_intermediateFlag = new int[numDrugs + 1];
                    s_intermediateUnkFlag = new int[numDrugs + 1];
                    s_susceptibleFlag = new int[numDrugs + 1];
                    s_unknownFlag = new int[numDrugs + 1];
                    s_nonSusceptibleFlag = new int[numDrugs + 1];
                    s_nonSusceptibleUnkFlag = new int[numDrugs + 1];
                    s_resistantUnkFlag = new int[numDrugs + 1];
                    s_susceptibleUnkFlag = new int[numDrugs + 1];
                    s_susceptibleDoseDependentFlag = new int[numDrugs + 1];
                    s_susceptibleDoseDependentUnknownFlag = new int[numDrugs + 1];
                    s_wildTypeFlag = new int[numDrugs + 1];
                    s_wildTypeUnkFlag = new int[numDrugs + 1];
                    s_nonWildTypeFlag = new int[numDrugs + 1];
                    s_nonWildTypeUnkFlag = new int[numDrugs + 1];

                    s_resistantCount = new int[numDrugs + 1];
                    s_intermediateCount = new int[numDrugs + 1];
                    s_intermediateCountUnk = new int[numDrugs + 1];
                    s_susceptibleCount = new int[numDrugs + 1];
                    s_susceptibleDoseDependentCount = new int[numDrugs + 1];
                    s_susceptibleDoseDependentUnknownFlag = new int[numDrugs + 1];
                    s_unknownCount = new int[numDrugs + 1];
                    s_nonSusceptibleCount = new int[numDrugs + 1];
                    s_nonSusceptibleUnkCount = new int[numDrugs + 1];
                    s_resistantUnkCount = new int[numDrugs + 1];
                    s_susceptibleUnkCount = new int[numDrugs + 1];
                    s_wildTypeCount = new int[numDrugs + 1];
                    s_wildTypeUnkCount = new int[numDrugs + 1];
                    s_nonWildTypeCount = new int[numDrugs + 1];
                    s_nonWildTypeUnkCount = new int[numDrugs + 1];
                    // Beta-lactamase and ESBL scalars are reset only in this branch, so a
                    // preserving call leaves their running totals intact; InitializeRisStats
                    // resets the same set of fields.
                    s_betaPosFlag = 0;
                    s_betaPosCount = 0;
                    s_betaNegFlag = 0;
                    s_betaNegCount = 0;
                    s_betatot = 0;
                    s_betapos = 0f;
                    s_betaneg = 0f;
                    s_esblPosFlag = 0;
                    s_esblPosCount = 0;
                    s_esblNegFlag = 0;
                    s_esblNegCount = 0;
                    s_esbltot = 0;
                    s_esblpos = 0f;
                    s_esblneg = 0f;
                }
            }

            /// <summary>
            /// Both parameters are passed by reference but only read here; NumDrugs sets the
            /// per-drug length (NumDrugs + 1) of every rate and result array.
            /// </summary>
            public static void InitializeRisStats(ref bool PreserveValue, ref int NumDrugs)
            {
                // The quantitative-result array needs one row per histogram bar, so the larger of
                // the two configured bar counts is used; for 12 and 20 bars MaxNumRes is 20 and
                // the array gets 21 rows.
                int MaxNumRes = Globals.s_analysisOptions.NumBarsHistogram[0];
                if (Globals.s_analysisOptions.NumBarsHistogram[1] > MaxNumRes)
                {
                    MaxNumRes = Globals.s_analysisOptions.NumBarsHistogram[1];
                }

                // With PreserveValue set, existing rates, MIC ranges and quantitative results are
                // carried over into arrays sized for the new drug count instead of being cleared.
                if (PreserveValue)
                {
                    Array.Resize(ref Globals.s_numTestedByDrug, NumDrugs + 1);
                    Array.Resize(ref Globals.s_numTestedByDrugLookup, NumDrugs + 1);
                    Array.Resize(ref s_resistantRates, NumDrugs + 1);
                    Array.Resize(ref s_intermediateRates, NumDrugs + 1);
                    Array.Resize(ref s_intermediateUnknownRates, NumDrugs + 1);
                    Array.Resize(ref s_susceptibleRates, NumDrugs + 1);
                    Array.Resize(ref s_susceptibleDoseDependentRates, NumDrugs + 1);
                    Array.Resize(ref s_susceptibleDoseDependentUnknownRates, NumDrugs + 1);
                    Array.Resize(ref s_unknownRates, NumDrugs + 1);
                    Array.Resize(ref s_nonSusceptibleRates, NumDrugs + 1);
                    Array.Resize(ref s_nonSusceptibleUnknownRates, NumDrugs + 1);
                    Array.Resize(ref s_susceptibleUnknownRates, NumDrugs + 1);
                    Array.Resize(ref s_resistantUnknownRates, NumDrugs + 1);
                    Array.Resize(ref s_notTested, NumDrugs + 1);
                    Array.Resize(ref s_wildTypeRates, NumDrugs + 1);
                    Array.Resize(ref s_wildTypeUnknownRates, NumDrugs + 1);
                    Array.Resize(ref s_nonWildTypeRates, NumDrugs + 1);
                    Array.Resize(ref s_nonWildTypeUnknownRates, NumDrugs + 1);
                    Array.Resize(ref s_logmicsum, NumDrugs + 1);
                    // Array.Resize only works on one-dimensional arrays, so the two-row MIC range
                    // table is rebuilt by hand and copied row by row.
                    float[,] LastMicRange = s_micRange;
                    s_micRange = new float[2, NumDrugs + 1];
                    if (LastMicRange != null)
                    {
                        // The loop copies each row of the old row-major block into the same row of
                        // the new block, taking as many columns as both share. With 4 old drugs (5
                        // columns) and 7 new (8 columns), row 0 copies 5 values from offset 0 to 0
                        // and row 1 copies 5 values from offset 5 to offset 8.
                        for (int row = 0; row <= LastMicRange.Length / LastMicRange.GetLength(1) - 1; row++)
                            Array.Copy(LastMicRange, row * LastMicRange.GetLength(1), s_micRange, row * s_micRange.GetLength(1), Math.Min(LastMicRange.GetLength(1), s_micRange.GetLength(1)));
                    }
                    // Per-drug counts of stored quantitative results are resized in step with the
                    // result matrix below.
                    Array.Resize(ref s_numDrugQuantResults, NumDrugs + 1);
                    // When there is no matrix yet, or the row count no longer equals MaxNumRes +
                    // 1, earlier quantitative results are dropped and a fresh zeroed matrix is
                    // used; only a matching row count lets values be carried over.
                    if (s_drugQuantResults == null || s_drugQuantResults.GetLength(0) != MaxNumRes + 1)
                    {
                        s_drugQuantResults = new float[MaxNumRes + 1, NumDrugs + 1];
                    }
                    else
                    {
                        // Same row-by-row copy as for the MIC range, keeping each row's values for
                        // the drug columns that exist in both sizes.
                        float[,] LastDrugQuantResults = s_drugQuantResults;
                        s_drugQuantResults = new float[MaxNumRes + 1, NumDrugs + 1];
                        if (LastDrugQuantResults != null)
                        {
                            for (int row = 0; row <= LastDrugQuantResults.Length / LastDrugQuantResults.GetLength(1) - 1; row++)
                                Array.Copy(LastDrugQuantResults, row * LastDrugQuantResults.GetLength(1), s_drugQuantResults, row * s_drugQuantResults.GetLength(1), Math.Min(LastDrugQuantResults.GetLength(1), s_drugQuantResults.GetLength(1)));
                        }
                    }
                    // The month counts keep a fixed length of 201 regardless of the drug count.
                    Array.Resize(ref Globals.s_numIsolatesByMonth, 200 + 1);
                }
                else
                {
                    // A non-preserving call starts the beta-lactamase and ESBL totals and every
                    // per-drug statistic from zero.
                    s_betaPosFlag = 0;
                    s_betaPosCount = 0;
                    s_betaNegFlag = 0;
                    s_betaNegCount = 0;
                    s_betatot = 0;
                    s_betapos = 0f;
                    s_betaneg = 0f;
                    s_esblPosFlag = 0;
                    s_esblPosCount = 0;
                    s_esblNegFlag = 0;
                    s_esblNegCount = 0;
                    s_esbltot = 0;
                    s_esblpos = 0f;
                    s_esblneg = 0f;
                    // Tested-by-drug and lookup arrays are shared through Globals, so they are
                    // reset here along with this class's own arrays.
                    Globals.s_numTestedByDrug = new int[NumDrugs + 1];
                    Globals.s_numTestedByDrugLookup = new int[NumDrugs + 1];
                    s_resistantRates = new float[NumDrugs + 1];
                    s_intermediateRates = new float[NumDrugs + 1];
                    s_intermediateUnknownRates = new float[NumDrugs + 1];
                    s_susceptibleRates = new float[NumDrugs + 1];
                    s_susceptibleDoseDependentRates = new float[NumDrugs + 1];
                    s_susceptibleDoseDependentUnknownRates = new float[NumDrugs + 1];
                    s_unknownRates = new float[NumDrugs + 1];
                    s_nonSusceptibleRates = new float[NumDrugs + 1];
                    s_nonSusceptibleUnknownRates = new float[NumDrugs + 1];
                    s_susceptibleUnknownRates = new float[NumDrugs + 1];
                    s_resistantUnknownRates = new float[NumDrugs + 1];
                    s_notTested = new float[NumDrugs + 1];
                    s_wildTypeRates = new float[NumDrugs + 1];
                    s_wildTypeUnknownRates = new float[NumDrugs + 1];
                    s_nonWildTypeRates = new float[NumDrugs + 1];
                    s_nonWildTypeUnknownRates = new float[NumDrugs + 1];
                    s_logmicsum = new float[NumDrugs + 1];
                    s_micRange = new float[2, NumDrugs + 1];
                    s_numDrugQuantResults = new int[NumDrugs + 1];
                    // Rows hold up to MaxNumRes + 1 quantitative results and columns index drugs,
                    // matching the preserving branch.
                    s_drugQuantResults = new float[MaxNumRes + 1, NumDrugs + 1];
                    // Reallocated at the same fixed size of 201 used in the preserving branch.
                    Globals.s_numIsolatesByMonth = new int[200 + 1];
                }
            }
            /// <summary>
            /// Tallies the RIS results of the current episode, either as one summarized result or
            /// once per distinct phenotype, depending on the analysis options.
            /// </summary>
            public static void RisInSummarizeEpisodePhenotype()
            {
                int j;
                string[] tempBuildRecord = Array.Empty<string>();
                bool[] aPhenotypeIncluded = Array.Empty<bool>();
                try
                {
                    // Without phenotype definitions, or when duplicates are not grouped by time
                    // interval or phenotype, the episode is reduced to a single summary and no
                    // per-phenotype tally happens here.
                    if (!Globals.s_analysisOptions.PhenotypeDefinitionUse || Globals.s_analysisOptions.AnalysisDuplicateUnit != AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                    {
                        // Summarize single result
                        SummaryEpisodePhenotype();
                    }
                    else
                    {
                        // Determine unique phenotypes
                        if (Information.UBound(s_currentEpisodePhenotypes, 1) == 1)
                        {
                            // s_currentEpisodePhenotypes is read from index 1, so with one
                            // phenotype the unique list is built by hand with an empty slot 0 and
                            // that phenotype in slot 1, skipping the comparison routine.
                            tempBuildRecord = new string[2] { null, s_currentEpisodePhenotypes[1] };
                        }
                        else
                        {
                            // With more than one phenotype, the distinct ones are written into
                            // tempBuildRecord, which is then read from index 1 up to its upper
                            // bound.
                            DetermineUniquePhenotypes(ref s_currentEpisodePhenotypes, ref tempBuildRecord);
                        }
                        // One flag per episode phenotype records whether it has already been
                        // tallied, so a phenotype that matches several unique patterns is counted
                        // only once.
                        aPhenotypeIncluded = new bool[Information.UBound(s_currentEpisodePhenotypes, 1) + 1];
                        var loopTo = Information.UBound(tempBuildRecord, 1);
                        for (int k = 1; k <= loopTo; k++)
                        {
                            // In the adjusted first-isolate mode each unique phenotype is tallied
                            // directly and advances the organism-selection iteration counter by
                            // one.
                            if (Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.FirstIsolate_Adjusted)
                            {
                                s_iterationCountOrgSelection += 1;
                                // Passes the unique pattern itself, not the episode phenotypes
                                // that produced it.
                                GetRISResultsFromPhenotype(tempBuildRecord[k]);
                            }
                            else
                            {
                                // In every other mode each unique pattern is matched against all
                                // episode phenotypes, and the original phenotype strings are
                                // tallied instead of the pattern.
                                var loopTo1 = Information.UBound(s_currentEpisodePhenotypes, 1);
                                for (j = 1; j <= loopTo1; j++)
                                {
                                    var Same = false;
                                    var sameCodes = false;
                                    // Same and sameCodes receive extra comparison outputs, but
                                    // only the boolean result decides whether phenotype j is
                                    // tallied.
                                    if (ThisPhenotypeSame(ref s_currentEpisodePhenotypes[j], ref tempBuildRecord[k], ref Same, ref sameCodes))
                                    {
                                        // Phenotype j is counted the first time it matches any
                                        // unique pattern and skipped on later matches.
                                        if (!aPhenotypeIncluded[j])
                                        {
                                            GetRISResultsFromPhenotype(s_currentEpisodePhenotypes[j]);
                                            aPhenotypeIncluded[j] = true;
                                        }
                                    }
                                }

                                // Now construct a general pattern to compare against each time
                                s_iterationCountOrgSelection += 1;
                                // After the matching pass for pattern k, the counter is advanced
                                // and one summary is built, so the summary runs once per unique
                                // pattern.
                                SummaryEpisodePhenotype();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any exception is passed to the shared error handler, and the cancellation
                    // choice it returns is copied to the global flag that callers read.
                    bool l_UserRequestedCancellation = false;
                    modMiscellaneous.SystemErrorHandler(ex, "RisInSummarizeEpisodePhenotype", "RisAnalysisRoutines", true, ref l_UserRequestedCancellation, false);
                    Globals.s_userRequestedCancellation = l_UserRequestedCancellation;
                }
            }


            /// <summary>
            /// Get RIS results from phenotype
            /// populates resistance flag and count array for each drug
            /// </summary>
            /// <param name="theAnalysisPhenotype">phenotype string for one isolate</param>
            private static void GetRISResultsFromPhenotype(string theAnalysisPhenotype)
            {
                // i is both the character position in the phenotype string and the drug index into
                // the flag and count arrays.
                int i;
                string theValue;
                string aBetaLactResult, anESBLResult;
                int numResults;

                // The drug positions cover the lab drugs plus the additional breakpoints; with
                // upper bounds of 10 and 2 the loop reads 12 positions, so each tally array needs
                // a length of at least 13.
                numResults = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                for (i = 1; i <= numResults; i++)
                {
                    // One character is taken at position i; a phenotype shorter than i yields an
                    // empty string, which matches no category.
                    theValue = Strings.Mid(theAnalysisPhenotype, i, 1);
                    // A dash at a drug position is skipped and leaves that drug's flags and counts
                    // unchanged.
                    if (theValue != "-")
                    {
                        {
                            var withBlock = theValue;
                            // Each recognized code sets its category flag to 1 and adds one to its
                            // category count for drug i; the flags stay at 1 until a
                            // non-preserving InitializeRisOnePerPatientFlags call replaces them.
                            if (withBlock == "R")
                            {
                                s_resistantFlag[i] = 1;
                                s_resistantCount[i] += 1;
                            }
                            else if (withBlock == "I")
                            {
                                s_intermediateFlag[i] = 1;
                                s_intermediateCount[i] += 1;
                            }
                            else if (withBlock == "I?")
                            {
                                s_intermediateUnkFlag[i] = 1;
                                s_intermediateCountUnk[i] += 1;
                            }
                            else if (withBlock == "S")
                            {
                                s_susceptibleFlag[i] = 1;
                                s_susceptibleCount[i] += 1;
                            }
                            else if (withBlock == "?")
                            {
                                s_unknownFlag[i] = 1;
                                s_unknownCount[i] += 1;
                            }
                            else if (withBlock == "R?")
                            {
                                s_resistantUnkFlag[i] = 1;
                                s_resistantUnkCount[i] += 1;
                            }
                            else if (withBlock == "S?")
                            {
                                s_susceptibleUnkFlag[i] = 1;
                                s_susceptibleUnkCount[i] += 1;
                            }
                            else if (withBlock == AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent)
                            {
                                s_susceptibleDoseDependentFlag[i] = 1;
                                s_susceptibleDoseDependentCount[i] += 1;
                            }
                            else if (withBlock == AMR_Engine.Constants.InterpretationCodes.SusceptibleDoseDependent + AMR_Engine.Constants.InterpretationCodes.QuestionMark)
                            {
                                s_susceptibleDoseDependentUnknownFlag[i] = 1;
                                s_susceptibleDoseDependentUnkCount[i] += 1;
                            }
                            else if (withBlock == "NS")
                            {
                                s_nonSusceptibleFlag[i] = 1;
                                s_nonSusceptibleCount[i] += 1;
                            }
                            else if (withBlock == "NS?")
                            {
                                s_nonSusceptibleUnkFlag[i] = 1;
                                s_nonSusceptibleUnkCount[i] += 1;
                            }
                            else if (withBlock == "WT")
                            {
                                s_wildTypeFlag[i] = 1;
                                s_wildTypeCount[i] += 1;
                            }
                            else if (withBlock == "WT?")
                            {
                                s_wildTypeUnkFlag[i] = 1;
                                s_wildTypeUnkCount[i] += 1;
                            }
                            else if (withBlock == "NWT")
                            {
                                s_nonWildTypeFlag[i] = 1;
                                s_nonWildTypeCount[i] += 1;
                            }
                            else if (withBlock == "NWT?")
                            {
                                s_nonWildTypeUnkFlag[i] = 1;
                                s_nonWildTypeUnkCount[i] += 1;
                            }
                            else
                            {
                                // Any other value stops the tally with an exception, which
                                // RisInSummarizeEpisodePhenotype routes to the error handler;
                                // counts already added for earlier positions stay in place.
                                throw new ArgumentException(string.Format("Unknown antibiotic interpretation: '{0}'", theValue));
                            }
                        }
                    }
                }

                // The beta-lactamase result is the second-to-last character and the ESBL result is
                // the last, following the drug positions.
                aBetaLactResult = Strings.Mid(theAnalysisPhenotype, Strings.Len(theAnalysisPhenotype) - 1, 1);
                anESBLResult = Strings.Right(theAnalysisPhenotype, 1);
                // A result of x is skipped; for any other value only a plus or minus sign changes
                // the totals, and other characters fall through the switch untouched.
                if (aBetaLactResult.Trim() != "x")
                {
                    // Positive and negative results are tallied separately, each with a flag
                    // marking it was seen and a running count.
                    switch (aBetaLactResult ?? "")
                    {
                        case "+":
                            {
                                s_betaPosFlag = 1;
                                s_betaPosCount += 1;
                                break;
                            }

                        case "-":
                            {
                                s_betaNegFlag = 1;
                                s_betaNegCount += 1;
                                break;
                            }
                    }
                }

                // The ESBL result is handled the same way as the beta-lactamase result, with its
                // own flag and count fields.
                if (anESBLResult.Trim() != "x")
                {
                    switch (anESBLResult ?? "")
                    {
                        case "+":
                            {
                                s_esblPosFlag = 1;
                                s_esblPosCount += 1;
                                break;
                            }

                        case "-":
                            {
                                s_esblNegFlag = 1;
                                s_esblNegCount += 1;
                                break;
                            }
                    }
                }
            }


            /// <summary>
            /// Setup RIS and Susceptibility summary - Trimstat Mode
            /// while summarizing anti-microbial tested RIS, resistance and MIC distributions
            /// </summary>
            /// <param name="l_NumberOfSuscAntibiotics"></param>
            public static void SetupRisAndSuscSummary(ref int l_NumberOfSuscAntibiotics)
            {
                // Builds the output table definition for a susceptibility summary or an RIS study
                // and creates it in the session SQLite file, so rows can be written there before
                // export.
                string OutputTempIsolateTableName;
                int ProfileDrugsTotalCurrent;
                string ProfileDrugList;
                DateTime dtThisOutputRecordMinTime;
                DateTime dtThisOutputRecordMaxTime;

                // Setup susceptibility/RIS percentages
                // we need to store east antibiotic table def in its own table def database table record
                // this circumvents using a temporary file
                if (Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary)
                {
                    // The base name is passed by reference along with the file and organism
                    // iteration numbers to form the table name used for this pass.
                    OutputTempIsolateTableName = "SUSC";
                    s_multiSuscTableName = AdjustOutputRecordsetName(ref OutputTempIsolateTableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                    ProfileDrugsTotalCurrent = 0;
                    ProfileDrugList = "";
                    // Both time bounds start at the minimum DateTime value before
                    // DefineOutputDataFields receives them by reference.
                    dtThisOutputRecordMinTime = DateTime.Parse("0001-01-01"); // min time
                    dtThisOutputRecordMaxTime = DateTime.Parse("0001-01-01"); // max time

                    // The field lists, headings and antibiotic count are passed by reference, so
                    // the values used afterwards are whatever this call leaves in them.
                    modReports.DefineOutputDataFields(ref s_multiSuscTableName, ref m1_AnalysisLabDataFields,
                            ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo,
                            ref m1_SummaryColumnHeadings, ref l_NumberOfSuscAntibiotics, ref m1_ProfileDrugsTotalCurrent,
                            ref ProfileDrugsTotalCurrent, ref ProfileDrugList, ref dtThisOutputRecordMinTime, ref dtThisOutputRecordMaxTime, additionalColumns: true);
                    // Only the susceptibility branch copies the antibiotic count into the
                    // analysis-wide totals; the RIS branch leaves them as they were.
                    s_numAnalysisAntibiotics = l_NumberOfSuscAntibiotics;
                    s_numAnalysisAntibioticsTruncated = l_NumberOfSuscAntibiotics;
                    // The table is created from the field list while it still holds the row index
                    // field, so the stored table includes that column.
                    SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, s_multiSuscTableName, m1_OutputFileFields);

                    // remove the row index field
                    m1_OutputFileFields = modAnalysisRoutines.RemoveRowIndexField(m1_OutputFileFields);
                    // After creation the row index field is removed from both in-memory lists, so
                    // later code that uses these lists does not include it.
                    m1_OutputFileFieldsOtherInfo = modAnalysisRoutines.RemoveRowIndexFieldOtherInfo(m1_OutputFileFieldsOtherInfo);
                }

                // For RIS we need to store them in the database, otherwise we get a buffer overflow copying into the excel spreadsheet
                // similar to susc analyses, this is so we can fill holes
                // although RIS does not have to worry about filling holes
                if (Globals.Analysis.Study == AnalysisStudyTypes.RIS)
                {
                    // Same setup as the susceptibility branch, but under its own table name field
                    // and without updating the analysis antibiotic totals.
                    OutputTempIsolateTableName = "RIS";
                    s_multiRisTableName = AdjustOutputRecordsetName(ref OutputTempIsolateTableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                    ProfileDrugsTotalCurrent = 0;
                    ProfileDrugList = "";
                    dtThisOutputRecordMinTime = DateTime.Parse("0001-01-01"); // min time
                    dtThisOutputRecordMaxTime = DateTime.Parse("0001-01-01"); // max time
                    modReports.DefineOutputDataFields(ref s_multiRisTableName, ref m1_AnalysisLabDataFields,
                        ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo,
                        ref m1_SummaryColumnHeadings, ref l_NumberOfSuscAntibiotics, ref m1_ProfileDrugsTotalCurrent,
                        ref ProfileDrugsTotalCurrent, ref ProfileDrugList, ref dtThisOutputRecordMinTime, ref dtThisOutputRecordMaxTime, additionalColumns: true);
                    // Created in the same session SQLite file as the susceptibility table, before
                    // the row index field is removed.
                    SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, s_multiRisTableName, m1_OutputFileFields);

                    // remove the row index field
                    m1_OutputFileFields = modAnalysisRoutines.RemoveRowIndexField(m1_OutputFileFields);
                    // As in the susceptibility branch, the field list and its extra info are kept
                    // in step by removing the row index entry from both.
                    m1_OutputFileFieldsOtherInfo = modAnalysisRoutines.RemoveRowIndexFieldOtherInfo(m1_OutputFileFieldsOtherInfo);
                }
            }
        }
    }
}
