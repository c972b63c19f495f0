/*
 * Tallies one isolate's susceptibility results into shared per-drug counters, selected by global
 * analysis options. RisIn walks the lab drugs and then, unless the export is running or the
 * results go under the lab drugs (ResultsUnderLabDrugs), the additional-breakpoint entries. For each one it sorts the interpretation into a category counter
 * and adds any measured value to a histogram. It then records the isolate's beta-lactamase, ESBL
 * and specimen-month data. During the export, for pneumococci with no penicillin result, oxacillin
 * categories are copied into the penicillin column. All results go into static arrays indexed by
 * the loop position, so callers must size those arrays to cover every drug position before the
 * first call.
 */
using System;
using System.Data.SQLite;

using Microsoft.VisualBasic;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class RisAnalysisRoutines
        {
            /// <summary>
            /// Reads from inputReader only to get the phenotype, beta-lactamase, ESBL and specimen
            /// date fields, so the reader must already be on the current isolate's row. Drug
            /// results come from Globals.s_analysisCurrentLabDrugs and
            /// s_analysisCurrentDrugAdditionalBreakpoints, which must already hold this isolate.
            /// </summary>
            public static void RisIn(SQLiteDataReader inputReader)
            {
                // Any exception, including an unrecognised interpretation code, is passed to the
                // shared error handler. Counters already updated for earlier drugs of this isolate
                // keep those updates.
                try
                {
                    // Histogram bucket for zone diameters, which are first clamped to the top bar.
                    int zoneValue;
                    // Histogram row index, shared by both test-method branches. It is declared
                    // outside the loop, so it carries its value from one drug to the next.
                    int count = 0;
                    int month;
                    string betaData = string.Empty;
                    string extData = string.Empty;
                    // Position within the additional-breakpoint array. It is 0 for lab drugs, and
                    // for additional entries it is the loop index minus the lab drug count.
                    int additionalIndex;
                    // Slot in s_currentEpisodePhenotypes reserved for this isolate. It is only
                    // used when phenotype-based duplicate handling is on.
                    int phenotypeIndex = 0;
                    float testResultValue;
                    string testInterpretation;
                    int testMethodCode;
                    string testDrugCode;
                    RIS_InterpretationIndexes interpretationIndex;
                    // Loop position of the first drug coded PEN. It stays 0 if there is none, and
                    // that blocks the oxacillin-to-penicillin transfer at the end.
                    int penIndex = 0;
                    // Element 0 marks that any OXA interpretation was tallied. The other elements
                    // are indexed by the RIS_InterpretationIndexes value that was found. Only
                    // element 0 is read afterwards.
                    bool[] oxaInterpretationsFound = new bool[13];
                    bool[] penInterpretationsFound = new bool[13];
                    // Grows the episode phenotype array by one slot before the drug loop. For
                    // example, if UBound is 4, the new length is 6, so UBound becomes 5 and
                    // phenotypeIndex is 5. The slot is filled after tallying, and the method then
                    // returns early.
                    if (Globals.s_analysisOptions.PhenotypeDefinitionUse && Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                    {
                        Array.Resize(ref s_currentEpisodePhenotypes, Information.UBound(s_currentEpisodePhenotypes, 1) + 1 + 1);
                        phenotypeIndex = Information.UBound(s_currentEpisodePhenotypes, 1);
                    }
                    // Per-isolate oxacillin category counts, collected only for pneumococci during
                    // the export. They are added to the penicillin column at the end if penicillin
                    // itself was not interpreted.
                    int oxaResistant = 0;
                    int oxaResistantUnknown = 0;
                    int oxaNonSusceptible = 0;
                    int oxaNonSusceptibleUnknown = 0;
                    int oxaIntermediate = 0;
                    int oxaSusceptible = 0;
                    int oxaSusceptibleUnknown = 0;
                    int oxaUnknown = 0;
                    int oxaSusceptibleDoseDependent = 0;
                    int oxaSusceptibleDoseDependentUnknown = 0;
                    int oxaIntermediateUnknown = 0;
                    testInterpretation = string.Empty;
                    testDrugCode = string.Empty;
                    // The arrays are 1-based, so UBound equals the number of lab drugs.
                    // Additional-breakpoint entries get loop positions after the lab drugs. For
                    // example, 10 lab drugs and 3 additional entries give positions 1 to 13.
                    int drugCount = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);
                    // During the export, and where each antibiotic's results go under its lab
                    // position (ResultsUnderLabDrugs), the additional breakpoints are left out, so
                    // the loop covers lab drugs only.
                    if (!Globals.s_glassExportRunning && !ResultsUnderLabDrugs)
                    {
                        drugCount += Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                    }
                    for (int l = 1; l <= drugCount; l++)
                    {
                        // Positions up to the lab drug count read the lab drug (LabDrugResult). Later
                        // positions read the matching additional-breakpoint entry. Both branches
                        // fill the same five locals, so the rest of the loop body does not care
                        // which source was used.
                        if (l <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                        {
                            additionalIndex = 0;
                            CurrentDrug reference = LabDrugResult(l);
                            testResultValue = reference.TestResultValue;
                            // The UseExpertInterpretations option chooses between the raw
                            // interpretation and the expert interpretation for every drug.
                            if (!Globals.s_analysisOptions.UseExpertInterpretations)
                            {
                                testInterpretation = reference.TestInterpretationRaw;
                            }
                            else
                            {
                                testInterpretation = reference.TestInterpretationExpert;
                            }
                            // Test method and drug code come from the lab drug definition at the
                            // entry's DrugNumber. This means an additional-breakpoint entry
                            // reports the same drug code as its base drug.
                            testMethodCode = (int)Globals.s_labDrugs[reference.DrugNumber].TestMethod;
                            testDrugCode = Globals.s_labDrugs[reference.DrugNumber].DrugCode;
                        }
                        else
                        {
                            additionalIndex = l - Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);
                            ref CurrentDrug reference2 = ref Globals.s_analysisCurrentDrugAdditionalBreakpoints[additionalIndex];
                            testResultValue = reference2.TestResultValue;
                            if (!Globals.s_analysisOptions.UseExpertInterpretations)
                            {
                                testInterpretation = reference2.TestInterpretationRaw;
                            }
                            else
                            {
                                testInterpretation = reference2.TestInterpretationExpert;
                            }
                            testMethodCode = (int)Globals.s_labDrugs[reference2.DrugNumber].TestMethod;
                            testDrugCode = Globals.s_labDrugs[reference2.DrugNumber].DrugCode;
                        }
                        // Records the first PEN position whether or not it has a result. This lets
                        // the transfer at the end target a penicillin column that was not tested.
                        if (testDrugCode == "PEN" && penIndex == 0)
                        {
                            penIndex = l;
                        }
                        // An empty or "-" interpretation counts as not tested. During the export,
                        // a pneumococcal PEN result of "?" is also treated as not tested, which
                        // leaves penInterpretationsFound unset so the oxacillin transfer can
                        // apply.
                        if (string.IsNullOrEmpty(testInterpretation) || testInterpretation == "-"
                            || (Globals.s_glassExportRunning && modAnalysisRoutines.m1_CurrentAnalysisOrg.Code == "spn" && testDrugCode == "PEN" && testInterpretation == "?"))
                        {
                            // When test methods are combined, an untested entry is counted only
                            // for lab drugs that have proxy drug numbers. Additional-breakpoint
                            // positions are never counted as untested in that mode.
                            if (!Globals.s_analysisOptions.CombineTestMethods)
                            {
                                s_notTested[l] += 1f;
                            }
                            else if (l <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) && !string.IsNullOrEmpty(s_analysisLabDrugs[l].ProxyDrugNumbers))
                            {
                                s_notTested[l] += 1f;
                            }
                        }
                        else
                        {
                            // The isolate options add to the per-position rate arrays directly, once
                            // per isolate. The four per-patient options set a per-drug flag and count
                            // in separate arrays instead.
                            switch (Globals.s_analysisOptions.OnePerPatientOption)
                            {
                                // Every option but the four that sum up each patient's results by antibiotic
                                // (SummaryEpisodePhenotype) counts the isolates selected one by one
                                case var isolateOption when isolateOption != AnalysisOptions.OnePerPatientOptions.AverageResultByAbx && isolateOption != AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx
                                    && isolateOption != AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx && isolateOption != AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
                                    {
                                        // Counted only for the clone options, so the default
                                        // branch leaves s_numTestedByDrug unchanged.
                                        Globals.s_numTestedByDrug[l]++;
                                        string text = testInterpretation ?? "";
                                        // True only while the export runs for pneumococci and the
                                        // current drug is OXA. When true, each recognised category
                                        // is also counted in the matching oxa counter, except the
                                        // wild-type categories.
                                        bool isOxaForGlass = Globals.s_glassExportRunning && modAnalysisRoutines.m1_CurrentAnalysisOrg.Code == "spn" && testDrugCode == "OXA";
                                        // Resistant, Resistant followed by the asterisk code, and
                                        // Resistant followed by the exclamation code all go into
                                        // the single resistant count.
                                        if (text == AMRIE.Library.Constants.InterpretationCodes.Resistant
                                            || text == AMRIE.Library.Constants.InterpretationCodes.Resistant + AMRIE.Library.Constants.InterpretationCodes.Asterisk
                                            || text == AMRIE.Library.Constants.InterpretationCodes.Resistant + AMRIE.Library.Constants.InterpretationCodes.ExclamationPoint)
                                        {
                                            s_resistantRates[l]++;
                                            interpretationIndex = RIS_InterpretationIndexes.Resistant;
                                            if (isOxaForGlass)
                                            {
                                                oxaResistant++;
                                            }
                                        }
                                        else
                                        {
                                            // Codes are matched exactly and case-sensitively. A
                                            // trailing "?" selects the separate Unknown variant of
                                            // each category, so "S" and "S?" are counted apart.
                                            switch (text)
                                            {
                                                case "R?":
                                                    s_resistantUnknownRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.ResistantUnknown;
                                                    if (isOxaForGlass)
                                                    {
                                                        oxaResistantUnknown++;
                                                    }
                                                    break;
                                                case "NS":
                                                    s_nonSusceptibleRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.NonSusceptible;
                                                    if (isOxaForGlass)
                                                    {
                                                        oxaNonSusceptible++;
                                                    }
                                                    break;
                                                case "NS?":
                                                    s_nonSusceptibleUnknownRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.NonSusceptibleUnknown;
                                                    if (isOxaForGlass)
                                                    {
                                                        oxaNonSusceptibleUnknown++;
                                                    }
                                                    break;
                                                case "I":
                                                    s_intermediateRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.Intermediate;
                                                    if (isOxaForGlass)
                                                    {
                                                        oxaIntermediate++;
                                                    }
                                                    break;
                                                case "I?":
                                                    s_intermediateUnknownRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.IntermediateUnknown;
                                                    if (isOxaForGlass)
                                                    {
                                                        oxaIntermediateUnknown++;
                                                    }
                                                    break;
                                                case "S":
                                                    s_susceptibleRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.Susceptible;
                                                    if (isOxaForGlass)
                                                    {
                                                        oxaSusceptible++;
                                                    }
                                                    break;
                                                case "S?":
                                                    s_susceptibleUnknownRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.SusceptibleUnknown;
                                                    if (isOxaForGlass)
                                                    {
                                                        oxaSusceptibleUnknown++;
                                                    }
                                                    break;
                                                case "?":
                                                    s_unknownRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.Unknown;
                                                    if (isOxaForGlass)
                                                    {
                                                        oxaUnknown++;
                                                    }
                                                    break;
                                                // Wild-type and non-wild-type results are tallied
                                                // for the drug but have no oxa counterpart. For that
                                                // reason they are never carried into the penicillin
                                                // column.
                                                case "WT":
                                                    s_wildTypeRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.WildType;
                                                    break;
                                                case "WT?":
                                                    s_wildTypeUnknownRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.WildTypeUnknown;
                                                    break;
                                                case "NWT":
                                                    s_nonWildTypeRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.NonWildType;
                                                    break;
                                                case "NWT?":
                                                    s_nonWildTypeUnknownRates[l]++;
                                                    interpretationIndex = RIS_InterpretationIndexes.NonWildTypeUnknown;
                                                    break;
                                                // The susceptible-dose-dependent codes are compared
                                                // here rather than as case labels, because they are
                                                // built from library constants. Any other value
                                                // throws, and the catch block handles it.
                                                default:
                                                    if (text == AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent)
                                                    {
                                                        s_susceptibleDoseDependentRates[l]++;
                                                        interpretationIndex = RIS_InterpretationIndexes.SusceptibleDoseDependent;
                                                        if (isOxaForGlass)
                                                        {
                                                            oxaSusceptibleDoseDependent++;
                                                        }
                                                    }
                                                    else if (text == AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent + AMRIE.Library.Constants.InterpretationCodes.QuestionMark)
                                                    {
                                                        s_susceptibleDoseDependentUnknownRates[l]++;
                                                        interpretationIndex = RIS_InterpretationIndexes.SusceptibleDoseDependentUnknown;
                                                        if (isOxaForGlass)
                                                        {
                                                            oxaSusceptibleDoseDependentUnknown++;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        throw new ArgumentOutOfRangeException(string.Format("Unknown antibiotic interpretation: '{0}'", testInterpretation));
                                                    }
                                                    break;
                                            }
                                        }
                                        // Records which interpretation categories OXA and PEN
                                        // produced during the export. Only element 0 of each array
                                        // decides the transfer at the end.
                                        if (Globals.s_glassExportRunning)
                                        {
                                            string drugCode = testDrugCode ?? "";
                                            if (drugCode == "OXA")
                                            {
                                                oxaInterpretationsFound[0] = true;
                                                oxaInterpretationsFound[(int)interpretationIndex] = true;
                                            }
                                            else if (drugCode == "PEN")
                                            {
                                                // penIndex has already been set at the top of the
                                                // loop for any PEN entry, so this assignment only
                                                // applies if that earlier check did not run first.
                                                if (penIndex == 0)
                                                {
                                                    penIndex = l;
                                                }
                                                penInterpretationsFound[0] = true;
                                                penInterpretationsFound[(int)interpretationIndex] = true;
                                            }
                                        }
                                        break;
                                    }
                                // Non-clone options: each category sets its flag to 1 and adds to
                                // its count at this drug position. These flags and counts are
                                // separate from the rate arrays, and the export bookkeeping for
                                // OXA and PEN does not happen here.
                                default:
                                    {
                                        string text = testInterpretation ?? "";
                                        if (text == AMRIE.Library.Constants.InterpretationCodes.Resistant
                                            || text == AMRIE.Library.Constants.InterpretationCodes.Resistant + AMRIE.Library.Constants.InterpretationCodes.Asterisk
                                            || text == AMRIE.Library.Constants.InterpretationCodes.Resistant + AMRIE.Library.Constants.InterpretationCodes.ExclamationPoint)
                                        {
                                            s_resistantFlag[l] = 1;
                                            s_resistantCount[l]++;
                                        }
                                        else
                                        {
                                            switch (text)
                                            {
                                                case "R?":
                                                    s_resistantUnkFlag[l] = 1;
                                                    s_resistantUnkCount[l]++;
                                                    break;
                                                case "NS":
                                                    s_nonSusceptibleFlag[l] = 1;
                                                    s_nonSusceptibleCount[l]++;
                                                    break;
                                                case "NS?":
                                                    s_nonSusceptibleUnkFlag[l] = 1;
                                                    s_nonSusceptibleUnkCount[l]++;
                                                    break;
                                                case "I":
                                                    s_intermediateFlag[l] = 1;
                                                    s_intermediateCount[l]++;
                                                    break;
                                                case "I?":
                                                    s_intermediateUnkFlag[l] = 1;
                                                    s_intermediateCountUnk[l]++;
                                                    break;
                                                case "S":
                                                    s_susceptibleFlag[l] = 1;
                                                    s_susceptibleCount[l]++;
                                                    break;
                                                case "S?":
                                                    s_susceptibleUnkFlag[l] = 1;
                                                    s_susceptibleUnkCount[l]++;
                                                    break;
                                                case "?":
                                                    s_unknownFlag[l] = 1;
                                                    s_unknownCount[l]++;
                                                    break;
                                                case "WT":
                                                    s_wildTypeFlag[l] = 1;
                                                    s_wildTypeCount[l]++;
                                                    break;
                                                case "WT?":
                                                    s_wildTypeUnkFlag[l] = 1;
                                                    s_wildTypeUnkCount[l]++;
                                                    break;
                                                case "NWT":
                                                    s_nonWildTypeFlag[l] = 1;
                                                    s_nonWildTypeCount[l]++;
                                                    break;
                                                case "NWT?":
                                                    s_nonWildTypeUnkFlag[l] = 1;
                                                    s_nonWildTypeUnkCount[l]++;
                                                    break;
                                                default:
                                                    if (text == AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent)
                                                    {
                                                        s_susceptibleDoseDependentFlag[l] = 1;
                                                        s_susceptibleDoseDependentCount[l]++;
                                                    }
                                                    else if (text == AMRIE.Library.Constants.InterpretationCodes.SusceptibleDoseDependent + AMRIE.Library.Constants.InterpretationCodes.QuestionMark)
                                                    {
                                                        s_susceptibleDoseDependentUnknownFlag[l] = 1;
                                                        s_susceptibleDoseDependentUnkCount[l]++;
                                                    }
                                                    else
                                                    {
                                                        throw new ArgumentOutOfRangeException(string.Format("Unknown antibiotic interpretation: '{0}'", testInterpretation));
                                                    }
                                                    break;
                                            }
                                        }
                                        break;
                                    }
                            }
                        }

                        // Adds to the histogram any positive measured value, whether or not an
                        // interpretation was present. This is skipped for susceptibility
                        // summaries, for BacTrack, and when test methods are combined.
                        if (testResultValue > 0f && Globals.Analysis.Study != AnalysisStudyTypes.SusceptibilitySummary && Globals.Analysis.Study != AnalysisStudyTypes.BacTrack && !Globals.s_analysisOptions.CombineTestMethods)
                        {
                            s_numDrugQuantResults[l]++;
                            // s_mic for the drug's test method selects the histogram scale. A
                            // value of 0 uses zone diameters in whole millimetres, and a value of
                            // 1 uses MICs on a half-doubling log scale.
                            switch (Globals.s_mic[testMethodCode])
                            {
                                case 0:
                                    // Zone values above the top bar are put in the last bar, and
                                    // each row is the rounded value minus 5. For example, with
                                    // NumBarsHistogram[0] = 30, a zone of 40 becomes 35 and goes
                                    // to row 30, while a zone of 20.4 goes to row 15.
                                    if (testResultValue > Globals.s_analysisOptions.NumBarsHistogram[0] + 5)
                                    {
                                        zoneValue = Globals.s_analysisOptions.NumBarsHistogram[0] + 5;
                                    }
                                    else
                                    {
                                        zoneValue = (int)Math.Round(testResultValue);
                                    }
                                    count = zoneValue - 5;
                                    break;
                                case 1:
                                    // Tracks the smallest and largest raw MIC at this position. A
                                    // stored minimum of 0 is treated as unset, so the first value
                                    // always replaces it.
                                    if (testResultValue < s_micRange[0, l] || s_micRange[0, l] == 0f)
                                    {
                                        s_micRange[0, l] = testResultValue;
                                    }
                                    if (testResultValue > s_micRange[1, l])
                                    {
                                        s_micRange[1, l] = testResultValue;
                                    }
                                    // Adds log2 of the raw MIC before clamping, so the sum
                                    // reflects the true values while the histogram uses the
                                    // clamped ones.
                                    s_logmicsum[l] = (float)(s_logmicsum[l] + Math.Log(testResultValue) / Math.Log(2.0));
                                    ref AnalysisOptions analysisOptions = ref Globals.s_analysisOptions;
                                    // Clamps the MIC to the range from LowMicValue/2 to
                                    // HighMicValue*2. This puts values beyond the configured range
                                    // into one edge bucket at each end.
                                    if (testResultValue > analysisOptions.HighMicValue * 2f)
                                    {
                                        testResultValue = analysisOptions.HighMicValue * 2f;
                                    }
                                    if (testResultValue < analysisOptions.LowMicValue / 2f)
                                    {
                                        testResultValue = analysisOptions.LowMicValue / 2f;
                                    }
                                    // Uses two rows per doubling, offset by 3. For example, with
                                    // LowMicValue = 0.25 a MIC of 1 gives round(2*log2(4)) + 3 =
                                    // 7, and the clamped minimum 0.125 gives -2 + 3 = 1. The floor
                                    // at 0 guards the row index.
                                    count = (short)Math.Round(Math.Log(testResultValue / Globals.s_analysisOptions.LowMicValue) / Math.Log(2.0) * 2.0) + 3;
                                    if (count < 0)
                                    {
                                        count = 0;
                                    }
                                    break;
                            }

                            // Rows are histogram buckets and columns are drug positions. The value
                            // of count comes from whichever scale branch ran.
                            s_drugQuantResults[count, l] += 1f;
                        }
                        // For BacTrack the loop stops after the last lab drug, so
                        // additional-breakpoint positions are skipped even when they were included
                        // in drugCount.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack && l == Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                        {
                            break;
                        }
                    }

                    // In phenotype-based duplicate mode, the phenotype is stored and the method
                    // returns. This skips beta-lactamase, ESBL, month and oxacillin-transfer
                    // processing for this isolate.
                    if (Globals.s_analysisOptions.PhenotypeDefinitionUse && Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                    {
                        s_currentEpisodePhenotypes[phenotypeIndex] = MakeResistancePhenotype(inputReader);
                        return;
                    }
                    // Month stays 0 if there is no specimen date field or the date is empty.
                    // BacTrack therefore counts undated isolates in bucket 0 and dated ones in
                    // buckets 1 to 12.
                    if (Globals.Analysis.Study == AnalysisStudyTypes.RIS || Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                    {
                        month = 0;
                        betaData = string.Empty;
                        // Both field values are trimmed before matching, so " + " counts as
                        // positive.
                        betaData = GetDataFieldText(s_labFieldsFieldNumber.BetaLactamase, inputReader).Trim();
                        extData = GetDataFieldText(s_labFieldsFieldNumber.ESBL, inputReader).Trim();
                        if (s_labFieldsFieldNumber.SpecimenDate > 0)
                        {
                            DateTime dateTime = TorroTec.DatabaseHelper.NullSafeDate(inputReader[m1_AnalysisLabDataFields[s_labFieldsFieldNumber.SpecimenDate].dbName]);
                            if (dateTime != DateTime.MinValue)
                            {
                                month = dateTime.Month;
                            }
                        }
                        if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack && month >= 0 && month <= 12)
                        {
                            Globals.s_numIsolatesByMonth[month]++;
                        }
                    }
                    // Only exactly "+" or "-" is counted. Any other beta-lactamase or ESBL value
                    // is ignored. The isolate options add to the totals directly, as in the drug
                    // loop, and other options set flags and counts.
                    if (Globals.Analysis.Study == AnalysisStudyTypes.RIS || Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                    {
                        switch (Globals.s_analysisOptions.OnePerPatientOption)
                        {
                            // Every option but the four that sum up each patient's results by antibiotic
                            // (SummaryEpisodePhenotype) counts the isolates selected one by one
                            case var isolateOption when isolateOption != AnalysisOptions.OnePerPatientOptions.AverageResultByAbx && isolateOption != AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx
                                && isolateOption != AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx && isolateOption != AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
                                {
                                    string text2 = betaData ?? "";
                                    switch (text2)
                                    {
                                        case "+":
                                            s_betapos++;
                                            break;
                                        case "-":
                                            s_betaneg++;
                                            break;
                                    }
                                    string text3 = extData ?? "";
                                    switch (text3)
                                    {
                                        case "+":
                                            s_esblpos++;
                                            break;
                                        case "-":
                                            s_esblneg++;
                                            break;
                                    }
                                    break;
                                }
                            default:
                                {
                                    string text = betaData ?? "";
                                    switch (text)
                                    {
                                        case "+":
                                            s_betaPosFlag = 1;
                                            s_betaPosCount++;
                                            break;
                                        case "-":
                                            s_betaNegFlag = 1;
                                            s_betaNegCount++;
                                            break;
                                    }
                                    string text2 = extData ?? "";
                                    switch (text2)
                                    {
                                        case "+":
                                            s_esblPosFlag = 1;
                                            s_esblPosCount++;
                                            break;
                                        case "-":
                                            s_esblNegFlag = 1;
                                            s_esblNegCount++;
                                            break;
                                    }
                                    break;
                                }
                        }
                    }
                    // Applies only to pneumococci during the export, when OXA was interpreted but
                    // PEN was not. PEN's untested count is moved to tested, and every oxa category
                    // is added to it. For example, OXA "S" with PEN "?" first adds 1 to PEN's
                    // untested count at the top of the loop. Here that 1 is removed, and PEN's
                    // tested and susceptible counts each gain 1.
                    if (Globals.s_glassExportRunning && modAnalysisRoutines.m1_CurrentAnalysisOrg.Code == "spn" && !penInterpretationsFound[0] && oxaInterpretationsFound[0] && penIndex > 0)
                    {
                        Globals.s_numTestedByDrug[penIndex]++;
                        s_notTested[penIndex]--;
                        s_resistantRates[penIndex] += oxaResistant;
                        s_resistantUnknownRates[penIndex] += oxaResistantUnknown;
                        s_nonSusceptibleRates[penIndex] += oxaNonSusceptible;
                        s_nonSusceptibleUnknownRates[penIndex] += oxaNonSusceptibleUnknown;
                        s_intermediateRates[penIndex] += oxaIntermediate;
                        s_intermediateUnknownRates[penIndex] += oxaIntermediateUnknown;
                        s_susceptibleRates[penIndex] += oxaSusceptible;
                        s_susceptibleUnknownRates[penIndex] += oxaSusceptibleUnknown;
                        s_unknownRates[penIndex] += oxaUnknown;
                        s_susceptibleDoseDependentRates[penIndex] += oxaSusceptibleDoseDependent;
                        s_susceptibleDoseDependentUnknownRates[penIndex] += oxaSusceptibleDoseDependentUnknown;
                    }
                }
                catch (Exception ex)
                {
                    // The error handler can report that the user asked to cancel. That result is
                    // stored in the global flag so the caller's loop can see it.
                    bool userRequestedCancellation = false;
                    modMiscellaneous.SystemErrorHandler(ex, "RisIn", "RisAnalysisRoutines", true, ref userRequestedCancellation);
                    Globals.s_userRequestedCancellation = userRequestedCancellation;
                }
            }
        }
    }
}
