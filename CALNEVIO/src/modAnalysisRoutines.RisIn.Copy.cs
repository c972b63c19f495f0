/*
 * Tallies one isolate's antibiotic test results into the analysis module's static per-drug
 * statistics arrays. RisIn walks the current lab drugs and then, unless the glass export is
 * running, the additional breakpoint entries. For each entry it reads the raw or expert
 * interpretation and, depending on the one-per-patient option, either adds to rate arrays or sets
 * per-drug flags and counts. Positive quantitative results also feed a histogram, and MIC-type
 * methods additionally update a running log2 sum and a min/max range. After the loop it either
 * stores a resistance phenotype for the current episode or records beta-lactamase, ESBL and month
 * totals; during the glass export for organism code "spn" it also carries OXA results over to PEN
 * when PEN has none.
 */
using System;
using System.Data.SQLite;
using Microsoft.VisualBasic;
using TorroTec;
using static CALNEVIO.modMiscellaneous;
using InterpretationCodes = AMR_Engine.Constants.InterpretationCodes;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal partial class RisAnalysisRoutines
        {
            /// <summary>
            /// Expects inputReader to be positioned on the current isolate's row. The reader is
            /// used only after the drug loop, for the phenotype or for the beta-lactamase, ESBL and
            /// specimen date fields. Every tally goes into static arrays indexed by drugIndex, so
            /// those arrays must already cover the combined drug range. This method only adds to
            /// them and never clears them.
            /// </summary>
            public static void RisIn(SQLiteDataReader inputReader)
            {
                // An unknown interpretation code throws further down and ends processing of this
                // isolate where it stands. Tallies already made for earlier drugs stay in place,
                // and the after-loop steps are skipped.
                try
                {
                    // dayOfYear holds the clamped, rounded test value in the non-MIC histogram
                    // branch and is not used elsewhere.
                    int dayOfYear;
                    // count is the histogram row used to index s_drugQuantResults. It is declared
                    // outside the loop, so it carries over between drugs.
                    int count = 0;
                    // month stays 0 when no usable specimen date is found, and 0 is then counted
                    // as its own bucket in s_numIsolatesByMonth.
                    int month = 0;
                    // Both stay empty in phenotype mode and outside RIS and BacTrack studies, so
                    // neither matches "+" or "-" below.
                    string betaLactamase = string.Empty;
                    string esbl = string.Empty;
                    int drugIndex;
                    // bar is 0 for lab drugs; otherwise it is the 1-based index into the
                    // additional breakpoint array.
                    int bar;
                    float testValue;
                    string testInterp;
                    int testmeth;
                    string drugcode;
                    RIS_InterpretationIndexes interpIndex;
                    // penDrugNum is the first drugIndex whose drug code is "PEN". The value 0
                    // means none was found, and that disables the OXA-to-PEN transfer at the end.
                    int penDrugNum = 0;
                    // hib_pen_drug is the slot in s_currentEpisodePhenotypes reserved for this
                    // isolate's phenotype. It stays 0 unless the phenotype mode below is active.
                    int hib_pen_drug = 0;
                    // Element 0 marks that a PEN (penIndices) or OXA (hibflu) result was seen
                    // during the glass export. The element at that result's
                    // RIS_InterpretationIndexes value is set as well.
                    bool[] penIndices = new bool[13];
                    bool[] hibflu = new bool[13];

                    if (Globals.s_analysisOptions.PhenotypeDefinitionUse && Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                    {
                        // UBound+1 is the current length, so adding one more grows the array by
                        // exactly one element. For example, an array with upper bound 3 (length 4)
                        // becomes length 5, and hib_pen_drug becomes 4, the new last slot, which
                        // is filled after the drug loop.
                        Array.Resize(ref modAnalysisRoutines.s_currentEpisodePhenotypes, Information.UBound(modAnalysisRoutines.s_currentEpisodePhenotypes, 1) + 1 + 1);
                        hib_pen_drug = Information.UBound(modAnalysisRoutines.s_currentEpisodePhenotypes, 1);
                    }

                    // These counters collect, per interpretation category, the OXA results seen
                    // for organism code "spn" during the glass export. They are added to PEN's
                    // tallies at the end only when no PEN result was recorded. The wild-type
                    // categories have no counter, so OXA WT and NWT results are not carried over.
                    short cresB = 0;
                    short cresRunk = 0;
                    short cnsusB = 0;
                    short cnsusNflu = 0;
                    short cintB = 0;
                    short cwtB = 0;
                    short cwtRunk = 0;
                    short cintNflu = 0;
                    short cnsusIunk = 0;
                    short cintRunk = 0;
                    short cintIunk = 0;

                    // Drug indexes are 1-based. Indexes up to the lab drug upper bound address
                    // s_analysisCurrentLabDrugs, and any above it address the additional
                    // breakpoint entries. For example, a lab upper bound of 10 and an additional
                    // upper bound of 3 give the range 1 to 13, where index 12 maps to additional
                    // entry 2.
                    int upperBound = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);

                    // During the glass export the additional breakpoint entries are left out, so
                    // the loop covers lab drugs only.
                    if (!Globals.s_glassExportRunning)
                    {
                        upperBound += Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                    }

                    for (drugIndex = 1; drugIndex <= upperBound; drugIndex++)
                    {
                        if (drugIndex <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                        {
                            bar = 0;
                            ref var currentLabDrug = ref Globals.s_analysisCurrentLabDrugs[drugIndex];
                            testValue = currentLabDrug.TestResultValue;
                            // UseExpertInterpretations chooses which interpretation column is
                            // tallied. The numeric test value comes from the same entry either
                            // way.
                            if (!Globals.s_analysisOptions.UseExpertInterpretations)
                            {
                                testInterp = currentLabDrug.TestInterpretationRaw;
                            }
                            else
                            {
                                testInterp = currentLabDrug.TestInterpretationExpert;
                            }
                            // Test method and drug code are looked up through the entry's
                            // DrugNumber in the global lab drug table, not through drugIndex.
                            testmeth = (int)Globals.s_labDrugs[currentLabDrug.DrugNumber].TestMethod;
                            drugcode = Globals.s_labDrugs[currentLabDrug.DrugNumber].DrugCode;
                        }
                        else
                        {
                            // This is the offset past the last lab drug. With a lab upper bound of
                            // 10, drugIndex 11 gives bar 1, the first additional entry.
                            bar = drugIndex - Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);

                            ref var currentAdditionalDrug = ref Globals.s_analysisCurrentDrugAdditionalBreakpoints[bar];
                            testValue = currentAdditionalDrug.TestResultValue;

                            if (!Globals.s_analysisOptions.UseExpertInterpretations)
                            {
                                testInterp = currentAdditionalDrug.TestInterpretationRaw;
                            }
                            else
                            {
                                testInterp = currentAdditionalDrug.TestInterpretationExpert;
                            }

                            testmeth = (int)Globals.s_labDrugs[currentAdditionalDrug.DrugNumber].TestMethod;
                            drugcode = Globals.s_labDrugs[currentAdditionalDrug.DrugNumber].DrugCode;
                        }

                        // Only the first "PEN" in the combined range is kept, so a later
                        // additional breakpoint entry for PEN does not move the target of the OXA
                        // transfer.
                        if (drugcode == "PEN" && penDrugNum == 0)
                        {
                            penDrugNum = drugIndex;
                        }

                        // Empty and "-" interpretations count as not tested. During the glass
                        // export, a PEN "?" for organism "spn" is also treated as not tested,
                        // which leaves room for the OXA fallback at the end to supply PEN's result
                        // for this isolate.
                        if (!string.IsNullOrEmpty(testInterp) && testInterp != "-"
                            && !(Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "PEN" && testInterp == "?"))
                        {
                            // The first three options count every result straight into the rate
                            // arrays. Any other option sets per-drug flags and counts instead.
                            switch (Globals.s_analysisOptions.OnePerPatientOption)
                            {
                                case AnalysisOptions.OnePerPatientOptions.SizeAlone:
                                case AnalysisOptions.OnePerPatientOptions.SequentialIsolates:
                                case AnalysisOptions.OnePerPatientOptions.EucastMentioned:
                                    // The tested count rises before the code is checked, so an
                                    // unrecognised code that throws below has already been counted
                                    // as tested.
                                    Globals.s_numTestedByDrug[drugIndex] += 1;
                                    string inputString = testInterp ?? "";
                                    // Resistant with an asterisk or exclamation point suffix
                                    // counts the same as plain resistant.
                                    if (inputString == (InterpretationCodes.Resistant ?? "")
                                        || inputString == (InterpretationCodes.Resistant + InterpretationCodes.Asterisk)
                                        || inputString == (InterpretationCodes.Resistant + InterpretationCodes.ExclamationPoint))
                                    {
                                        s_resistantRates[drugIndex] += 1;
                                        interpIndex = RIS_InterpretationIndexes.Resistant;
                                        if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                        {
                                            cresB++;
                                        }
                                    }
                                    else
                                    {
                                        // String switch cases compare exactly and
                                        // case-sensitively. A trailing "?" selects the matching
                                        // Unknown category.
                                        switch (inputString)
                                        {
                                            case "R?":
                                                s_resistantUnknownRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.ResistantUnknown;
                                                if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                {
                                                    cresRunk++;
                                                }
                                                break;
                                            case "NS":
                                                s_nonSusceptibleRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.NonSusceptible;
                                                if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                {
                                                    cnsusB++;
                                                }
                                                break;
                                            case "NS?":
                                                s_nonSusceptibleUnknownRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.NonSusceptibleUnknown;
                                                if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                {
                                                    cnsusNflu++;
                                                }
                                                break;
                                            case "I":
                                                s_intermediateRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.Intermediate;
                                                if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                {
                                                    cintB++;
                                                }
                                                break;
                                            case "I?":
                                                s_intermediateUnknownRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.IntermediateUnknown;
                                                if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                {
                                                    cintIunk++;
                                                }
                                                break;
                                            case "S":
                                                s_susceptibleRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.Susceptible;
                                                if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                {
                                                    cwtB++;
                                                }
                                                break;
                                            case "S?":
                                                s_susceptibleUnknownRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.SusceptibleUnknown;
                                                if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                {
                                                    cwtRunk++;
                                                }
                                                break;
                                            case "?":
                                                s_unknownRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.Unknown;
                                                if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                {
                                                    cintNflu++;
                                                }
                                                break;
                                            case "WT":
                                                s_wildTypeRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.WildType;
                                                break;
                                            case "WT?":
                                                s_wildTypeUnknownRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.WildTypeUnknown;
                                                break;
                                            case "NWT":
                                                s_nonWildTypeRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.NonWildType;
                                                break;
                                            case "NWT?":
                                                s_nonWildTypeUnknownRates[drugIndex] += 1;
                                                interpIndex = RIS_InterpretationIndexes.NonWildTypeUnknown;
                                                break;
                                            // The dose-dependent codes come from
                                            // InterpretationCodes members rather than literals, so
                                            // they are tested with if statements here. Any other
                                            // value throws, and the catch below ends this
                                            // isolate's processing.
                                            default:
                                                if (inputString == (InterpretationCodes.SusceptibleDoseDependent ?? ""))
                                                {
                                                    s_susceptibleDoseDependentRates[drugIndex] += 1;
                                                    interpIndex = RIS_InterpretationIndexes.SusceptibleDoseDependent;
                                                    if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                    {
                                                        cnsusIunk++;
                                                    }
                                                }
                                                else if (inputString == InterpretationCodes.SusceptibleDoseDependent + InterpretationCodes.QuestionMark)
                                                {
                                                    s_susceptibleDoseDependentUnknownRates[drugIndex] += 1;
                                                    interpIndex = RIS_InterpretationIndexes.SusceptibleDoseDependentUnknown;
                                                    if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && drugcode == "OXA")
                                                    {
                                                        cintRunk++;
                                                    }
                                                }
                                                else
                                                {
                                                    throw new ArgumentOutOfRangeException($"Unknown antibiotic interpretation: '{testInterp}'");
                                                }
                                                break;
                                        }
                                    }

                                    // Only OXA and PEN are marked, and only during the glass
                                    // export. Setting penIndices[0] here is what blocks the
                                    // OXA-to-PEN transfer at the end.
                                    if (Globals.s_glassExportRunning)
                                    {
                                        switch (drugcode ?? "")
                                        {
                                            case "OXA":
                                                hibflu[0] = true;
                                                hibflu[(int)interpIndex] = true;
                                                break;
                                            case "PEN":
                                                if (penDrugNum == 0)
                                                {
                                                    penDrugNum = drugIndex;
                                                }
                                                penIndices[0] = true;
                                                penIndices[(int)interpIndex] = true;
                                                break;
                                        }
                                    }
                                    break;
                                // For the other options each recognised code sets that drug's flag
                                // to 1 and raises its count. This branch does not touch
                                // s_numTestedByDrug, hibflu or penIndices, so hibflu[0] stays
                                // false and the OXA-to-PEN transfer cannot trigger.
                                default:
                                    string flagString = testInterp ?? "";
                                    if (flagString == (InterpretationCodes.Resistant ?? "")
                                        || flagString == (InterpretationCodes.Resistant + InterpretationCodes.Asterisk)
                                        || flagString == (InterpretationCodes.Resistant + InterpretationCodes.ExclamationPoint))
                                    {
                                        s_resistantFlag[drugIndex] = 1;
                                        s_resistantCount[drugIndex] += 1;
                                        // This break leaves the option switch, so the code switch
                                        // below is skipped for resistant results.
                                        break;
                                    }

                                    switch (flagString)
                                    {
                                        case "R?":
                                            s_resistantUnkFlag[drugIndex] = 1;
                                            s_resistantUnkCount[drugIndex] += 1;
                                            break;
                                        case "NS":
                                            s_nonSusceptibleFlag[drugIndex] = 1;
                                            s_nonSusceptibleCount[drugIndex] += 1;
                                            break;
                                        case "NS?":
                                            s_nonSusceptibleUnkFlag[drugIndex] = 1;
                                            s_nonSusceptibleUnkCount[drugIndex] += 1;
                                            break;
                                        case "I":
                                            s_intermediateFlag[drugIndex] = 1;
                                            s_intermediateCount[drugIndex] += 1;
                                            break;
                                        case "I?":
                                            s_intermediateUnkFlag[drugIndex] = 1;
                                            s_intermediateCountUnk[drugIndex] += 1;
                                            break;
                                        case "S":
                                            s_susceptibleFlag[drugIndex] = 1;
                                            s_susceptibleCount[drugIndex] += 1;
                                            break;
                                        case "S?":
                                            s_susceptibleUnkFlag[drugIndex] = 1;
                                            s_susceptibleUnkCount[drugIndex] += 1;
                                            break;
                                        case "?":
                                            s_unknownFlag[drugIndex] = 1;
                                            s_unknownCount[drugIndex] += 1;
                                            break;
                                        case "WT":
                                            s_wildTypeFlag[drugIndex] = 1;
                                            s_wildTypeCount[drugIndex] += 1;
                                            break;
                                        case "WT?":
                                            s_wildTypeUnkFlag[drugIndex] = 1;
                                            s_wildTypeUnkCount[drugIndex] += 1;
                                            break;
                                        case "NWT":
                                            s_nonWildTypeFlag[drugIndex] = 1;
                                            s_nonWildTypeCount[drugIndex] += 1;
                                            break;
                                        case "NWT?":
                                            s_nonWildTypeUnkFlag[drugIndex] = 1;
                                            s_nonWildTypeUnkCount[drugIndex] += 1;
                                            break;
                                        default:
                                            if (flagString == (InterpretationCodes.SusceptibleDoseDependent ?? ""))
                                            {
                                                s_susceptibleDoseDependentFlag[drugIndex] = 1;
                                                s_susceptibleDoseDependentCount[drugIndex] += 1;
                                            }
                                            else if (flagString == InterpretationCodes.SusceptibleDoseDependent + InterpretationCodes.QuestionMark)
                                            {
                                                s_susceptibleDoseDependentUnknownFlag[drugIndex] = 1;
                                                s_susceptibleDoseDependentUnkCount[drugIndex] += 1;
                                            }
                                            else
                                            {
                                                throw new ArgumentOutOfRangeException($"Unknown antibiotic interpretation: '{testInterp}'");
                                            }
                                            break;
                                    }
                                    break;
                            }
                        }
                        else if (!Globals.s_analysisOptions.CombineTestMethods)
                        {
                            s_notTested[drugIndex] += 1;
                        }
                        else if (drugIndex <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) && !string.IsNullOrEmpty(s_analysisLabDrugs[drugIndex].ProxyDrugNumbers))
                        {
                            s_notTested[drugIndex] += 1;
                        }

                        // Quantitative tallies need a positive value. They are skipped for the
                        // susceptibility summary and BacTrack studies, and whenever test methods
                        // are combined.
                        if (testValue > 0 && Globals.Analysis.Study != AnalysisStudyTypes.SusceptibilitySummary && Globals.Analysis.Study != AnalysisStudyTypes.BacTrack && !Globals.s_analysisOptions.CombineTestMethods)
                        {
                            s_numDrugQuantResults[drugIndex] += 1;

                            // The s_mic entry for the test method chooses how the bin is computed.
                            // Case 0 uses the value itself; case 1 uses doubling steps above
                            // LowMicValue.
                            switch (Globals.s_mic[testmeth])
                            {
                                case 0:

                                    // Values above NumBarsHistogram[0]+5 are clamped to it, and
                                    // others are rounded (Math.Round sends halves to even); the
                                    // bin is that value minus 5. With NumBarsHistogram[0] = 30, a
                                    // value of 40 clamps to 35 and gives bin 30, while 22.4 rounds
                                    // to 22 and gives bin 17.
                                    if (testValue > Globals.s_analysisOptions.NumBarsHistogram[0] + 5)
                                    {
                                        dayOfYear = Globals.s_analysisOptions.NumBarsHistogram[0] + 5;
                                    }
                                    else
                                    {
                                        dayOfYear = (int)Math.Round((double)testValue);
                                    }

                                    count = dayOfYear - 5;
                                    break;

                                case 1:

                                    // A stored minimum of 0 is treated as unset, so the first
                                    // value seen for a drug always becomes its minimum. The range
                                    // and log2 sum use the unclamped value, because clamping
                                    // happens further down.
                                    if (testValue < s_micRange[0, drugIndex] || s_micRange[0, drugIndex] == 0)
                                    {
                                        s_micRange[0, drugIndex] = testValue;
                                    }

                                    if (testValue > s_micRange[1, drugIndex])
                                    {
                                        s_micRange[1, drugIndex] = testValue;
                                    }

                                    // Log(x)/Log(2) is the base-2 logarithm; this accumulates log2
                                    // of every positive MIC value per drug.
                                    s_logmicsum[drugIndex] = (float)(s_logmicsum[drugIndex] + Math.Log(testValue) / Math.Log(2));

                                    {
                                        ref var opts = ref Globals.s_analysisOptions;
                                        {
                                            // Values are clamped to one doubling step beyond each
                                            // configured end, so off-scale results land in the
                                            // edge bins.
                                            if (testValue > opts.HighMicValue * 2f)
                                            {
                                                testValue = opts.HighMicValue * 2f;
                                            }
                                            if (testValue < opts.LowMicValue / 2f)
                                            {
                                                testValue = opts.LowMicValue / 2f;
                                            }
                                        }
                                    }
                                    // Each doubling of the value above LowMicValue moves two bins,
                                    // with an offset of 3. With LowMicValue 0.25, a value of 1
                                    // gives log2(4)=2, doubled to 4, plus 3 is bin 7. The lowest
                                    // clamped value, 0.125, gives log2(0.5)=-1, so bin 1.
                                    count = (short)Math.Round(Math.Log(testValue / Globals.s_analysisOptions.LowMicValue) / Math.Log(2) * 2) + 3;

                                    // This keeps the row index non-negative, in case rounding or a
                                    // configuration edge pushes the result below zero.
                                    if (count < 0)
                                    {
                                        count = 0;
                                    }
                                    break;
                            }

                            // The histogram is indexed bin first and drug second, and is
                            // incremented in place through the ref.
                            ref float bxs = ref s_drugQuantResults[count, drugIndex];
                            bxs += 1f;
                        }

                        // For BacTrack the loop stops after the last lab drug, so additional
                        // breakpoint entries are never processed for that study.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack && drugIndex == Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                        {
                            break;
                        }
                    }

                    // In phenotype mode, the phenotype built from the row goes into the slot
                    // reserved before the loop. The beta-lactamase, ESBL, month and OXA-to-PEN
                    // steps below are all skipped in this mode.
                    if (Globals.s_analysisOptions.PhenotypeDefinitionUse
                        && Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                    {
                        s_currentEpisodePhenotypes[hib_pen_drug] = MakeResistancePhenotype(inputReader);
                    }
                    else
                    {
                        // Only RIS and BacTrack studies read these fields; other studies leave
                        // month 0 and both strings empty.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.RIS || Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                        {
                            month = 0;
                            betaLactamase = string.Empty;
                            // get Beta Lactamase positive result
                            betaLactamase = GetDataFieldText(s_labFieldsFieldNumber.BetaLactamase, inputReader, null).Trim();

                            // get Extended Spectrum Beta Lactamase result
                            esbl = GetDataFieldText(s_labFieldsFieldNumber.ESBL, inputReader, null).Trim();

                            // A field number of 0 or less is skipped, leaving month at 0.
                            if ((s_labFieldsFieldNumber.SpecimenDate) > 0)
                            {
                                var specimenDate = DatabaseHelper.NullSafeDate(inputReader[m1_AnalysisLabDataFields[s_labFieldsFieldNumber.SpecimenDate].dbName]);
                                // A result equal to DateTime.MinValue is treated as no date.
                                if (specimenDate != DateTime.MinValue)
                                {
                                    month = specimenDate.Month;
                                }
                            }

                            if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                            {
                                // month is in 0 to 12 here; index 0 collects BacTrack isolates
                                // without a usable date.
                                if (month >= 0 && month <= 12)
                                {
                                    Globals.s_numIsolatesByMonth[month]++;
                                }
                            }
                        }

                        // This uses the same option split as the drug loop: totals for the first
                        // three options, flags plus counts otherwise. Only exact "+" and "-" after
                        // trimming are counted; other values are ignored.
                        if (Globals.Analysis.Study == AnalysisStudyTypes.RIS || Globals.Analysis.Study == AnalysisStudyTypes.BacTrack)
                        {
                            switch (Globals.s_analysisOptions.OnePerPatientOption)
                            {
                                case AnalysisOptions.OnePerPatientOptions.SizeAlone:
                                case AnalysisOptions.OnePerPatientOptions.SequentialIsolates:
                                case AnalysisOptions.OnePerPatientOptions.EucastMentioned:
                                    switch (betaLactamase ?? "")
                                    {
                                        case "+":
                                            s_betapos += 1;
                                            break;
                                        case "-":
                                            s_betaneg += 1;
                                            break;
                                    }
                                    switch (esbl ?? "")
                                    {
                                        case "+":
                                            s_esblpos += 1;
                                            break;
                                        case "-":
                                            s_esblneg += 1;
                                            break;
                                    }
                                    break;
                                default:
                                    switch (betaLactamase ?? "")
                                    {
                                        case "+":
                                            s_betaPosFlag = 1;
                                            s_betaPosCount += 1;
                                            break;
                                        case "-":
                                            s_betaNegFlag = 1;
                                            s_betaNegCount += 1;
                                            break;
                                    }
                                    switch (esbl ?? "")
                                    {
                                        case "+":
                                            s_esblPosFlag = 1;
                                            s_esblPosCount += 1;
                                            break;
                                        case "-":
                                            s_esblNegFlag = 1;
                                            s_esblNegCount += 1;
                                            break;
                                    }
                                    break;
                            }
                        }

                        // This applies only when an OXA result was recorded, no PEN result was
                        // recorded and a PEN drug exists. OXA's per-category counts are then added
                        // to PEN's rates, PEN is counted as tested, and its not-tested count is
                        // lowered by one. For example, an OXA "S" sets cwtB to 1, so PEN's
                        // susceptible rate and tested count each rise by 1. The decrement offsets
                        // the not-tested count that a missing or "?" PEN result adds when test
                        // methods are not combined.
                        if (Globals.s_glassExportRunning && m1_CurrentAnalysisOrg.Code == "spn" && !penIndices[0] && hibflu[0] && penDrugNum > 0)
                        {
                            Globals.s_numTestedByDrug[penDrugNum]++;
                            s_notTested[penDrugNum]--;
                            s_resistantRates[penDrugNum] += cresB;
                            s_resistantUnknownRates[penDrugNum] += cresRunk;
                            s_nonSusceptibleRates[penDrugNum] += cnsusB;
                            s_nonSusceptibleUnknownRates[penDrugNum] += cnsusNflu;
                            s_intermediateRates[penDrugNum] += cintB;
                            s_intermediateUnknownRates[penDrugNum] += cintIunk;
                            s_susceptibleRates[penDrugNum] += cwtB;
                            s_susceptibleUnknownRates[penDrugNum] += cwtRunk;
                            s_unknownRates[penDrugNum] += cintNflu;
                            s_susceptibleDoseDependentRates[penDrugNum] += cnsusIunk;
                            s_susceptibleDoseDependentUnknownRates[penDrugNum] += cintRunk;
                        }
                    }
                }
                catch (Exception e)
                {
                    // The handler receives the cancellation flag by reference, and its answer is
                    // stored in the global flag once the error has been handled.
                    bool userRequestedCancellation = false;
                    SystemErrorHandler(e, "RisIn", "RisAnalysisRoutines", true, ref userRequestedCancellation, false);
                    Globals.s_userRequestedCancellation = userRequestedCancellation;
                }
            }
        }
    }
}
