/*
 * Sets up, fills and reads per-drug counters for an antibiotic result summary, and creates the
 * output tables for the RIS and susceptibility-summary studies. InitializeRisOnePerPatientFlags
 * and InitializeRisStats size the shared static flag, count and rate arrays, either fresh or
 * preserving the old contents. RisInSummarizeEpisodePhenotype then walks an episode's phenotypes
 * through GetRISResultsFromPhenotype, which turns each phenotype string into per-drug flags and
 * counts plus beta-lactamase and ESBL tallies. The confidence-interval helpers combine the
 * computed rates with the number tested and pass them to CalculateConfidenceInterval. All of these
 * methods share module-level static state, so the initializers must run before any tallying.
 */
using System;
using System.Linq;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Spreadsheet;
using AMRIE.Library;
using static AMRIE.Library.Constants;
using TorroTec;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        internal partial class RisAnalysisRoutines
        {
            #region Enumerations

            /// <summary>
            /// Named slots for the interpretation categories; Tested is 0, Resistant is 1 and each
            /// later member counts up by one, so NonSusceptibleUnknown is 16.
            /// </summary>
            private enum RIS_InterpretationIndexes
            {
                Tested = 0,
                Resistant = 1,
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
                NonSusceptibleUnknown,
            }

            #endregion

            #region Public Procedures


            /// <summary>
            /// Sizes every per-drug flag and count array to numDrugs + 1, because drugs are indexed
            /// from 1 and slot 0 is left spare. For example, numDrugs = 5 gives arrays of length 6
            /// that hold drugs 1 to 5. Pass preserveValues = true to grow or shrink the arrays and
            /// keep the existing tallies. Pass false to zero everything, including the
            /// beta-lactamase and ESBL scalars.
            /// </summary>
            public static void InitializeRisOnePerPatientFlags(bool preserveValues, int numDrugs)
            {
                // Array.Resize keeps the first min(old, new) elements and zero-fills any new
                // slots. A null array becomes a fresh zeroed array of the new length.
                if (preserveValues)
                {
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
                    // Allocating new int arrays zeroes every flag and count. This is the only
                    // place in this code where the flags set by GetRISResultsFromPhenotype go back
                    // to 0.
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


                    // The beta-lactamase and ESBL scalars are reset only in this branch. A
                    // preserving call leaves their running totals untouched.
                    s_betaPosFlag = 0;
                    s_betaPosCount = 0;
                    s_betaNegFlag = 0;
                    s_betaNegCount = 0;
                    s_betatot = 0;
                    s_betapos = 0;
                    s_betaneg = 0;
                    s_esblPosFlag = 0;
                    s_esblPosCount = 0;
                    s_esblNegFlag = 0;
                    s_esblNegCount = 0;
                    s_esbltot = 0;
                    s_esblpos = 0;
                    s_esblneg = 0;
                }
            }

            /// <summary>
            /// Prepares the per-drug rate arrays, the tested-by-drug totals, the MIC range and the
            /// histogram storage for NumDrugs drugs, again using 1-based drug indexes. With
            /// PreserveValue false, everything is reallocated and the beta/ESBL scalars are zeroed.
            /// With PreserveValue true, the arrays are resized and the two-dimensional arrays are
            /// copied row by row.
            /// </summary>
            public static void InitializeRisStats(ref bool PreserveValue, ref int NumDrugs)
            {
                // The histogram needs as many bins as the larger of the two configured bar counts.
                // For example, 10 and 20 give 20 bins, so s_drugQuantResults gets 21 rows.
                int histogramMaxBins = Globals.s_analysisOptions.NumBarsHistogram[0];

                if (Globals.s_analysisOptions.NumBarsHistogram[1] > histogramMaxBins)
                    histogramMaxBins = Globals.s_analysisOptions.NumBarsHistogram[1];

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
                    // Array.Resize cannot handle a two-dimensional array, so the old [2, n] array
                    // is kept aside while a new one sized for NumDrugs is allocated.
                    float[,] _argTempArray = s_micRange;
                    s_micRange = new float[2, NumDrugs + 1];
                    // preserve any existing values
                    if (_argTempArray != null)
                    {
                        // Length divided by GetLength(1) gives the row count, which is 2 here.
                        // Array.Copy treats both arrays as flat row-major data, so each row is
                        // copied from its own offset. For example, growing from 4 columns to 6
                        // copies old elements 0-3 to new 0-3 and old 4-7 to new 6-9. When
                        // shrinking, only the first min(old, new) columns of each row survive.
                        for (int lastIndex = 0; lastIndex <= _argTempArray.Length / _argTempArray.GetLength(1) - 1; lastIndex++)
                            Array.Copy(_argTempArray, lastIndex * _argTempArray.GetLength(1), s_micRange, lastIndex * s_micRange.GetLength(1), Math.Min(_argTempArray.GetLength(1), s_micRange.GetLength(1)));
                    }
                    // Each drug's count of quantitative results sits at the same 1-based index as
                    // its column in s_drugQuantResults.
                    Array.Resize(ref s_numDrugQuantResults, NumDrugs + 1);
                    // If the bin count changed, or nothing has been allocated yet, the histogram
                    // data is not carried over. It restarts as zeros, rows = bins + 1 and columns
                    // = drugs + 1.
                    if (s_drugQuantResults == null || s_drugQuantResults.GetLength(0) != histogramMaxBins + 1)
                    {
                        s_drugQuantResults = new float[histogramMaxBins + 1, NumDrugs + 1];
                    }
                    else
                    {
                        // The bin count is unchanged here, so the rows line up. Each row keeps its
                        // first min(old, new) drug columns, using the same flat row-by-row copy as
                        // the MIC range.
                        float[,] _argTempArray1 = s_drugQuantResults;
                        s_drugQuantResults = new float[histogramMaxBins + 1, NumDrugs + 1];
                        if (_argTempArray1 != null)
                        {
                            for (int lastIndex = 0; lastIndex <= _argTempArray1.Length / _argTempArray1.GetLength(1) - 1; lastIndex++)
                                Array.Copy(_argTempArray1, lastIndex * _argTempArray1.GetLength(1), s_drugQuantResults, lastIndex * s_drugQuantResults.GetLength(1), Math.Min(_argTempArray1.GetLength(1), s_drugQuantResults.GetLength(1)));
                        }
                    }

                    // The monthly isolate counts always have a fixed 201 slots, whatever the drug
                    // count.
                    Array.Resize(ref Globals.s_numIsolatesByMonth, 201);
                }
                else
                {
                    // A fresh start clears the running beta-lactamase and ESBL totals as well as
                    // reallocating every per-drug array below.
                    s_betaPosFlag = 0;
                    s_betaPosCount = 0;
                    s_betaNegFlag = 0;
                    s_betaNegCount = 0;
                    s_betatot = 0;
                    s_betapos = 0;
                    s_betaneg = 0;
                    s_esblPosFlag = 0;
                    s_esblPosCount = 0;
                    s_esblNegFlag = 0;
                    s_esblNegCount = 0;
                    s_esbltot = 0;
                    s_esblpos = 0;
                    s_esblneg = 0;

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
                    s_drugQuantResults = new float[histogramMaxBins + 1, NumDrugs + 1];

                    Globals.s_numIsolatesByMonth = new int[201];
                }
            }


            /// <summary>
            /// Adds the current episode's phenotypes into the per-drug tallies. It does this once
            /// per distinct phenotype when phenotype definitions are used and duplicates are
            /// grouped by time interval or phenotype. In every other case it summarizes the episode
            /// in one call. s_currentEpisodePhenotypes is read from index 1 upward.
            /// </summary>
            public static void RisInSummarizeEpisodePhenotype()
            {
                int i;
                string[] myUniquePhenotypes = Array.Empty<string>();
                string theAnalysisPhenotype = string.Empty;
                bool[] phenoMatchFlag = Array.Empty<bool>();

                try
                {

                    // When phenotype definitions are off, or the duplicate unit is not
                    // phenotype-based, the episode is summarized as a whole and no per-phenotype
                    // tallying happens here.
                    if ((!Globals.s_analysisOptions.PhenotypeDefinitionUse) || Globals.s_analysisOptions.AnalysisDuplicateUnit != AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                    {
                        SummaryEpisodePhenotype();
                    }
                    else
                    {
                        // A UBound of 1 means the episode holds a single phenotype. That phenotype
                        // is copied straight into a 1-based unique list, with slot 0 left empty,
                        // so the de-duplication routine is not needed.
                        if (Information.UBound(s_currentEpisodePhenotypes, 1) == 1)
                        {
                            myUniquePhenotypes = new string[2];
                            myUniquePhenotypes[1] = s_currentEpisodePhenotypes[1];
                        }
                        else
                        {
                            DetermineUniquePhenotypes(ref s_currentEpisodePhenotypes, ref myUniquePhenotypes);
                        }

                        // Holds one flag per episode phenotype, indexed like
                        // s_currentEpisodePhenotypes. It makes sure each phenotype is tallied
                        // under at most one unique group.
                        phenoMatchFlag = new bool[Information.UBound(s_currentEpisodePhenotypes, 1) + 1];


                        var loopTo = Information.UBound(myUniquePhenotypes, 1);
                        for (i = 1; i <= loopTo; i++) // For each unique WPC phenotype
                        {

                            // The one-per-patient option picks between two ways of tallying each
                            // unique phenotype: tally only that phenotype, or tally every matching
                            // episode phenotype.
                            var withBlock = Globals.s_analysisOptions.OnePerPatientOption;
                            // In the adjusted first-isolate mode, only the unique phenotype string
                            // itself is tallied, and the iteration counter moves on once per
                            // unique phenotype. This branch does not call SummaryEpisodePhenotype.
                            if (withBlock == AnalysisOptions.OnePerPatientOptions.FirstIsolate_Adjusted) // Only return the first isolate of the episode or patient
                            {
                                s_iterationCountOrgSelection += 1; // Flag that we are doing the second pass through this data set
                                theAnalysisPhenotype = myUniquePhenotypes[i];
                                GetRISResultsFromPhenotype(theAnalysisPhenotype);
                            }
                            else // Add in antibiotic interpretations from all of the phenotypes, standard case
                            {
                                // Look through all other phenotypes
                                var loopTo1 = Information.UBound(s_currentEpisodePhenotypes, 1);
                                // Every episode phenotype that ThisPhenotypeSame reports as
                                // matching the current unique phenotype is tallied, unless an
                                // earlier unique phenotype has already claimed it through
                                // phenoMatchFlag.
                                for (var s = 1; s <= loopTo1; s++)
                                {
                                    bool updateMissings = false;
                                    bool updateIntermediates = false;
                                    if (ThisPhenotypeSame(ref s_currentEpisodePhenotypes[s], ref myUniquePhenotypes[i], ref updateMissings, ref updateIntermediates) && ((phenoMatchFlag[s] == false)))
                                    {
                                        theAnalysisPhenotype = s_currentEpisodePhenotypes[s];
                                        GetRISResultsFromPhenotype(theAnalysisPhenotype);
                                        phenoMatchFlag[s] = true;
                                    }
                                }

                                // After the matching phenotypes have been added, the counter is
                                // advanced and the episode summary is written once for this unique
                                // phenotype.
                                s_iterationCountOrgSelection += 1; // Flag that we are doing the second pass through this data set
                                SummaryEpisodePhenotype();
                            }
                        }

                    }
                }
                catch (Exception ex)
                {
                    // Any exception, including the ArgumentException thrown for an unknown
                    // interpretation code, ends up here. The handler's resume flag becomes the
                    // cancellation flag.
                    bool argblnResume = false;
                    modMiscellaneous.SystemErrorHandler(ex, "RisInSummarizeEpisodePhenotype", "RisAnalysisRoutines", true, ref argblnResume, false);
                    Globals.s_userRequestedCancellation = argblnResume;
                }

            }

            /// <summary>
            /// Extracts results from either doing an adjusted firsts, or a standard versioon
            /// of RIS.
            /// </summary>
            /// <param name="theAnalysisPhenotype"></param>
            private static void GetRISResultsFromPhenotype(string theAnalysisPhenotype)
            {
                // Add in antibiotic interpretations
                int i, myLoopCounter;
                // Reads one phenotype string where character position i holds drug i's
                // interpretation, for i from 1 to the lab drug count plus the extra breakpoint
                // count. It sets that drug's category flag to 1 and increments its count. It then
                // reads the beta-lactamase result from the second-to-last character and the ESBL
                // result from the last character.
                string myTest;
                string myFirstChar, myTestIndicator;
                // The string is treated as having one character per lab drug, followed by one per
                // additional breakpoint. Both UBound values count 1-based arrays.
                var loopTo = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                for (i = 1; i <= loopTo; i++) // Based on the phenotype
                {
                    // Strings.Mid is 1-based, so character i lines up with drug index i in the
                    // flag and count arrays. For example, "RS-?" marks drug 1 resistant, skips
                    // drug 3 and marks drug 4 unknown.
                    myTest = Strings.Mid(theAnalysisPhenotype, i, 1); // Get the ith field of the phenotype string
                    // A "-" at a position means that drug contributes nothing and is skipped.
                    if (myTest != "-")
                    {
                        switch (myTest ?? "")
                        {
                            case var case10 when case10 == "R":
                                {
                                    // Flags only record that a category was seen, so repeated hits
                                    // stay at 1. Counts add one for every phenotype tallied.
                                    s_resistantFlag[i] = 1;
                                    s_resistantCount[i] += 1;
                                    break;
                                }
                            case var case11 when case11 == "I":
                                {
                                    s_intermediateFlag[i] = 1;
                                    s_intermediateCount[i] += 1;
                                    break;
                                }
                            case var case12 when case12 == "I?":
                                {
                                    s_intermediateUnkFlag[i] = 1;
                                    s_intermediateCountUnk[i] += 1;
                                    break;
                                }
                            case var case13 when case13 == "S":
                                {
                                    s_susceptibleFlag[i] = 1;
                                    s_susceptibleCount[i] += 1;
                                    break;
                                }
                            case var case14 when case14 == "?":
                                {
                                    s_unknownFlag[i] = 1;
                                    s_unknownCount[i] += 1;
                                    break;
                                }
                            case var case15 when case15 == "R?":
                                {
                                    s_resistantUnkFlag[i] = 1;
                                    s_resistantUnkCount[i] += 1;
                                    break;
                                }
                            case var case16 when case16 == "S?":
                                {
                                    s_susceptibleUnkFlag[i] = 1;
                                    s_susceptibleUnkCount[i] += 1;
                                    break;
                                }
                            case var case17 when case17 == (InterpretationCodes.SusceptibleDoseDependent ?? ""):
                                {
                                    s_susceptibleDoseDependentFlag[i] = 1;
                                    s_susceptibleDoseDependentCount[i] += 1;
                                    break;
                                }
                            case var case18 when case18 == InterpretationCodes.SusceptibleDoseDependent + InterpretationCodes.QuestionMark:
                                {
                                    s_susceptibleDoseDependentUnknownFlag[i] = 1;
                                    s_susceptibleDoseDependentUnkCount[i] += 1;
                                    break;
                                }
                            case var case19 when case19 == "NS":
                                {
                                    s_nonSusceptibleFlag[i] = 1;
                                    s_nonSusceptibleCount[i] += 1;
                                    break;
                                }
                            case var case20 when case20 == "NS?":
                                {
                                    s_nonSusceptibleUnkFlag[i] = 1;
                                    s_nonSusceptibleUnkCount[i] += 1;
                                    break;
                                }
                            case var case21 when case21 == "WT":
                                {
                                    s_wildTypeFlag[i] = 1;
                                    s_wildTypeCount[i] += 1;
                                    break;
                                }
                            case var case22 when case22 == "WT?":
                                {
                                    s_wildTypeUnkFlag[i] = 1;
                                    s_wildTypeUnkCount[i] += 1;
                                    break;
                                }
                            case var case23 when case23 == "NWT":
                                {
                                    s_nonWildTypeFlag[i] = 1;
                                    s_nonWildTypeCount[i] += 1;
                                    break;
                                }
                            case var case24 when case24 == "NWT?":
                                {
                                    s_nonWildTypeUnkFlag[i] = 1;
                                    s_nonWildTypeUnkCount[i] += 1;
                                    break;
                                }
                            default:
                                {
                                    // Any other code stops the tally with an exception. Flags and
                                    // counts already set for earlier drugs in this string are
                                    // kept.
                                    throw new ArgumentException($"Unknown antibiotic interpretation: '{myTest}'");
                                }
                        }
                    }
                }

                // Check the beta lac and esbl and get a count
                myFirstChar = Strings.Mid(theAnalysisPhenotype, Strings.Len(theAnalysisPhenotype) - 1, 1);
                // The final character carries the ESBL result. The character before it, held in
                // myFirstChar, carries the beta-lactamase result.
                myTestIndicator = Strings.Right(theAnalysisPhenotype, 1);
                // An "x" means the test was not done and adds nothing. Only "+" and "-" update the
                // counters, and any other character is ignored.
                if (myFirstChar.Trim() != "x")
                {
                    switch (myFirstChar ?? "")
                    {
                        case var case25 when case25 == "+":
                            {
                                s_betaPosFlag = 1;
                                s_betaPosCount += 1;
                                break;
                            }
                        case var case26 when case26 == "-":
                            {
                                s_betaNegFlag = 1;
                                s_betaNegCount += 1;
                                break;
                            }
                    }
                }

                // The ESBL character follows the same rules. For example, a phenotype ending "+-"
                // records beta-lactamase positive and ESBL negative.
                if (myTestIndicator.Trim() != "x")
                {
                    switch (myTestIndicator ?? "")
                    {
                        case var case27 when case27 == "+":
                            {
                                s_esblPosFlag = 1;
                                s_esblPosCount += 1;
                                break;
                            }
                        case var case28 when case28 == "-":
                            {
                                s_esblNegFlag = 1;
                                s_esblNegCount += 1;
                                break;
                            }
                    }
                }
            }


            /// <summary>
            /// Builds the output table for the current study type, either "SUSC" or "RIS". It names
            /// the table with the analysis-file and organism iteration numbers and defines its
            /// fields, which also fills l_NumberOfSuscAntibiotics through the ref argument. It then
            /// creates the SQLite table. The table is created with the full field list before the
            /// row-index field is stripped. The stripped lists in m1_OutputFileFields and
            /// m1_OutputFileFieldsOtherInfo are what later code sees.
            /// </summary>
            public static void SetupRisAndSuscSummary(ref int l_NumberOfSuscAntibiotics)
            {
                if (Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary) // Develop the 1-antibiotic summary table information
                {
                    string myTableName = "SUSC";
                    // The base name is passed by ref together with the iteration numbers, so the
                    // same study gets a different table name on each file or organism pass.
                    s_multiSuscTableName = AdjustOutputRecordsetName(ref myTableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                    // the rows of this table are inserted by a command made for it
                    s_multiSuscInsertCmd = null;
                    // The not-tested count and name, and the two record dates, are filled by
                    // DefineOutputDataFields through ref. They are not read again in this method.
                    int argNumDrugsNotTested = 0;
                    string argNameDrugsNotTested = "";
                    DateTime argMinimumRecordDate = DateTime.Parse("0001-01-01");
                    DateTime argMaximumRecordDate = DateTime.Parse("0001-01-01");


                    modReports.DefineOutputDataFields(ref s_multiSuscTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields
                        , ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref l_NumberOfSuscAntibiotics
                        , ref m1_ProfileDrugsTotalCurrent, ref argNumDrugsNotTested,
                        ref argNameDrugsNotTested, ref argMinimumRecordDate, ref argMaximumRecordDate, true);


                    // Only the susceptibility-summary study copies the antibiotic count into the
                    // analysis totals. It sets both the full and the truncated count to the same
                    // value.
                    s_numAnalysisAntibiotics = l_NumberOfSuscAntibiotics;
                    s_numAnalysisAntibioticsTruncated = l_NumberOfSuscAntibiotics;

                    // The table definition still includes the leading row-index column at this
                    // point, so the created table has that column.
                    SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, s_multiSuscTableName, m1_OutputFileFields);
                    // Modify m1_OutputFileFields to get rid of the FIRST field, which is the Row Index field
                    m1_OutputFileFields = RemoveRowIndexField(m1_OutputFileFields);
                    // The two field lists are trimmed together, so their entries stay aligned
                    // after the row-index field is removed.
                    m1_OutputFileFieldsOtherInfo = RemoveRowIndexFieldOtherInfo(m1_OutputFileFieldsOtherInfo);
                }
                if (Globals.Analysis.Study == AnalysisStudyTypes.RIS) // Develop the 1-antibiotic summary table information
                {
                    string myTableName = "RIS";
                    s_multiRisTableName = AdjustOutputRecordsetName(ref myTableName, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
                    int argNumDrugsNotTested1 = 0;
                    string argNameDrugsNotTested1 = "";
                    DateTime argMinimumRecordDate1 = DateTime.Parse("0001-01-01");
                    DateTime argMaximumRecordDate1 = DateTime.Parse("0001-01-01");


                    modReports.DefineOutputDataFields(ref s_multiRisTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields
                        , ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref l_NumberOfSuscAntibiotics
                        , ref m1_ProfileDrugsTotalCurrent, ref argNumDrugsNotTested1,
                        ref argNameDrugsNotTested1, ref argMinimumRecordDate1, ref argMaximumRecordDate1, true);

                    // The RIS table is created the same way, but the analysis antibiotic counts
                    // are not updated in this branch.
                    SQLite_Database.CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, s_multiRisTableName, m1_OutputFileFields);
                    // Modify m1_OutputFileFields to get rid of the FIRST field, which is the Row Index field
                    m1_OutputFileFields = RemoveRowIndexField(m1_OutputFileFields);
                    m1_OutputFileFieldsOtherInfo = RemoveRowIndexFieldOtherInfo(m1_OutputFileFieldsOtherInfo);
                }
            }


            #endregion

            #region Non Excel Procedures

            /// <summary>
            /// The resistant percentage is the resistant rate plus the resistant-unknown rate for
            /// drug a.i, paired with that drug's tested count. For example, 12.5 + 2.5 gives 15
            /// percent over the number tested.
            /// </summary>
            internal static string GetResistantConfidenceInterval(ref RisAnalysisRoutines.DrugIndexState a)
            {
                string result;
                float percRR = s_resistantRates[a.i] + s_resistantUnknownRates[a.i];
                result = CalculateConfidenceInterval(ref percRR, ref Globals.s_numTestedByDrug[a.i]);
                return result;
            }

            /// <summary>
            /// The susceptible percentage is the susceptible rate plus the susceptible-unknown rate
            /// for drug a.i, over the same tested count as the resistant interval.
            /// </summary>
            internal static string GetSusceptibleConfidenceInterval(ref RisAnalysisRoutines.DrugIndexState a)
            {
                string result;
                float percSS = s_susceptibleRates[a.i] + s_susceptibleUnknownRates[a.i];
                result = CalculateConfidenceInterval(ref percSS, ref Globals.s_numTestedByDrug[a.i]);
                return result;
            }

            /// <summary>
            /// Uses the beta-positive percentage already stored in the state. The float total is
            /// rounded to an int for the calculation and then written back through ref, so the
            /// caller's total comes back as a whole number. Math.Round rounds halves to even, so
            /// 12.5 becomes 12.
            /// </summary>
            internal static string GetBetaPositiveConfidenceInterval(ref float theBETATOT, ref RisAnalysisRoutines.BetaPositiveState a)
            {
                string result;
                float theBetaRate = (float)a.betaPercPos;
                int argtheBETATOT = Convert.ToInt32(Math.Round((double)theBETATOT));
                result = CalculateConfidenceInterval(ref theBetaRate, ref argtheBETATOT);
                theBETATOT = argtheBETATOT;
                return result;
            }

            /// <summary>
            /// The negative percentage is worked out here as negatives over total times 100. For
            /// example, 3 of 12 gives 25. As with the positive case, the rounded total is written
            /// back to the caller.
            /// </summary>
            internal static string GetBetaNegativeConfidenceInterval(ref float theBETATOT, ref RisAnalysisRoutines.NegativeCountsState a)
            {
                string result;
                float theBetaRate = (float)(a.theBETANEG / theBETATOT * 100.0);
                int argtheBETATOT = Convert.ToInt32(Math.Round((double)theBETATOT));
                result = CalculateConfidenceInterval(ref theBetaRate, ref argtheBETATOT);
                theBETATOT = argtheBETATOT;
                return result;
            }

            /// <summary>
            /// Same as the beta-positive case, using the stored ESBL-positive percentage and
            /// writing the rounded ESBL total back through ref.
            /// </summary>
            internal static string GetEsblPositiveConfidenceInterval(ref float theESBLTOT, ref RisAnalysisRoutines.EsblPositiveState a)
            {
                string result;
                float theESBLRate = (float)a.esblPercPos;
                int argtheESBLTOT = Convert.ToInt32(Math.Round((double)theESBLTOT));
                result = CalculateConfidenceInterval(ref theESBLRate, ref argtheESBLTOT);
                theESBLTOT = argtheESBLTOT;
                return result;
            }

            /// <summary>
            /// The ESBL-negative percentage is the negative count over the ESBL total times 100,
            /// and the total is rounded and written back through ref.
            /// </summary>
            internal static string GetEsblNegativeConfidenceInterval(ref float theESBLTOT, ref RisAnalysisRoutines.NegativeCountsState a)
            {
                string result;
                float theEsblRate = (float)(a.theESBLNEG / theESBLTOT * 100.0);
                int argtheESBLTOT = Convert.ToInt32(Math.Round((double)theESBLTOT));
                result = CalculateConfidenceInterval(ref theEsblRate, ref argtheESBLTOT);
                theESBLTOT = argtheESBLTOT;
                return result;
            }

            #endregion
            #region Structures

            /// <summary>
            /// Holds the beta-lactamase and ESBL negative counts as floats, so the rate divisions
            /// in the negative confidence-interval helpers are done in floating point.
            /// </summary>
            internal struct NegativeCountsState
            {
                public float theBETANEG;
                public float theESBLNEG;
            }

            /// <summary>
            /// Holds the 1-based drug index that the resistant and susceptible confidence-interval
            /// helpers use to read the rate and tested arrays.
            /// </summary>
            internal struct DrugIndexState
            {
                public int i;
            }

            /// <summary>
            /// Holds the beta-lactamase positive percentage on a 0-100 scale, as
            /// CalculateConfidenceInterval is given it.
            /// </summary>
            internal struct BetaPositiveState
            {
                public double betaPercPos;
            }
            /// <summary>
            /// Holds the ESBL positive percentage on the same 0-100 scale as the beta-lactamase
            /// one.
            /// </summary>
            internal struct EsblPositiveState
            {
                public double esblPercPos;
            }

            #endregion
        }
    }
}
