/*
 * Antibiotic criteria of a rule or an analysis checked against the current isolate, and the
 * translation of specimen codes between the laboratory's language and English.
 */
using System.Collections.Generic;
using System.Data;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        /// <summary>
        /// Whether drug criterion j holds for the antibiotic theAntibioticNumber of the current
        /// isolate: its (expert) interpretation for R, I, S, NS and NR (in an analysis, the record's
        /// result interpreted with the current breakpoints), its result value for the
        /// comparisons, or whether it has a result at all. An antibiotic the isolate was not
        /// tested for meets only "not tested"; theCriteriaError is set when the criterion's
        /// comparison is not known.
        /// </summary>
        private static void GetAntibioticResult(int j, string theCalnevioSection, int theAntibioticNumber, ref bool theCriteriaError, Drug[] theDrugs, CurrentDrug[] theCurrentDrugs,
            Criteria[] theDrugCriteria, ref bool theCriteriaMet, IDataReader inputReader, Dictionary<string, object> recordValues)
        {
            theCriteriaMet = false;
            theCriteriaError = false;
            string interpretation = string.Empty;
            string resultString = string.Empty;
            float resultValue = 0f;
            for (int m = 1; m <= Information.UBound(theCurrentDrugs, 1); m++)
            {
                if (theCurrentDrugs[m].DrugNumber != theAntibioticNumber) continue;
                interpretation = (theCurrentDrugs[m].TestInterpretationExpert ?? string.Empty).TrimEnd('?');
                resultString = (theCurrentDrugs[m].TestResultString ?? string.Empty).Trim();
                resultValue = theCurrentDrugs[m].TestResultValue;
                // An analysis checks its criteria before it interprets the record (while the file is
                // read, from its field values, and on the work table, from its reader): the result
                // is then taken from the record and interpreted with the antibiotic's current breakpoints.
                if (recordValues != null || inputReader != null)
                {
                    object rawResult = null;
                    string drugCode = theDrugs[theAntibioticNumber].DrugCodeComplete;
                    if (recordValues != null) recordValues.TryGetValue(drugCode, out rawResult);
                    else rawResult = inputReader[drugCode];
                    resultString = DatabaseHelper.NullSafeString(rawResult).Trim();
                    resultValue = string.IsNullOrEmpty(resultString) ? 0f : GetDrugResultValue(ref resultString, theDrugs[theAntibioticNumber].TestMethod);
                    float lowBreakpoint = theCurrentDrugs[m].LowBreakPoint, highBreakpoint = theCurrentDrugs[m].HighBreakPoint;
                    interpretation = string.IsNullOrEmpty(resultString) ? string.Empty : (GetRawInterpretation(ref resultValue, ref resultString, theDrugs[theAntibioticNumber].TestMethod, ref lowBreakpoint, ref highBreakpoint,
                        theCurrentDrugs[m].BreakpointType, !string.IsNullOrEmpty(theCurrentDrugs[m].SDD_Range)) ?? string.Empty).TrimEnd('?');
                }
                break;
            }

            bool tested = !string.IsNullOrEmpty(resultString) || !string.IsNullOrEmpty(interpretation);
            float criterionValue = theDrugCriteria[j].AntibioticComparisonValue;
            switch ((AntibioticComparisonType)theDrugCriteria[j].AntibioticComparisonType)
            {
                case AntibioticComparisonType.Resistant:
                    theCriteriaMet = interpretation == "R";
                    break;
                case AntibioticComparisonType.Intermediate:
                    theCriteriaMet = interpretation == "I" || interpretation == "SDD";
                    break;
                case AntibioticComparisonType.Susceptible:
                    theCriteriaMet = interpretation == "S";
                    break;
                case AntibioticComparisonType.NonSusceptible:
                    theCriteriaMet = interpretation == "R" || interpretation == "I" || interpretation == "SDD" || interpretation == "NS";
                    break;
                case AntibioticComparisonType.NonResistant:
                    theCriteriaMet = interpretation == "S" || interpretation == "I" || interpretation == "SDD" || interpretation == "NR";
                    break;
                case AntibioticComparisonType.GreaterThan:
                    theCriteriaMet = !string.IsNullOrEmpty(resultString) && resultValue > criterionValue;
                    break;
                case AntibioticComparisonType.LessThan:
                    theCriteriaMet = !string.IsNullOrEmpty(resultString) && resultValue < criterionValue;
                    break;
                case AntibioticComparisonType.Equal:
                    theCriteriaMet = !string.IsNullOrEmpty(resultString) && resultValue == criterionValue;
                    break;
                case AntibioticComparisonType.GreaterThanOrEqual:
                    theCriteriaMet = !string.IsNullOrEmpty(resultString) && resultValue >= criterionValue;
                    break;
                case AntibioticComparisonType.LessThanOrEqual:
                    theCriteriaMet = !string.IsNullOrEmpty(resultString) && resultValue <= criterionValue;
                    break;
                case AntibioticComparisonType.Tested:
                    theCriteriaMet = tested;
                    break;
                case AntibioticComparisonType.NotTested:
                    theCriteriaMet = !tested;
                    break;
                default:
                    theCriteriaError = true;
                    break;
            }
        }

        /// <summary>
        /// A specimen code in the other language of the specimen list: with "ENGLISH", the English
        /// code of a laboratory code; otherwise the laboratory code of an English code (as macros
        /// hold them). A code not in the list comes back as given.
        /// </summary>
        internal static string GetSpecimenCodeLanguage(ref string theLanguage, ref string theSpecimenCode)
        {
            string code = (theSpecimenCode ?? string.Empty).Trim();
            bool toEnglish = string.Equals(theLanguage, "ENGLISH", System.StringComparison.OrdinalIgnoreCase);
            for (int i = 1; i <= Information.UBound(Globals.s_specimens, 1); i++)
            {
                Specimen specimen = Globals.s_specimens[i];
                string from = toEnglish ? specimen.SpecimenCode : specimen.SpecimenCodeEnglish;
                if (string.Equals(from, code, System.StringComparison.OrdinalIgnoreCase))
                    return toEnglish ? specimen.SpecimenCodeEnglish : specimen.SpecimenCode;
            }
            return code;
        }

        internal partial class AnalysisOutputRoutines
        {
            /// <summary>
            /// ORDER BY of the output table shown: %RIS rows by their summary row codes and then in
            /// the order of the antibiotics; other studies keep the order their rows were written in.
            /// </summary>
            private static string GetSortExpression(ref int ThePrintSection, string ClusterAnalysis)
            {
                if (Globals.Analysis.Study == AnalysisStudyTypes.RIS || Globals.Analysis.Study == AnalysisStudyTypes.MRIS)
                    return MakeSortExpression("CODE1", "CODE2", "CODE3", "DRUG_NUM");
                return string.Empty;
            }
        }
    }
}
