/*
 * Helpers for the analysis module that share static state with the rest of the partial class and
 * with Globals. CheckIfSameAnalysisDataset compares the current organisms, criteria, drug
 * criteria, data files, analysis settings and module flags with snapshots held in the static
 * "Previous" fields, then overwrites those snapshots with the current values. The caller can
 * therefore reuse the previously built database only when nothing relevant changed since the
 * previous call. The remaining methods turn data-reader rows and settings into report values: a
 * summary-row label (specimen code, age group, infection origin or date bucket), a concatenated
 * resistance phenotype string, an age group, a 95% confidence interval string, and start and end
 * ages in years taken from criteria.
 */
using System;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    /// <summary>
    /// Analysis routines.
    /// </summary>
    static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Check to see if the previously generated DB file can be used again
        /// </summary>
        /// <param name="ifInitialize">If True; Reset the Previous variables to this value</param>
        /// <returns>If True; the previous DB is still valid and can be used again</returns>
        private static bool CheckIfSameAnalysisDataset(ref bool ifInitialize)
        {
            // These three locals only receive the defaults that InitializeAnalysisParameters
            // writes through its ref parameters; only the previous analysis and options are kept
            // in static fields.
            var alerts = default(AnalysisAlerts);
            var fileTypes = default(AnalysisExportFiles);
            var clusterOptions = default(ClusterAlertOptions);

            bool sameDataset;

            // The reset path always reports a different dataset. It then still reaches the
            // snapshot refresh at the end of the method, so the placeholders set here are replaced
            // by the current globals before returning.
            if (ifInitialize)
            {
                sameDataset = false;
                DataProtectionOptionsChanged = false;
                // One-element arrays give UBound 0, which is how an empty list looks here: the
                // lists are used 1-based and slot 0 is never compared.
                s_analysisOrganismsPrevious = new TorroTec.Organism[1];
                s_analysisCriteriaPrevious = new TorroTec.Criteria[1];
                s_analysisDrugCriteriaPrevious = new TorroTec.Criteria[1];
                s_analysisDataFiles = new TorroTec.FileNameInfo[1];
                s_laboratoryConfigurationFilePrevious = string.Empty;
                InitializeAnalysisParameters(ref s_analysisPrevious, ref s_analysisOptionsPrevious, ref alerts, ref fileTypes, ref clusterOptions);
                s_modifyAnalysisRecordsetInterpretationsPrevious = false;
                s_analyzeFilesSeparatelyPrevious = false;
                s_groupOrganismsPrevious = false;
                s_calculateAgeGroupRowsPrevious = false;
            }
            else
            {
                // Start by assuming the dataset matches; each later check can only clear the flag,
                // never set it back.
                sameDataset = true;
                // A pending data-protection change forces exactly one rebuild. The flag is cleared
                // here, so the next call can match again if nothing else changed.
                if (DataProtectionOptionsChanged)
                {
                    DataProtectionOptionsChanged = false;
                    sameDataset = false;
                }
                // The "?? """ on both sides makes a null configuration file name equal to an empty
                // one.
                if ((Globals.Laboratory.ConfigurationFile ?? "") != (s_laboratoryConfigurationFilePrevious ?? ""))
                    sameDataset = false;

                if (sameDataset)
                {
                    // Organisms are compared by count (UBound), then by Code from index 1 upward.
                    // Only the code is checked, so other organism fields can change without
                    // forcing a rebuild.
                    if (Information.UBound(s_analysisOrganismsPrevious, 1) != Information.UBound(Globals.s_analysisOrganisms, 1))
                        sameDataset = false;
                    else
                    {
                        int lo = 1, hi = Information.UBound(s_analysisOrganismsPrevious, 1);
                        for (int m = lo; m <= hi; m++)
                        {
                            // Null and empty codes count as equal; the first mismatch ends the
                            // loop.
                            if ((s_analysisOrganismsPrevious[m].Code ?? "") != (Globals.s_analysisOrganisms[m].Code ?? ""))
                                sameDataset = false;
                            if (!sameDataset)
                                break;
                        }
                    }
                }

                // Unlike the organism block, this block is not guarded by sameDataset. When the
                // flag is already false, the count comparison still runs and the loop stops after
                // its first element. A difference in any of the ten criteria fields below marks
                // the dataset as changed.
                if (Information.UBound(s_analysisCriteriaPrevious, 1) != Information.UBound(Globals.s_criteria, 1))
                    sameDataset = false;
                else
                {
                    int lo = 1, hi = Information.UBound(s_analysisCriteriaPrevious, 1);
                    for (int m = lo; m <= hi; m++)
                    {
                        ref TorroTec.Criteria previousCriteria = ref s_analysisCriteriaPrevious[m];
                        if (previousCriteria.AntibioticComparisonType != Globals.s_criteria[m].AntibioticComparisonType)
                            sameDataset = false;
                        if ((previousCriteria.EndAge ?? "") != (Globals.s_criteria[m].EndAge ?? ""))
                            sameDataset = false;
                        if (previousCriteria.EndDate != Globals.s_criteria[m].EndDate)
                            sameDataset = false;
                        if ((previousCriteria.EndTextRange ?? "") != (Globals.s_criteria[m].EndTextRange ?? ""))
                            sameDataset = false;
                        if (previousCriteria.ExcludeIsolate != Globals.s_criteria[m].ExcludeIsolate)
                            sameDataset = false;
                        if ((previousCriteria.StartAge ?? "") != (Globals.s_criteria[m].StartAge ?? ""))
                            sameDataset = false;
                        if (previousCriteria.StartDate != Globals.s_criteria[m].StartDate)
                            sameDataset = false;
                        if ((previousCriteria.StartTextRange ?? "") != (Globals.s_criteria[m].StartTextRange ?? ""))
                            sameDataset = false;
                        if ((previousCriteria.TextValues ?? "") != (Globals.s_criteria[m].TextValues ?? ""))
                            sameDataset = false;
                        if (previousCriteria.VariableFieldNumber != Globals.s_criteria[m].VariableFieldNumber)
                            sameDataset = false;
                        if (!sameDataset)
                            break;
                    }
                }

                // Drug criteria are compared only on comparison type, comparison value and
                // antibiotic number, index by index from 1.
                if (Information.UBound(s_analysisDrugCriteriaPrevious, 1) != Information.UBound(Globals.s_drugCriteria, 1))
                    sameDataset = false;
                else
                {
                    int lo = 1, hi = Information.UBound(s_analysisDrugCriteriaPrevious, 1);
                    for (int m = lo; m <= hi; m++)
                    {
                        ref TorroTec.Criteria previousDrugCriteria = ref s_analysisDrugCriteriaPrevious[m];
                        if (previousDrugCriteria.AntibioticComparisonType != Globals.s_drugCriteria[m].AntibioticComparisonType)
                            sameDataset = false;
                        if (previousDrugCriteria.AntibioticComparisonValue != Globals.s_drugCriteria[m].AntibioticComparisonValue)
                            sameDataset = false;
                        if (previousDrugCriteria.AntibioticNumber != Globals.s_drugCriteria[m].AntibioticNumber)
                            sameDataset = false;
                        if (!sameDataset)
                            break;
                    }
                }

                if (sameDataset)
                {
                    // Data files must match in count and in both path and file name at each
                    // position. The same files listed in a different order count as a different
                    // dataset.
                    if (Information.UBound(s_analysisDataFiles, 1) != Information.UBound(Globals.s_analysisFiles, 1))
                        sameDataset = false;
                    else
                    {
                        int lo = 1, hi = Information.UBound(s_analysisDataFiles, 1);
                        for (int m = lo; m <= hi; m++)
                        {
                            ref TorroTec.FileNameInfo previousFile = ref s_analysisDataFiles[m];
                            if ((previousFile.FilePath ?? "") != (Globals.s_analysisFiles[m].FilePath ?? ""))
                                sameDataset = false;
                            if ((previousFile.FileName ?? "") != (Globals.s_analysisFiles[m].FileName ?? ""))
                                sameDataset = false;
                            if (!sameDataset)
                                break;
                        }
                    }
                }

                if (sameDataset)
                {
                    // Seven analysis flags affect how the dataset is built; any difference forces
                    // a rebuild.
                    Analysis previousAnalysis = s_analysisPrevious;
                    if (previousAnalysis.GroupOrganismsUser != Globals.Analysis.GroupOrganismsUser)
                        sameDataset = false;
                    if (previousAnalysis.SummarizeAgeGroup != Globals.Analysis.SummarizeAgeGroup)
                        sameDataset = false;
                    if (previousAnalysis.SeparateFileUser != Globals.Analysis.SeparateFileUser)
                        sameDataset = false;
                    if (previousAnalysis.OrCriteria != Globals.Analysis.OrCriteria)
                        sameDataset = false;
                    if (previousAnalysis.ExcludeQC != Globals.Analysis.ExcludeQC)
                        sameDataset = false;
                    if (previousAnalysis.ExcludeScreening != Globals.Analysis.ExcludeScreening)
                        sameDataset = false;
                    if (previousAnalysis.LineListingIsolateAlerts != Globals.Analysis.LineListingIsolateAlerts)
                        sameDataset = false;
                }

                if (sameDataset)
                {
                    // Only these four analysis options are compared; other options in the
                    // structure do not invalidate the database.
                    AnalysisOptions previousOptions = s_analysisOptionsPrevious;
                    if (previousOptions.EncryptPatientInfo != Globals.s_analysisOptions.EncryptPatientInfo)
                        sameDataset = false;
                    if (previousOptions.OnePerPatientOption != Globals.s_analysisOptions.OnePerPatientOption)
                        sameDataset = false;
                    if (previousOptions.AnalysisDuplicateUnit != Globals.s_analysisOptions.AnalysisDuplicateUnit)
                        sameDataset = false;
                    if (previousOptions.CombineTestMethods != Globals.s_analysisOptions.CombineTestMethods)
                        sameDataset = false;
                }

                if (sameDataset)
                {
                    // These module-level switches are kept in their own Previous fields, because
                    // they are set elsewhere in the class rather than in Globals.Analysis.
                    if (s_modifyAnalysisRecordsetInterpretationsPrevious != s_modifyAnalysisRecordsetInterpretations)
                        sameDataset = false;
                    if (s_analyzeFilesSeparatelyPrevious != s_analyzeFilesSeparately)
                        sameDataset = false;
                    if (s_groupOrganismsPrevious != s_groupOrganisms)
                        sameDataset = false;
                    if (s_calculateAgeGroupRowsPrevious != s_calculateAgeGroupRows)
                        sameDataset = false;
                }
            }

            // The snapshot is refreshed whatever the result. After a call that returns false, an
            // immediate second call with no changes returns true.
            s_laboratoryConfigurationFilePrevious = Globals.Laboratory.ConfigurationFile;
            // ToArray yields new arrays, so later resizing or reassigning the global arrays does
            // not alter the stored snapshot.
            s_analysisOrganismsPrevious = Globals.s_analysisOrganisms.ToArray();
            s_analysisCriteriaPrevious = Globals.s_criteria.ToArray();
            s_analysisDrugCriteriaPrevious = Globals.s_drugCriteria.ToArray();
            s_analysisDataFiles = Globals.s_analysisFiles.ToArray();
            alerts = Globals.s_analysisAlerts;
            s_analysisPrevious = Globals.Analysis;
            s_analysisOptionsPrevious = Globals.s_analysisOptions;
            s_modifyAnalysisRecordsetInterpretationsPrevious = s_modifyAnalysisRecordsetInterpretations;
            s_analyzeFilesSeparatelyPrevious = s_analyzeFilesSeparately;
            s_groupOrganismsPrevious = s_groupOrganisms;
            s_calculateAgeGroupRowsPrevious = s_calculateAgeGroupRows;
            return sameDataset;
        }

        /// <summary>
        /// Resolves the value for a summary row. Three variables get special handling: specimen
        /// type, age and date of admission. Any other non-date variable is returned as raw text. A
        /// date variable is bucketed by theSummaryDateInterval, and a DBNull date yields an empty
        /// string.
        /// </summary>
        private static string GetAnalysisSummaryValue(SQLiteDataReader inputReader, string theSummaryVariableName, string theSummaryVariableType, string theSummaryDateInterval)
        {
            // Purpose: To do any Summary row code translations

            if ((theSummaryVariableName ?? "") == (TorroTec.CommonFields.Specimen.SpecimenType ?? ""))
            {
                // The hidden numeric specimen-type column is preferred. When it is blank, the code
                // falls back to matching the specimen text against specimen codes,
                // case-insensitively and skipping slot 0 of s_specimens.
                string specTypeNum = inputReader[TorroTec.CommonFields.Hidden.SpecimenTypeNumeric].NullSafeString();
                if (string.IsNullOrWhiteSpace(specTypeNum))
                {
                    // Try to find by code equivalence
                    string specType = inputReader[TorroTec.CommonFields.Specimen.SpecimenType].NullSafeString();
                    // The Any check guards the First call below, so First never throws for an
                    // unmatched code. An unmatched or blank code leaves specTypeNum blank.
                    if (!string.IsNullOrWhiteSpace(specType) &&
                        Globals.s_specimens.Skip(1).Any(s => (s.SpecimenCode.ToLowerInvariant() ?? "") == (specType.ToLowerInvariant() ?? "")))
                    {
                        specTypeNum = Globals.s_specimens.Skip(1).First(s => (s.SpecimenCode.ToLowerInvariant() ?? "") == (specType.ToLowerInvariant() ?? "")).SpecimenTypeNumber;
                    }
                }

                // Number "20" maps through list position 18, and "90" returns the reader's own
                // specimen text. Every other value goes through Val. For example, "7" becomes 7,
                // which gives s_specimenTypeNumberListPositions[7] and then that specimen's
                // trimmed code. A blank or non-numeric value gives Val 0 and so position 0.
                switch (specTypeNum ?? "")
                {
                    case "20":
                        return Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[18]].SpecimenCode.NullSafeString().Trim();
                    case "90":
                        return inputReader[TorroTec.CommonFields.Specimen.SpecimenType].NullSafeString().Trim();
                    default:
                        int positionOfType = Globals.s_specimenTypeNumberListPositions[(int)Math.Round(Conversion.Val(specTypeNum))];
                        return Globals.s_specimens[positionOfType].SpecimenCode.NullSafeString().Trim();
                }
            }
            else if ((theSummaryVariableName ?? "") == (TorroTec.CommonFields.Origin.Age ?? ""))
            {
                // Age is bucketed into a group label only when s_calculateAgeGroupRows is set;
                // otherwise the raw age text is used.
                return s_calculateAgeGroupRows
                       ? CalculateAgeGroup(inputReader[theSummaryVariableName].NullSafeString())
                       : inputReader[theSummaryVariableName].NullSafeString();
            }
            else if ((theSummaryVariableName ?? "") == (TorroTec.CommonFields.Location.DateOfAdmission ?? ""))
            {
                // Gathers the inputs for the infection-origin calculation. Each value is read only
                // when the lab has that field configured (field number above 0), and the dates
                // only when they parse. Any value not read stays DateTime.MinValue or empty, and
                // CalculateGLASSInfectionOrigin receives it as is. The specimen date is passed as
                // the onset date.
                var theDateOfAdmission = DateTime.MinValue;
                var theDateOfOnsetOfSymptoms = DateTime.MinValue;
                string theLocationType = string.Empty;
                string theLocationOriginInfection = string.Empty;
                if (s_labFieldsFieldNumber.DateOfAdmission > 0 && Information.IsDate(inputReader[TorroTec.CommonFields.Location.DateOfAdmission]))
                {
                    theDateOfAdmission = inputReader[TorroTec.CommonFields.Location.DateOfAdmission].NullSafeDate();
                }

                if (s_labFieldsFieldNumber.SpecimenDate > 0 && Information.IsDate(inputReader[TorroTec.CommonFields.Specimen.SpecimenDate]))
                {
                    theDateOfOnsetOfSymptoms = inputReader[TorroTec.CommonFields.Specimen.SpecimenDate].NullSafeDate();
                }

                if (s_labFieldsFieldNumber.LocationType > 0)
                {
                    theLocationType = inputReader[TorroTec.CommonFields.Location.WardType].NullSafeString();
                }

                if (s_labFieldsFieldNumber.SOLVORA_InfectionOrigin > 0)
                {
                    theLocationOriginInfection = inputReader[TorroTec.CommonFields.Location.InfectionOrigin].NullSafeString();
                }

                return CalculateGLASSInfectionOrigin(theDateOfAdmission, theDateOfOnsetOfSymptoms, theLocationType, theLocationOriginInfection);
            }
            else if ((theSummaryVariableType ?? "") != (TorroTec.FieldTypes.Date_ ?? ""))
            {
                // A variable of any type other than date is reported as its text value.
                return inputReader[theSummaryVariableName].NullSafeString();
            }
            else if (!(inputReader[theSummaryVariableName] is DBNull))
            {
                // Date buckets: "d" gives day/month/year, "w" and "q" delegate to Week and
                // Quarter, and "m" gives two-digit month and year. Any other code, including null,
                // gives the four-digit year only.
                DateTime dateVal = inputReader[theSummaryVariableName].NullSafeDate();
                switch (theSummaryDateInterval ?? "")
                {
                    case "d":
                        return dateVal.ToInvarientString("d/M/yyyy");
                    case "w":
                        return Week(dateVal);
                    case "m":
                        return dateVal.ToInvarientString("MM/yyyy");
                    case "q":
                        return Quarter(dateVal);
                    default:
                        return dateVal.ToInvarientString("yyyy");
                }
            }

            // Reached only for a date variable whose value is DBNull.
            return string.Empty;
        }

        /// <summary>
        /// Checks whether the report name identifies the MDRO/CDAD summary report.
        /// </summary>
        /// <param name="theReportName">Name of the report</param>
        /// <returns>Yes or No</returns>
        private static bool IfCalnevioReportIdentified(string theReportName)
        {
            // The upper-case invariant comparison makes the match case-insensitive, so "mdro/cdad"
            // also matches; a null or empty name returns false.
            return !string.IsNullOrEmpty(theReportName) && (theReportName.NullSafeUpperInvariant() == "MDRO/CDAD");
        }

        /// <summary>
        /// Concatenates each drug's interpretation in order: lab drugs first, then additional
        /// breakpoints. Each drug uses the raw or expert text depending on
        /// UseExpertInterpretations, and a blank entry becomes "-". The beta-lactamase and ESBL
        /// texts are appended at the end.
        /// </summary>
        private static string MakeResistancePhenotype(SQLiteDataReader inputReader)
        {
            int index;

            string resistancePhenotype = string.Empty;

            // Both arrays are 1-based, so UBound is their count and n is the combined count. Index
            // i up to the lab-drug count addresses lab drugs, and higher values address additional
            // breakpoints at i minus that count. For example, with 3 lab drugs and 2 additional
            // breakpoints, n is 5, and i = 4 and 5 read additional breakpoints 1 and 2.
            int n = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
            for (int i = 1; i <= n; i++)
            {
                // With CombineTestMethods set, the lab drugs are skipped and only the additional
                // breakpoints contribute to the phenotype.
                if (!Globals.s_analysisOptions.CombineTestMethods || i > Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                {
                    string individualResistancePhenotype;
                    if (i <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                    {
                        ref CurrentDrug labDrug = ref Globals.s_analysisCurrentLabDrugs[i];
                        individualResistancePhenotype = !Globals.s_analysisOptions.UseExpertInterpretations
                        ? labDrug.TestInterpretationRaw
                        : labDrug.TestInterpretationExpert;
                    }
                    else
                    {
                        index = i - Information.UBound(Globals.s_analysisCurrentLabDrugs, 1);
                        ref CurrentDrug additionalDrug = ref Globals.s_analysisCurrentDrugAdditionalBreakpoints[index];
                        individualResistancePhenotype = !Globals.s_analysisOptions.UseExpertInterpretations
                        ? additionalDrug.TestInterpretationRaw
                        : additionalDrug.TestInterpretationExpert;
                    }

                    if (string.IsNullOrEmpty(individualResistancePhenotype))
                    {
                        individualResistancePhenotype = "-";
                    }

                    resistancePhenotype += individualResistancePhenotype;
                }

                // For BacTrack, do not include the results of the additional breakpoints.
                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack && i == Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                    break;
            }

            // A missing beta-lactamase or ESBL value becomes "x", so two markers are always
            // appended even when the fields are absent or empty.
            string theBetaLactamase = GetDataFieldText(s_labFieldsFieldNumber.BetaLactamase, inputReader).Trim();
            string bEsbl = GetDataFieldText(s_labFieldsFieldNumber.ESBL, inputReader).Trim();
            if (string.IsNullOrEmpty(theBetaLactamase))
            {
                theBetaLactamase = "x";
            }

            if (string.IsNullOrEmpty(bEsbl))
            {
                bEsbl = "x";
            }

            return resistancePhenotype + theBetaLactamase + bEsbl;
        }

        /// <summary>
        /// Converts an age string to a group label. Val reads the leading number, the last
        /// character picks the unit, and integer division turns months, days or weeks into whole
        /// years. Example: "18m" gives 18, divided by 12 is 1, which falls in the 01-04 group.
        /// "30d" gives 30/365 = 0, which is less than one. A blank age gives Unknown.
        /// </summary>
        private static string CalculateAgeGroup(string theAge)
        {
            if (string.IsNullOrWhiteSpace(theAge))
            {
                return TorroTec.TorroTec_Resources.Resources.Unknown;
            }

            // A non-numeric age such as text with no leading digits gives Val 0, which lands in
            // the less-than-one group rather than Unknown.
            var theAgeNumber = (int)Math.Round(Conversion.Val(theAge));
            int ageDivideBy = 1;
            string ageCriteriaTimeMetric = (Strings.Right(theAge, 1).NullSafeLowerInvariant() ?? "");
            switch (ageCriteriaTimeMetric)
            {
                case "m":
                    ageDivideBy = 12;
                    break;
                case "d":
                    ageDivideBy = 365;
                    break;
                case "w":
                    ageDivideBy = 52;
                    break;
            }

            // Integer division truncates, so 23 months becomes 1 year and 51 weeks becomes 0.
            theAgeNumber /= ageDivideBy;
            switch (theAgeNumber)
            {
                case var age when age < 1:
                    {
                        return TorroTec.AgeGroups.LessThanOne;
                    }

                case var age when 1 <= age && age <= 4:
                    {
                        return TorroTec.AgeGroups._01_04;
                    }

                case var age when 5 <= age && age <= 14:
                    {
                        return TorroTec.AgeGroups._05_14;
                    }

                case var age when 15 <= age && age <= 24:
                    {
                        return TorroTec.AgeGroups._15_24;
                    }

                case var age when 25 <= age && age <= 34:
                    {
                        return TorroTec.AgeGroups._25_34;
                    }

                case var age when 35 <= age && age <= 44:
                    {
                        return TorroTec.AgeGroups._35_44;
                    }

                case var age when 45 <= age && age <= 54:
                    {
                        return TorroTec.AgeGroups._45_54;
                    }

                case var age when 55 <= age && age <= 64:
                    {
                        return TorroTec.AgeGroups._55_64;
                    }

                case var age when 65 <= age && age <= 74:
                    {
                        return TorroTec.AgeGroups._65_74;
                    }

                case var age when 75 <= age && age <= 84:
                    {
                        return TorroTec.AgeGroups._75_84;
                    }

                // Only ages of 85 and over reach this branch, because every value below 1 is
                // caught by the first case.
                default:
                    {
                        if (theAgeNumber >= 85)
                        {
                            return TorroTec.AgeGroups.EightyFiveAndOlder;
                        }

                        break;
                    }
            }

            return TorroTec.TorroTec_Resources.Resources.Unknown;
        }

        /// <summary>
        /// Computes a 95% Wilson score interval with continuity correction for a proportion given
        /// as a percent over theDenominator cases. It returns "lower-upper" in percent with one
        /// decimal. The ref parameters are only read. Worked example: 50% of 100 gives z² = 3.8416
        /// and a square-root term of sqrt(103.8316), about 10.19. Lower is (102.8416 - 19.97) /
        /// 207.68, about 39.9, and upper is (104.8416 + 19.97) / 207.68, about 60.1. The result is
        /// "39.9-60.1".
        /// </summary>
        private static string CalculateConfidenceInterval(ref float thePercent, ref int theDenominator)
        {
            int n = theDenominator;
            float alpha;
            float p = thePercent / 100.0f;
            // alpha is the complementary proportion 1 - p that the interval formulas use.
            alpha = 1.0f - p;
            // 95% confidence level (known to be 1.96)
            float z = 1.96f;

            string lower;
            // A proportion of exactly zero skips the formula and returns "0.0" as the lower bound,
            // while a computed bound that rounds to zero is shortened to "0" below.
            if (p == 0.0f)
            {
                lower = "0.0";
            }
            else
            {
                float lowerLimit = (float)((2 * n * p + Math.Pow(z, 2.0) - 1.0 - z * Math.Sqrt(Math.Pow(z, 2.0) - (2.0 + 1.0 / n) + 4f * p * (n * alpha + 1f)))
                    / (2.0 * (n + Math.Pow(z, 2.0))));
                lower = (100f * lowerLimit).ToString("0.0");
                // ToString uses the current culture, so a decimal comma is replaced to keep the
                // output in dot notation.
                lower = lower.Replace(",", ".");
                if (lower == "0.0")
                {
                    lower = "0";
                }
            }

            string upper;
            // A proportion of exactly one skips the formula and sets the upper bound to "100".
            if (p == 1.0f)
            {
                upper = "100";
            }
            else
            {
                float upperLimit = (float)((2 * n * p + Math.Pow(z, 2.0) + 1.0 + z * Math.Sqrt(Math.Pow(z, 2.0) + (2.0 - 1.0 / n) + 4f * p * (n * alpha - 1f)))
                    / (2.0 * (n + Math.Pow(z, 2.0))));
                upper = (100f * upperLimit).ToString("0.0");
                upper = upper.Replace(",", ".");
                // A computed upper bound that rounds to 100.0 is shortened to "100", matching the
                // p == 1 case.
                if (upper == "100.0")
                {
                    upper = "100";
                }
            }

            return string.Concat(lower, "-", upper);
        }

        /// <summary>
        /// Scans the criteria from index 1 and stops at the first one whose field is the Age field.
        /// That criterion's StartAge and EndAge are converted to fractional years and written to
        /// the ref outputs. If no age criterion exists, both outputs keep the values the caller
        /// passed in.
        /// </summary>
        private static void CalculateStartEndAge(ref TorroTec.Criteria[] theCriteria, ref TorroTec.DataField[] theDataFields, ref float theStartAge, ref float theEndAge)
        {
            int ageCriteriaUnitsMetric;
            string ageCriteriaTimeMetric;
            for (int criteriaIndex = 1, loopTo = Information.UBound(theCriteria, 1); criteriaIndex <= loopTo; criteriaIndex++)
            {
                bool foundCriteria = false;
                // A VariableFieldNumber of -1 marks a criterion with no field, so it is never
                // treated as the age criterion.
                if (theCriteria[criteriaIndex].VariableFieldNumber != -1)
                {
                    if ((theDataFields[theCriteria[criteriaIndex].VariableFieldNumber].dbName ?? "") == (TorroTec.CommonFields.Origin.Age ?? ""))
                    {
                        // Val takes the leading number and Math.Round makes it whole. The last
                        // character selects the unit, and unlike CalculateAgeGroup the division
                        // here is fractional: "18m" gives 1.5 years and "6m" gives 0.5.
                        ageCriteriaUnitsMetric = (int)Math.Round(Conversion.Val(theCriteria[criteriaIndex].StartAge));
                        ageCriteriaTimeMetric = (Strings.Right(theCriteria[criteriaIndex].StartAge, 1).NullSafeLowerInvariant() ?? "");
                        switch (ageCriteriaTimeMetric)
                        {
                            case "m":
                                {
                                    theStartAge = (float)(ageCriteriaUnitsMetric / 12.0d);
                                    break;
                                }

                            case "d":
                                {
                                    theStartAge = (float)(ageCriteriaUnitsMetric / 365.0d);
                                    break;
                                }

                            case "w":
                                {
                                    theStartAge = (float)(ageCriteriaUnitsMetric / 52.0d);
                                    break;
                                }

                            default:
                                {
                                    theStartAge = ageCriteriaUnitsMetric;
                                    break;
                                }
                        }

                        // EndAge follows the same unit rules as StartAge; a suffix other than m, d
                        // or w is taken as years.
                        ageCriteriaUnitsMetric = (int)Math.Round(Conversion.Val(theCriteria[criteriaIndex].EndAge));
                        ageCriteriaTimeMetric = (Strings.Right(theCriteria[criteriaIndex].EndAge, 1).NullSafeLowerInvariant() ?? "");
                        switch (ageCriteriaTimeMetric)
                        {
                            case "m":
                                {
                                    theEndAge = (float)(ageCriteriaUnitsMetric / 12.0d);
                                    break;
                                }

                            case "d":
                                {
                                    theEndAge = (float)(ageCriteriaUnitsMetric / 365.0d);
                                    break;
                                }

                            case "w":
                                {
                                    theEndAge = (float)(ageCriteriaUnitsMetric / 52.0d);
                                    break;
                                }

                            default:
                                {
                                    theEndAge = ageCriteriaUnitsMetric;
                                    break;
                                }
                        }

                        // Only the first age criterion counts; any later age criteria are ignored
                        // because the loop stops here.
                        foundCriteria = true;
                    }
                }

                if (foundCriteria)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// A plain substring test for "*". The key must not be null, because Contains is called on
        /// it as an instance.
        /// </summary>
        private static bool ContainsAsterisk(string key)
        {
            return key.Contains("*");
        }
    }
}
