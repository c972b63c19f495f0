/*
 * Decides whether the previous summary can be reused and turns each isolate row read from SQLite
 * into the grouping keys the summarize analysis counts on. CheckIfSameAnalysisDataset compares the
 * current global settings, organisms, criteria, drug criteria and data files with a snapshot held
 * in static fields. It then overwrites that snapshot, so each call judges against the call before
 * it. GetAnalysisSummaryValue and MakeResistancePhenotype read the current row through the reader,
 * with CalculateAgeGroup turning raw ages into bands, while CalculateConfidenceInterval and
 * CalculateStartEndAge work from a percentage and from the criteria. Arrays are read from index 1,
 * leaving element 0 unused.
 */
using System;
using System.Data.SQLite;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TorroTec;
using CALNEVIO;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Determines if the new analysis dataset is the same as the one previously summarized.
        /// </summary>
        private static bool CheckIfSameAnalysisDataset(ref bool ifInitialize)
        {
            // With ifInitialize true the snapshot is reset and false is returned. Otherwise the
            // current settings are compared item by item with the snapshot, and true is returned
            // only when nothing differs. In both cases the snapshot is then replaced by the
            // current state, so the next call compares against this one. The ref parameter is only
            // read.
            AnalysisAlerts theAlertInformation4 = default;
            AnalysisExportFiles theAnalysisExportFiles = default;
            ClusterAlertOptions theClusterAlertOptions = default;

            bool returnValue;

            if (ifInitialize)
            {
                returnValue = false;
                DataProtectionOptionsChanged = false;
                // Single-element arrays hold only the unused slot 0, so the stored lists count as
                // empty (Length - 1 = 0) in the next call's length checks.
                s_analysisOrganismsPrevious = new TorroTec.Organism[1];
                s_analysisCriteriaPrevious = new Criteria[1];
                s_analysisDrugCriteriaPrevious = new Criteria[1];
                s_analysisDataFiles = new FileNameInfo[1];
                s_laboratoryConfigurationFilePrevious = string.Empty;
                // Resets the stored Analysis and AnalysisOptions snapshots to their initial values
                // through InitializeAnalysisParameters.
                InitializeAnalysisParameters(ref s_analysisPrevious, ref s_analysisOptionsPrevious,
                                             ref theAlertInformation4, ref theAnalysisExportFiles, ref theClusterAlertOptions);
                s_modifyAnalysisRecordsetInterpretationsPrevious = false;
                s_analyzeFilesSeparatelyPrevious = false;
                s_groupOrganismsPrevious = false;
                s_calculateAgeGroupRowsPrevious = false;
            }
            else
            {
                // The comparison starts from a match, and any differing item clears it.
                returnValue = true;
                // DataProtectionOptionsChanged is a one-shot flag: it forces one mismatch and is
                // cleared here, so the following call compares normally.
                if (DataProtectionOptionsChanged)
                {
                    DataProtectionOptionsChanged = false;
                    returnValue = false;
                }

                // Null and empty configuration file names count as equal because both sides fall
                // back to an empty string.
                if ((Globals.Laboratory.ConfigurationFile ?? "") != (s_laboratoryConfigurationFilePrevious ?? ""))
                {
                    returnValue = false;
                }

                // The organism, data file, Analysis, AnalysisOptions and flag checks run only
                // while no mismatch has been found. The criteria and drug criteria checks below
                // run regardless, but they can only clear the result.
                if (returnValue)
                {
                    // Equal lengths are checked first so the loop can use the same index on the
                    // current array without running past its end.
                    if (s_analysisOrganismsPrevious.Length - 1 != Globals.s_analysisOrganisms.Length - 1)
                    {
                        returnValue = false;
                    }
                    else
                    {
                        // Organisms are compared by code position by position, so the same set in
                        // a different order counts as a change.
                        for (int index = 1, loopTo = s_analysisOrganismsPrevious.Length - 1; index <= loopTo; index++)
                        {
                            ref readonly TorroTec.Organism org = ref s_analysisOrganismsPrevious[index];
                            if ((org.Code ?? "") != (Globals.s_analysisOrganisms[index].Code ?? ""))
                            {
                                returnValue = false;
                            }
                            if (!returnValue)
                                break;
                        }
                    }
                }

                if (s_analysisCriteriaPrevious.Length - 1 != Globals.s_criteria.Length - 1)
                {
                    returnValue = false;
                }
                else
                {
                    // Every listed criterion property must match, with strings compared
                    // null-as-empty and dates by exact value. The loop stops at the first
                    // differing criterion.
                    for (int index = 1, loopTo1 = s_analysisCriteriaPrevious.Length - 1; index <= loopTo1; index++)
                    {
                        ref readonly Criteria crit = ref s_analysisCriteriaPrevious[index];
                        if (crit.AntibioticComparisonType != Globals.s_criteria[index].AntibioticComparisonType)
                        {
                            returnValue = false;
                        }
                        if ((crit.EndAge ?? "") != (Globals.s_criteria[index].EndAge ?? ""))
                        {
                            returnValue = false;
                        }
                        if (!DateTime.Equals(crit.EndDate, Globals.s_criteria[index].EndDate))
                        {
                            returnValue = false;
                        }
                        if ((crit.EndTextRange ?? "") != (Globals.s_criteria[index].EndTextRange ?? ""))
                        {
                            returnValue = false;
                        }
                        if (crit.ExcludeIsolate != Globals.s_criteria[index].ExcludeIsolate)
                        {
                            returnValue = false;
                        }
                        if ((crit.StartAge ?? "") != (Globals.s_criteria[index].StartAge ?? ""))
                        {
                            returnValue = false;
                        }
                        if (!DateTime.Equals(crit.StartDate, Globals.s_criteria[index].StartDate))
                        {
                            returnValue = false;
                        }
                        if ((crit.StartTextRange ?? "") != (Globals.s_criteria[index].StartTextRange ?? ""))
                        {
                            returnValue = false;
                        }
                        if ((crit.TextValues ?? "") != (Globals.s_criteria[index].TextValues ?? ""))
                        {
                            returnValue = false;
                        }
                        if (crit.VariableFieldNumber != Globals.s_criteria[index].VariableFieldNumber)
                        {
                            returnValue = false;
                        }
                        if (!returnValue)
                            break;
                    }
                }

                if (s_analysisDrugCriteriaPrevious.Length - 1 != Globals.s_drugCriteria.Length - 1)
                {
                    returnValue = false;
                }
                else
                {
                    // Drug criteria are compared only by comparison type, comparison value and
                    // antibiotic number.
                    for (int index = 1, loopTo2 = s_analysisDrugCriteriaPrevious.Length - 1; index <= loopTo2; index++)
                    {
                        ref readonly Criteria crit = ref s_analysisDrugCriteriaPrevious[index];
                        if (crit.AntibioticComparisonType != Globals.s_drugCriteria[index].AntibioticComparisonType)
                        {
                            returnValue = false;
                        }
                        if (crit.AntibioticComparisonValue != Globals.s_drugCriteria[index].AntibioticComparisonValue)
                        {
                            returnValue = false;
                        }
                        if (crit.AntibioticNumber != Globals.s_drugCriteria[index].AntibioticNumber)
                        {
                            returnValue = false;
                        }
                        if (!returnValue)
                            break;
                    }
                }

                if (returnValue)
                {
                    if (s_analysisDataFiles.Length - 1 != Globals.s_analysisFiles.Length - 1)
                    {
                        returnValue = false;
                    }
                    else
                    {
                        // Each data file must match on both path and file name at the same
                        // position.
                        for (int index = 1, loopTo3 = s_analysisDataFiles.Length - 1; index <= loopTo3; index++)
                        {
                            ref readonly FileNameInfo f = ref s_analysisDataFiles[index];
                            if ((f.FilePath ?? "") != (Globals.s_analysisFiles[index].FilePath ?? ""))
                            {
                                returnValue = false;
                            }
                            if ((f.FileName ?? "") != (Globals.s_analysisFiles[index].FileName ?? ""))
                            {
                                returnValue = false;
                            }
                            if (!returnValue)
                                break;
                        }
                    }
                }

                if (returnValue)
                {
                    // Only these Analysis members take part, so other members can change without
                    // forcing a new summary.
                    ref readonly Analysis analysis = ref s_analysisPrevious;
                    if (analysis.GroupOrganismsUser != Globals.Analysis.GroupOrganismsUser)
                    {
                        returnValue = false;
                    }
                    if (analysis.SummarizeAgeGroup != Globals.Analysis.SummarizeAgeGroup)
                    {
                        returnValue = false;
                    }
                    if (analysis.SeparateFileUser != Globals.Analysis.SeparateFileUser)
                    {
                        returnValue = false;
                    }
                    if (analysis.OrCriteria != Globals.Analysis.OrCriteria)
                    {
                        returnValue = false;
                    }
                    if (analysis.ExcludeQC != Globals.Analysis.ExcludeQC)
                    {
                        returnValue = false;
                    }
                    if (analysis.ExcludeScreening != Globals.Analysis.ExcludeScreening)
                    {
                        returnValue = false;
                    }
                    if (analysis.LineListingIsolateAlerts != Globals.Analysis.LineListingIsolateAlerts)
                    {
                        returnValue = false;
                    }
                }

                if (returnValue)
                {
                    // Only these four options take part, among them patient encryption and the
                    // duplicate unit.
                    ref readonly AnalysisOptions analysisOption = ref s_analysisOptionsPrevious;
                    if (analysisOption.EncryptPatientInfo != Globals.s_analysisOptions.EncryptPatientInfo)
                    {
                        returnValue = false;
                    }
                    if (analysisOption.OnePerPatientOption != Globals.s_analysisOptions.OnePerPatientOption)
                    {
                        returnValue = false;
                    }
                    if (analysisOption.AnalysisDuplicateUnit != Globals.s_analysisOptions.AnalysisDuplicateUnit)
                    {
                        returnValue = false;
                    }
                    if (analysisOption.CombineTestMethods != Globals.s_analysisOptions.CombineTestMethods)
                    {
                        returnValue = false;
                    }
                }

                if (returnValue)
                {
                    // These module flags are compared with their copies taken on the previous
                    // call.
                    if (s_modifyAnalysisRecordsetInterpretationsPrevious != s_modifyAnalysisRecordsetInterpretations)
                    {
                        returnValue = false;
                    }
                    if (s_analyzeFilesSeparatelyPrevious != s_analyzeFilesSeparately)
                    {
                        returnValue = false;
                    }
                    if (s_groupOrganismsPrevious != s_groupOrganisms)
                    {
                        returnValue = false;
                    }
                    if (s_calculateAgeGroupRowsPrevious != s_calculateAgeGroupRows)
                    {
                        returnValue = false;
                    }
                }
            }

            // The snapshot is taken after the comparison whatever the result, including on
            // initialization, so a run right after a reset compares against the settings just
            // used.
            s_laboratoryConfigurationFilePrevious = Globals.Laboratory.ConfigurationFile;
            // Clone gives new arrays, so a later ReDim or slot assignment on the global arrays
            // leaves the stored snapshot as it is.
            s_analysisOrganismsPrevious = (TorroTec.Organism[])Globals.s_analysisOrganisms.Clone();
            s_analysisCriteriaPrevious = (Criteria[])Globals.s_criteria.Clone();
            s_analysisDrugCriteriaPrevious = (Criteria[])Globals.s_drugCriteria.Clone();
            s_analysisDataFiles = (FileNameInfo[])Globals.s_analysisFiles.Clone();
            theAlertInformation4 = Globals.s_analysisAlerts;
            s_analysisPrevious = Globals.Analysis;
            s_analysisOptionsPrevious = Globals.s_analysisOptions;
            s_modifyAnalysisRecordsetInterpretationsPrevious = s_modifyAnalysisRecordsetInterpretations;
            s_analyzeFilesSeparatelyPrevious = s_analyzeFilesSeparately;
            s_groupOrganismsPrevious = s_groupOrganisms;
            s_calculateAgeGroupRowsPrevious = s_calculateAgeGroupRows;
            return returnValue;
        }

        /// <summary>
        /// Gets the value for the databse column used in an analysis summary.
        /// </summary>
        private static string GetAnalysisSummaryValue(SQLiteDataReader inputReader, string theSummaryVariableName, string theSummaryVariableType, string theSummaryDateInterval)
        {
            // Returns the text under which the current row is grouped for the summary variable.
            // The specimen type, age and admission date variables get special derivations. Any
            // other variable is returned as stored, or bucketed by period when its type is a date.
            // A null variable name falls to the default branch.
            switch (theSummaryVariableName ?? "")
            {
                case var @case when @case == CommonFields.Specimen.SpecimenType:
                    {
                        // The hidden numeric specimen type is preferred. When it is blank, the
                        // specimen code is looked up, ignoring case, in the specimen list from
                        // slot 1 to get its type number.
                        string specTypeNum = DatabaseHelper.NullSafeString(inputReader[CommonFields.Hidden.SpecimenTypeNumeric]);
                        if (string.IsNullOrWhiteSpace(specTypeNum))
                        {
                            string specType = DatabaseHelper.NullSafeString(inputReader[CommonFields.Specimen.SpecimenType]);
                            // Any is checked before First, so First never throws when no specimen
                            // matches. With no match, specTypeNum stays blank.
                            if (!string.IsNullOrWhiteSpace(specType) && Globals.s_specimens.Skip(1).Any(s => (string.Equals(s.SpecimenCode, specType, StringComparison.OrdinalIgnoreCase))))
                            {
                                specTypeNum = Globals.s_specimens.Skip(1).First(s => (string.Equals(s.SpecimenCode, specType, StringComparison.OrdinalIgnoreCase))).SpecimenTypeNumber;
                            }
                        }

                        // The type number selects a position in s_specimenTypeNumberListPositions,
                        // whose entry indexes s_specimens, and that specimen's code is returned
                        // trimmed. Number "20" uses position 18, and "90" returns the row's own
                        // specimen type text.
                        switch (specTypeNum)
                        {
                            case "20":
                                {
                                    return DatabaseHelper.NullSafeString(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[18]].SpecimenCode).Trim();
                                }

                            case "90":
                                {
                                    return DatabaseHelper.NullSafeString(inputReader[CommonFields.Specimen.SpecimenType]).Trim();
                                }

                            default:
                                {
                                    // Val reads the leading number, so a blank type number becomes
                                    // 0 and uses position 0, while "7" uses position 7.
                                    return DatabaseHelper.NullSafeString(Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[(int)Math.Round(Conversion.Val(specTypeNum))]].SpecimenCode).Trim();
                                }
                        }
                    }

                case var case1 when case1 == CommonFields.Origin.Age:
                    {
                        // With s_calculateAgeGroupRows set, raw age text such as "18m" is
                        // converted to an age band. Otherwise the stored text is the group.
                        if (s_calculateAgeGroupRows)
                        {
                            return CalculateAgeGroup(DatabaseHelper.NullSafeString(inputReader[theSummaryVariableName]));
                        }
                        else
                        {
                            return DatabaseHelper.NullSafeString(inputReader[theSummaryVariableName]);
                        }
                    }

                // For the admission date variable, the group is the infection origin, derived from
                // admission date, specimen date, ward type and the recorded origin.
                case var case2 when case2 == CommonFields.Location.DateOfAdmission:
                    {
                        DateTime theDateOfAdmission = default;
                        DateTime theSpecimenDate = default;
                        string theWardType = string.Empty;
                        string theInfectionOrigin = string.Empty;

                        // Each input is read only when its field is mapped (field number above 0)
                        // and, for dates, holds a valid date. Otherwise it keeps the DateTime
                        // default or an empty string, which is passed on as is.
                        if (s_labFieldsFieldNumber.DateOfAdmission > 0 && Information.IsDate(inputReader[CommonFields.Location.DateOfAdmission]))
                        {
                            theDateOfAdmission = DatabaseHelper.NullSafeDate(inputReader[CommonFields.Location.DateOfAdmission]);
                        }

                        if (s_labFieldsFieldNumber.SpecimenDate > 0 && Information.IsDate(inputReader[CommonFields.Specimen.SpecimenDate]))
                        {
                            theSpecimenDate = DatabaseHelper.NullSafeDate(inputReader[CommonFields.Specimen.SpecimenDate]);
                        }

                        if (s_labFieldsFieldNumber.LocationType > 0)
                        {
                            theWardType = DatabaseHelper.NullSafeString(inputReader[CommonFields.Location.WardType]);
                        }

                        if (s_labFieldsFieldNumber.PAHO_InfectionOrigin > 0)
                        {
                            theInfectionOrigin = DatabaseHelper.NullSafeString(inputReader[CommonFields.Location.InfectionOrigin]);
                        }

                        return CalculateGLASSInfectionOrigin(theDateOfAdmission, theSpecimenDate, theWardType, theInfectionOrigin);
                    }

                default:
                    {
                        // Date variables are bucketed by theSummaryDateInterval: "d" gives
                        // day/month/year, "w" uses Week, "m" gives two-digit month/year, "q" uses
                        // Quarter. Any other code, including null, gives the year alone.
                        if ((theSummaryVariableType ?? "") == (FieldTypes.Date_ ?? ""))
                        {
                            // A DBNull date yields an empty group rather than a default date.
                            if (!(inputReader[theSummaryVariableName] is DBNull))
                            {
                                DateTime d = DatabaseHelper.NullSafeDate(inputReader[theSummaryVariableName]);
                                switch (theSummaryDateInterval)
                                {
                                    case "d":
                                        {
                                            return d.ToInvarientString("d/M/yyyy");
                                        }

                                    case "w":
                                        {
                                            return Week(d);
                                        }

                                    case "m":
                                        {
                                            return d.ToInvarientString("MM/yyyy");
                                        }

                                    case "q":
                                        {
                                            return Quarter(d);
                                        }

                                    default:
                                        {
                                            return d.ToInvarientString("yyyy");
                                        }
                                }
                            }
                            else
                            {
                                return string.Empty;
                            }
                        }
                        else
                        {
                            return DatabaseHelper.NullSafeString(inputReader[theSummaryVariableName]);
                        }
                    }
            }
        }

        /// <summary>
        /// Determines if a 'standard report' has been identified.
        /// </summary>
        private static bool IfCalnevioReportIdentified(string theReportName)
        {
            // Compares the report name case-insensitively through its upper-invariant form, so
            // lower-case input also qualifies. Null or empty names are rejected before conversion.
            return !string.IsNullOrEmpty(theReportName) && theReportName.NullSafeUpperInvariant() == "MDRO/CDAD";
        }

        /// <summary>
        /// Creates the resistance phenotype for the summarize analysis.
        /// </summary>
        private static string MakeResistancePhenotype(SQLiteDataReader inputReader)
        {
            // Builds one string per isolate by concatenating an interpretation for each lab drug,
            // then each additional breakpoint, in array order from slot 1. The beta-lactamase and
            // ESBL field values follow. Blank interpretations become "-" and blank fields become
            // "x". For example, lab drug interpretations R, S and blank, with no additional
            // breakpoints, beta-lactamase "+" and blank ESBL give "RS-+x".
            int i;
            string returnValue = string.Empty;
            // The bound is the lab drug count plus the breakpoint count, each Length - 1 because
            // slot 0 is unused. With 3 lab drugs and 2 breakpoints it runs from 1 to 5.
            for (int index = 1, loopTo = Globals.s_analysisCurrentLabDrugs.Length - 1 + Globals.s_analysisCurrentDrugAdditionalBreakpoints.Length - 1; index <= loopTo; index++)
            {
                // When CombineTestMethods is set, lab drug positions add nothing and only the
                // additional breakpoints are appended.
                if (!Globals.s_analysisOptions.CombineTestMethods || index > Globals.s_analysisCurrentLabDrugs.Length - 1)
                {
                    string interpretationValue;
                    if (index <= Globals.s_analysisCurrentLabDrugs.Length - 1)
                    {
                        ref readonly CurrentDrug drug = ref Globals.s_analysisCurrentLabDrugs[index];
                        // UseExpertInterpretations chooses the expert interpretation over the raw
                        // test interpretation for every drug.
                        if (!Globals.s_analysisOptions.UseExpertInterpretations)
                        {
                            interpretationValue = drug.TestInterpretationRaw;
                        }
                        else
                        {
                            interpretationValue = drug.TestInterpretationExpert;
                        }
                    }
                    else
                    {
                        // Maps the combined index into the breakpoint array: with 3 lab drugs,
                        // index 4 becomes breakpoint 1.
                        i = index - (Globals.s_analysisCurrentLabDrugs.Length - 1);
                        ref readonly CurrentDrug drug = ref Globals.s_analysisCurrentDrugAdditionalBreakpoints[i];
                        if (!Globals.s_analysisOptions.UseExpertInterpretations)
                        {
                            interpretationValue = drug.TestInterpretationRaw;
                        }
                        else
                        {
                            interpretationValue = drug.TestInterpretationExpert;
                        }
                    }
                    if (string.IsNullOrEmpty(interpretationValue))
                    {
                        interpretationValue = "-";
                    }
                    returnValue += interpretationValue;
                }
                // For the BacTrack study the loop stops after the last lab drug, so additional
                // breakpoints are never appended. If CombineTestMethods is also set, the drug part
                // stays empty.
                if (Globals.Analysis.Study == AnalysisStudyTypes.BacTrack && index == Globals.s_analysisCurrentLabDrugs.Length - 1)
                {
                    break;
                }
            }

            // The two trailing parts come from the configured beta-lactamase and ESBL fields, read
            // through GetDataFieldText and trimmed.
            string BetaLactamaseValue = GetDataFieldText(s_labFieldsFieldNumber.BetaLactamase, inputReader).Trim();
            string ESBLvalue = GetDataFieldText(s_labFieldsFieldNumber.ESBL, inputReader).Trim();
            if (string.IsNullOrEmpty(BetaLactamaseValue))
            {
                BetaLactamaseValue = "x";
            }

            if (string.IsNullOrEmpty(ESBLvalue))
            {
                ESBLvalue = "x";
            }
            string theResult = returnValue + BetaLactamaseValue + ESBLvalue;
            return theResult;
        }

        /// <summary>
        /// Calculates the age group.
        /// </summary>
        private static string CalculateAgeGroup(string theAge)
        {
            // Converts age text with an optional unit suffix to a band name. Val takes the leading
            // number, and the last character picks the unit, ignoring case: "m" for months, "d"
            // for days, "w" for weeks, anything else for years. Blank input gives the Unknown
            // resource.
            int a;
            int intAge;
            if (string.IsNullOrWhiteSpace(theAge))
            {
                return TorroTec.TorroTec_Resources.Resources.Unknown;
            }

            // Math.Round uses banker's rounding on the Val result, so "2.5" becomes 2. Text
            // without a leading number gives 0.
            intAge = (int)Math.Round(Conversion.Val(theAge));
            a = 1;
            switch (Strings.Right(theAge, 1).NullSafeLowerInvariant())
            {
                case "m":
                    {
                        a = 12;
                        break;
                    }

                case "d":
                    {
                        a = 365;
                        break;
                    }

                case "w":
                    {
                        a = 52;
                        break;
                    }
            }

            // Integer division truncates to whole years: "18m" gives 18 / 12 = 1, band 1-4, and
            // "11m" gives 0, below one. "30" stays 30, band 25-34.
            intAge = intAge / a;
            int intAgeGroup = intAge;
            // Bands are ten years wide from 15 to 84, with 1-4 and 5-14 below them and 85 as an
            // open top. Zero and negative values fall below one.
            if (intAgeGroup < 1)
            {
                return AgeGroups.LessThanOne;
            }
            else if (1 <= intAgeGroup && intAgeGroup <= 4)
            {
                return AgeGroups._01_04;
            }
            else if (5 <= intAgeGroup && intAgeGroup <= 14)
            {
                return AgeGroups._05_14;
            }
            else if (15 <= intAgeGroup && intAgeGroup <= 24)
            {
                return AgeGroups._15_24;
            }
            else if (25 <= intAgeGroup && intAgeGroup <= 34)
            {
                return AgeGroups._25_34;
            }
            else if (35 <= intAgeGroup && intAgeGroup <= 44)
            {
                return AgeGroups._35_44;
            }
            else if (45 <= intAgeGroup && intAgeGroup <= 54)
            {
                return AgeGroups._45_54;
            }
            else if (55 <= intAgeGroup && intAgeGroup <= 64)
            {
                return AgeGroups._55_64;
            }
            else if (65 <= intAgeGroup && intAgeGroup <= 74)
            {
                return AgeGroups._65_74;
            }
            else if (75 <= intAgeGroup && intAgeGroup <= 84)
            {
                return AgeGroups._75_84;
            }
            else if (intAgeGroup >= 85)
            {
                return AgeGroups.EightyFiveAndOlder;
            }
            else
            {
                return TorroTec.TorroTec_Resources.Resources.Unknown;
            }
        }

        /// <summary>
        /// Calculates the upper and lower confidence interval
        /// </summary>
        private static string CalculateConfidenceInterval(ref float thePercent, ref int theDenominator)
        {
            // Returns a 95% interval (z = 1.96) for a percentage of a denominator, as text
            // "low-high" in percent with one decimal. It uses the Wilson score formula with
            // continuity correction. The ref parameters are only read.
            int n = theDenominator;
            float p = thePercent / 100f;

            float onemp;
            onemp = 1f - p;
            float z = 1.96f;
            float upperValue, lowerValue;
            string tempUpper;
            // A zero percent fixes the first bound at "0.0" without computing it.
            if (p == 0f)
            {
                tempUpper = "0.0";
            }
            else
            {
                // This minus-root form gives the smaller bound, which is kept in tempUpper and
                // placed first in the result. For 50 percent of 10: (10 + 3.8416 - 1 - 1.96 *
                // sqrt(13.7416)) / 27.6832 ≈ 0.201, shown as "20.1".
                upperValue = (float)((2 * n * p + Math.Pow(z, 2d) - 1d - z * Math.Sqrt(Math.Pow(z, 2d) - (2d + 1d / n) + 4f * p * (n * onemp + 1f))) / (2d * (n + Math.Pow(z, 2d))));
                tempUpper = (100f * upperValue).ToString("0.0");
                // Formatting follows the current culture, so a decimal comma is replaced with a
                // point. A computed "0.0" is then shortened to "0".
                tempUpper = tempUpper.Replace(",", ".");
                if (tempUpper == "0.0")
                {
                    tempUpper = "0";
                }
            }

            string tempLower;
            // A percent of exactly 100 fixes the second bound at "100" without computing it.
            if (p == 1f)
            {
                tempLower = "100";
            }
            else
            {
                // The plus-root form gives the larger bound. For 50 percent of 10 it is (10 +
                // 3.8416 + 1 + 1.96 * sqrt(13.7416)) / 27.6832 ≈ 0.799, so the result is
                // "20.1-79.9". A denominator of 0 makes the 1/n term infinite, so the computed
                // bounds are not numbers.
                lowerValue = (float)((2 * n * p + Math.Pow(z, 2d) + 1d + z * Math.Sqrt(Math.Pow(z, 2d) + (2d - 1d / n) + 4f * p * (n * onemp - 1f))) / (2d * (n + Math.Pow(z, 2d))));
                tempLower = (100f * lowerValue).ToString("0.0");
                tempLower = tempLower.Replace(",", ".");
                if (tempLower == "100.0")
                {
                    tempLower = "100";
                }
            }

            string theResult = tempUpper + "-" + tempLower;
            return theResult;
        }

        /// <summary>
        /// Calculates the start and end age.
        /// </summary>
        private static void CalculateStartEndAge(ref Criteria[] theCriteria, ref DataField[] theDataFields, ref float theStartAge, ref float theEndAge)
        {
            {
                // Finds the first criterion, from slot 1, whose variable field is the age field,
                // and writes its start and end ages into theStartAge and theEndAge as years. If
                // none matches, both stay as passed in. A field number of -1 marks a criterion
                // without a variable field and is skipped.
                int a, b;
                int loopTo = Information.UBound(theCriteria, 1);
                a = 1;
                for (; a <= loopTo; a++)
                {
                    bool foundReport = false;
                    int fieldNum = theCriteria[a].VariableFieldNumber;
                    if (fieldNum != -1)
                    {
                        if ((theDataFields[theCriteria[a].VariableFieldNumber].dbName ?? "") == (CommonFields.Origin.Age ?? ""))
                        {
                            b = (int)Math.Round(Conversion.Val(theCriteria[a].StartAge));
                            // The unit suffix is read as in CalculateAgeGroup, but here the
                            // division is in floating point. So "6m" and "26w" both give 0.5
                            // years, and a bare number is taken as years.
                            switch (Strings.Right(theCriteria[a].StartAge, 1).NullSafeLowerInvariant())
                            {
                                case "m":
                                    {
                                        theStartAge = (float)(b / 12d);
                                        break;
                                    }

                                case "d":
                                    {
                                        theStartAge = (float)(b / 365d);
                                        break;
                                    }

                                case "w":
                                    {
                                        theStartAge = (float)(b / 52d);
                                        break;
                                    }

                                default:
                                    {
                                        theStartAge = b;
                                        break;
                                    }
                            }

                            b = (int)Math.Round(Conversion.Val(theCriteria[a].EndAge));
                            switch (Strings.Right(theCriteria[a].EndAge, 1).NullSafeLowerInvariant())
                            {
                                case "m":
                                    {
                                        theEndAge = (float)(b / 12d);
                                        break;
                                    }

                                case "d":
                                    {
                                        theEndAge = (float)(b / 365d);
                                        break;
                                    }

                                case "w":
                                    {
                                        theEndAge = (float)(b / 52d);
                                        break;
                                    }

                                default:
                                    {
                                        theEndAge = b;
                                        break;
                                    }
                            }

                            // Only the first age criterion is used; the loop stops once one is
                            // found.
                            foundReport = true;
                        }
                    }

                    if (foundReport)
                    {
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Determines if a string contains an '*'.
        /// </summary>
        private static bool ContainsAsterisk(string key)
        {
            // Plain ordinal substring test. A null key throws because Contains is called on it
            // directly.
            return key.Contains("*");
        }
    }
}
