/*
 * Checks isolate records against the user's criteria and tallies them into per-organism and
 * per-group results during an analysis run. The criteria check gets each field's value through
 * GetDataValueFromReader, from the values on screen, or as a computed length of stay. It then
 * combines the per-criterion results with AND or OR logic and exclusions. Per-record tallying
 * follows the one-per-patient option and hands records to ProcessRecord.
 * TabulatePreviousOrganismOrSummaryValue writes out a finished organism or summary group and
 * clears the module counters, the column arrays and the previous-patient values that
 * CheckIfNewPatient compares against. ReadRunSpecialCalnevioModule fills the shared analysis
 * globals for a drug-resistant organism listing and then starts BeginAnalysis.
 */
using System;
using System.Data;
using System.Data.SQLite;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms.DataVisualization.Charting;
using TorroTec;



namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {

        /// <summary>
        /// Decides whether one record meets the selected criteria and writes the outcome to
        /// ifMeetsTextAndDateCriteria. The record comes from reader when it is not null, otherwise
        /// from recordValues. In data entry with ifPrintFromScreen set, the values come from
        /// theDataFieldValues instead. The lookup caches are stored on the criteria array elements
        /// themselves, so they are built once per array and reused for every record. The age range
        /// parameters apply only to the age field; other text fields use the criterion's own value
        /// list.
        /// </summary>
        private static void CheckTextAndDateCriteriaAgainstReader(string theCalnevioSection, bool ifPrintFromScreen, TorroTec.Criteria[] theCriteria, bool theOrCriteria, TorroTec.DataField[] theDataFields, DataFieldOtherInfo[] theDataFieldValues, IDataReader reader, Dictionary<string, object> recordValues, ref bool ifMeetsTextAndDateCriteria, float theAgeStartValue, float theAgeEndValue)
        {
            int losHospital = 0;
            string valueFromReader = string.Empty;
            string commonFieldName = string.Empty;
            string fieldType = string.Empty;
            bool foundDesiredValue;
            bool critiriaChangesOutcome = false;
            // Starting from the incoming value means a criteria array with upper bound 0 returns
            // the caller's value unchanged.
            foundDesiredValue = ifMeetsTextAndDateCriteria;
            // Index 0 is skipped; the criteria are read from 1 up to the upper bound.
            for (int i = 1, loopTo = Information.UBound(theCriteria, 1); i <= loopTo; i++)
            {
                string theValue = string.Empty;
                bool thisCriteriaResult = false;
                // Taken by reference so the lookup set and patterns built below are kept on the
                // caller's array element.
                ref var selectedCriteria = ref theCriteria[i];
                // A criterion whose field is absent from the file counts as not met. The loop
                // continues without setting critiriaChangesOutcome, so a later criterion's result
                // replaces this false.
                if (!selectedCriteria.CriteriaFoundInFile)
                {
                    foundDesiredValue = false;
                    continue;
                }
                int variableFieldNumber = selectedCriteria.VariableFieldNumber;
                // A field number of -1 selects the computed hospital length of stay instead of a
                // stored field.
                if (variableFieldNumber == -1)
                {
                    if (reader != null)
                    {
                        if (Information.IsDate(reader[CommonFields.Location.DateOfAdmission]) && Information.IsDate(reader[CommonFields.Specimen.SpecimenDate]))
                        {
                            // This is an inclusive day count. Admission on the 1st and a specimen
                            // on the 3rd give a DateDiff of 2, plus 1, so 3; a specimen taken on
                            // the admission day gives 1.
                            losHospital = (int)(DateAndTime.DateDiff(DateInterval.Day, Conversions.ToDate(reader[CommonFields.Location.DateOfAdmission]), Conversions.ToDate(reader[CommonFields.Specimen.SpecimenDate]), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L);
                            theValue = losHospital.ToString();
                        }
                        else
                        {
                            // -1 together with an empty value sends the record to the empty-value
                            // branch below, so the stay range test is never reached.
                            losHospital = -1;
                            theValue = string.Empty;
                        }
                    }
                    else if (Information.IsDate(recordValues[CommonFields.Location.DateOfAdmission]) && Information.IsDate(recordValues[CommonFields.Specimen.SpecimenDate]))
                    {
                        // Same calculation against the in-memory record when no reader is
                        // supplied.
                        losHospital = (int)(DateAndTime.DateDiff(DateInterval.Day, Conversions.ToDate(recordValues[CommonFields.Location.DateOfAdmission]), Conversions.ToDate(recordValues[CommonFields.Specimen.SpecimenDate]), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1L);
                        theValue = losHospital.ToString();
                    }
                    else
                    {
                        losHospital = -1;
                        theValue = string.Empty;
                    }

                    // Tagged as text so the value reaches the LOS_HOSP case of the text
                    // comparison.
                    commonFieldName = "LOS_HOSP";
                    fieldType = FieldTypes.Text;
                }
                else
                {
                    fieldType = theDataFields[selectedCriteria.VariableFieldNumber].dbType;
                    commonFieldName = theDataFields[selectedCriteria.VariableFieldNumber].dbName;
                    // Sections other than these two leave theValue empty, which is then judged by
                    // the empty-value rules.
                    switch (theCalnevioSection ?? "")
                    {
                        case "DATA ENTRY":
                            {
                                // Printing from the screen takes the values currently shown rather
                                // than the stored record. Only text and date fields are read this
                                // way; other types stay empty.
                                if (ifPrintFromScreen)
                                {
                                    switch (fieldType ?? "")
                                    {
                                        case var case1 when case1 == (FieldTypes.Text ?? ""):
                                            {
                                                theValue = theDataFieldValues[selectedCriteria.VariableFieldNumber].CurrentText;
                                                break;
                                            }
                                        case var case2 when case2 == (FieldTypes.Date_ ?? ""):
                                            {
                                                // Converted with the current culture, which is also
                                                // the culture DateTime.TryParse uses in the date
                                                // test below.
                                                theValue = theDataFieldValues[selectedCriteria.VariableFieldNumber].CurrentDate.ToString();
                                                break;
                                            }
                                    }
                                }
                                else
                                    theValue = GetDataValueFromReader(ref theCriteria[i], commonFieldName, fieldType, theDataFields, reader, recordValues);
                                break;
                            }

                        case "DATA ANALYSIS":
                            {
                                theValue = GetDataValueFromReader(ref theCriteria[i], commonFieldName, fieldType, theDataFields, reader, recordValues);
                                break;
                            }
                    }
                }

                // Text fields, including the computed stay length, are compared here. All other
                // types use the date test or the tab-delimited test further down.
                if ((fieldType ?? "") == (FieldTypes.Text ?? ""))
                {
                    // Built on first use for this criterion and reused for every later record.
                    if (selectedCriteria.TextValueLookup is null)
                    {
                        // Case-insensitive set of exact values; values containing an asterisk
                        // become regex patterns instead.
                        selectedCriteria.TextValueLookup = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
                        selectedCriteria.TextValueLookupPatterns = new List<System.Text.RegularExpressions.Regex>();
                        if (!string.IsNullOrEmpty(selectedCriteria.TextValues))
                        {
                            // TextValues is tab-separated. Blank pieces are dropped, the blank
                            // placeholder becomes the empty string so that blank records can
                            // match, and the rest are upper-cased.
                            var parsedTextValues = selectedCriteria.TextValues.Split('\t')
                                .Where(v => !string.IsNullOrWhiteSpace(v))
                                .Select(key =>
                                {
                                    if ((key ?? "") == (MacroAnalyses.BlankValuePlaceholder ?? ""))
                                        return string.Empty;
                                    return key.ToUpperInvariant();
                                });
                            
                            foreach (var key in parsedTextValues)
                            {
                                // An asterisk is a wildcard for any run of characters, including
                                // none.
                                if (ContainsAsterisk(key))
                                {
                                    // The backslash is escaped first so the escapes added
                                    // afterwards are not doubled, and dots are escaped before
                                    // asterisks become ".*". For example, E*COLI becomes
                                    // ^E.*COLI$, which matches ECOLI and E. COLI but not XECOLI.
                                    var pattern = "^" + key
                                        .Replace("\\", "\\\\")
                                        .Replace(".", "\\.")
                                        .Replace("*", ".*")
                                        .Replace("(", "\\(")
                                        .Replace(")", "\\)")
                                        .Replace("[", "\\[")
                                        .Replace("]", "\\]") + "$";
                                    // Each pattern is kept on the criterion and runs against every
                                    // later record, with case ignored.
                                    selectedCriteria.TextValueLookupPatterns.Add(new System.Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.Compiled | System.Text.RegularExpressions.RegexOptions.IgnoreCase));
                                }
                                else
                                {
                                    selectedCriteria.TextValueLookup.Add(key);
                                }
                            }
                        }
                    }

                    // An empty value can match only through the NOT_TESTED marker or the blank
                    // placeholder.
                    if (string.IsNullOrEmpty(theValue))
                    {
                        // The marker is searched with a tab on each side, the same delimiting the
                        // tab-wrapped test for other field types relies on.
                        if (!string.IsNullOrWhiteSpace(selectedCriteria.TextValues) && selectedCriteria.TextValues.Contains("\tNOT_TESTED\t"))
                        {
                            thisCriteriaResult = true;
                        }
                        else if (string.IsNullOrWhiteSpace(theValue) && selectedCriteria.TextValueLookup.Contains(string.Empty))
                        {
                            thisCriteriaResult = true;
                        }
                    }
                    else
                    {
                        // Age and length of stay are tested as numeric ranges; every other text
                        // field is matched against the value list.
                        switch (commonFieldName ?? "")
                        {
                            case var case3 when case3 == (CommonFields.Origin.Age ?? ""):
                                {
                                    // Val reads the leading number and ignores a trailing unit, so
                                    // "18m" gives 18. Math.Round rounds half to even, so "2.5"
                                    // becomes 2.
                                    int ageAmount = (int)Math.Round(Conversion.Val(theValue));
                                    float newAge = ageAmount;
                                    // The last character gives the unit; a value ending in any
                                    // other character is taken as years.
                                    char lastChar = theValue.Last();
                                    string theUnits = lastChar.ToString().NullSafeLowerInvariant();
                                    switch (theUnits ?? "")
                                    {
                                        // "18m" gives 18 / 12 = 1.5 years.
                                        case "m":
                                            {
                                                // Age in months
                                                newAge = (float)(ageAmount / 12.0d);
                                                break;
                                            }
                                        // "30d" gives 30 / 365, about 0.082 years.
                                        case "d":
                                            {
                                                // Age in days
                                                newAge = (float)(ageAmount / 365.0d);
                                                break;
                                            }
                                        // "26w" gives 26 / 52 = 0.5 years.
                                        case "w":
                                            {
                                                // Age in weeks
                                                newAge = (float)(ageAmount / 52.0d);
                                                break;
                                            }
                                    }

                                    // Both ends of the age range are inclusive, and they come from
                                    // the parameters rather than from the criterion.
                                    thisCriteriaResult = newAge >= theAgeStartValue && newAge <= theAgeEndValue;
                                    break;
                                }
                            case "LOS_HOSP":
                                {
                                    // Inclusive range read with Val, so a start of 3 and an end of
                                    // 7 accept stays of 3 to 7 days. Blank bounds read as 0.
                                    if (losHospital >= Conversion.Val(selectedCriteria.StartTextRange) && losHospital <= Conversion.Val(selectedCriteria.EndTextRange))
                                    {
                                        thisCriteriaResult = true;
                                    }

                                    break;
                                }

                            // need an answer that is case independent.

                            default:
                                {
                                    // The exact match is tried first. The patterns are tried only
                                    // when it fails, and the loop stops at the first pattern that
                                    // matches.
                                    thisCriteriaResult = selectedCriteria.TextValueLookup.Contains(theValue);
                                    if (!thisCriteriaResult)
                                    {
                                        foreach (var pattern in selectedCriteria.TextValueLookupPatterns)
                                        {
                                            thisCriteriaResult = pattern.IsMatch(theValue);
                                            if (thisCriteriaResult)
                                                break;
                                        }
                                    }

                                    break;
                                }
                        }
                    }
                }
                else
                {
                    // Non-text fields: dates are tested against a range, and any other type
                    // against the tab-delimited value list.
                    switch (fieldType ?? "")
                    {
                        case var case7 when case7 == (FieldTypes.Date_ ?? ""):
                            {
                                // Values from GetDataValueFromReader arrive as yyyy/MM/dd. An
                                // empty or unparsable value fails, and both ends are inclusive, so
                                // a value equal to StartDate or EndDate passes.
                                thisCriteriaResult = DateTime.TryParse(theValue, out DateTime actualTheValue)
                                    && actualTheValue >= selectedCriteria.StartDate
                                    && actualTheValue <= selectedCriteria.EndDate;
                                break;
                            }
                        default:
                            {
                                // Wrapping the value in tabs forces a whole-entry match against
                                // the upper-cased list. With only AB listed, the value B is
                                // rejected even though AB contains it.
                                var valueWhichMustBeInside = $"{'\t'}{theValue.NullSafeUpperInvariant()}{'\t'}";
                                thisCriteriaResult = selectedCriteria.TextValues.NullSafeUpperInvariant().Contains(valueWhichMustBeInside);
                                break;
                            }
                    }
                }

                // AND mode: the record passes only while every criterion passes. ExcludeIsolate
                // inverts a criterion, so a matching excluded value makes it fail.
                if (!theOrCriteria)
                {
                    if (thisCriteriaResult)
                    {
                        if (selectedCriteria.ExcludeIsolate)
                            foundDesiredValue = false;
                        else
                            foundDesiredValue = true;
                    }
                    else if (selectedCriteria.ExcludeIsolate)
                        foundDesiredValue = true;
                    else
                        foundDesiredValue = false;
                    // The first failing criterion decides the AND result and ends the loop.
                    if (!foundDesiredValue)
                        critiriaChangesOutcome = true;
                }
                else
                {
                    // OR mode uses the same inversion, but the first passing criterion decides the
                    // result.
                    if (thisCriteriaResult)
                    {
                        if (selectedCriteria.ExcludeIsolate)
                            foundDesiredValue = false;
                        else
                            foundDesiredValue = true;
                    }
                    else if (!selectedCriteria.ExcludeIsolate)
                        foundDesiredValue = false;
                    else
                        foundDesiredValue = true;
                    if (foundDesiredValue)
                        critiriaChangesOutcome = true;
                }

                // When no criterion is decisive, the last one evaluated gives the result.
                if (critiriaChangesOutcome)
                {
                    break;
                }
            }

            // Written back only once, after the loop, so the caller sees the final outcome.
            ifMeetsTextAndDateCriteria = foundDesiredValue;
        }

        /// <summary>
        /// Reads one criterion's field from reader, or from recordValues when reader is null. It
        /// returns the value trimmed, or empty when nothing usable is found. Text fields come back
        /// as stored, except the specimen type, which is turned into a specimen code. Dates come
        /// back as invariant yyyy/MM/dd so the date test can parse them, and any other field type
        /// returns empty. The criterion is passed by reference but only read here.
        /// </summary>
        private static string GetDataValueFromReader(ref TorroTec.Criteria selectedCriteria, string fieldName, string fieldType, TorroTec.DataField[] theDataFields, IDataReader reader, Dictionary<string, object> recordValues)
        {
            var theValue = string.Empty;

            switch (fieldType ?? "")
            {
                case var case1 when case1 == (FieldTypes.Text ?? ""):
                    {
                        switch (fieldName ?? "")
                        {
                            case var @case when @case == (CommonFields.Specimen.SpecimenType ?? ""):
                                {
                                    // The specimen type is stored as a number and read through its
                                    // own lab field number, not through the criterion's field.
                                    string specimenSourceNumber = GetDataFieldText(s_labFieldsFieldNumber.SpecimenTypeNumber, reader, recordValues);
                                    switch (specimenSourceNumber ?? "")
                                    {
                                        case "20": // New Code specimen other put into source site
                                            {
                                                // Code 20 does not use its own slot; it is mapped
                                                // through entry 18 of the position list.
                                                theValue = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[18]].SpecimenCode;
                                                break;
                                            }
                                        case "90": // specimen source not specified
                                            {
                                                // For code 90 the criterion's own field value is
                                                // returned as stored.
                                                if (reader != null)
                                                {
                                                    theValue = reader[theDataFields[selectedCriteria.VariableFieldNumber].dbName].NullSafeString();
                                                }
                                                else
                                                {
                                                    theValue = recordValues[theDataFields[selectedCriteria.VariableFieldNumber].dbName].NullSafeString();
                                                }

                                                break;
                                            }

                                        default:
                                            {
                                                // Numbers that do not parse as integers, or that lie
                                                // beyond the position list's upper bound, leave the
                                                // value empty.
                                                if (int.TryParse(specimenSourceNumber, out int specimenSourceIndex) && specimenSourceIndex <= Information.UBound(Globals.s_specimenTypeNumberListPositions, 1))
                                                {
                                                    // The number picks a slot in the position list, and
                                                    // that slot indexes the specimen table.
                                                    theValue = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[specimenSourceIndex]].SpecimenCode;
                                                }

                                                break;
                                            }
                                    }

                                    break;
                                }

                            default:
                                {
                                    if (reader != null)
                                    {
                                        theValue = reader[theDataFields[selectedCriteria.VariableFieldNumber].dbName].NullSafeString();
                                    }
                                    else
                                    {
                                        theValue = recordValues[theDataFields[selectedCriteria.VariableFieldNumber].dbName].NullSafeString();
                                    }

                                    break;
                                }
                        }

                        break;
                    }
                case var case2 when case2 == (FieldTypes.Date_ ?? ""):
                    {
                        if (reader != null)
                        {
                            // Only values that are recognised as dates and are not
                            // DateTime.MinValue give a result; anything else stays empty.
                            if (Information.IsDate(reader[theDataFields[selectedCriteria.VariableFieldNumber].dbName]))
                            {
                                DateTime theDate = reader[theDataFields[selectedCriteria.VariableFieldNumber].dbName].NullSafeDate();
                                if (theDate != DateTime.MinValue)
                                {
                                    // The invariant format keeps the text the same whatever the
                                    // user's culture.
                                    theValue = theDate.ToInvarientString("yyyy/MM/dd");
                                }
                            }
                        }
                        else if (Information.IsDate(recordValues[theDataFields[selectedCriteria.VariableFieldNumber].dbName]))
                        {
                            DateTime theDate = recordValues[theDataFields[selectedCriteria.VariableFieldNumber].dbName].NullSafeDate();
                            if (theDate != DateTime.MinValue)
                            {
                                theValue = theDate.ToInvarientString("yyyy/MM/dd");
                            }
                        }

                        break;
                    }
            }

            // Returns early for an empty value so that Trim is called only on a non-empty string.
            if (string.IsNullOrEmpty(theValue))
                return string.Empty;

            return theValue.Trim();
        }

        /// <summary>
        /// Tells whether the drug at theDrugIndex is among the user's chosen antibiotics, and is
        /// always true when all antibiotics are selected. Indices up to the lab drug list's upper
        /// bound are drug numbers themselves. Larger indices point into the extra breakpoint list,
        /// offset by that bound. The index is passed by reference but not changed.
        /// </summary>
        private static bool IfAntibioticSelectedByUser(ref int theDrugIndex)
        {
            int i;
            bool usingAllAntibiotics;
            int drugNumber;

            bool result;
            if (Globals.Analysis.AllAntibiotics)
            {
                usingAllAntibiotics = true;
            }
            else
            {
                usingAllAntibiotics = false;
                if (theDrugIndex <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                {
                    drugNumber = theDrugIndex;
                }
                else
                {
                    // Example: with a lab drug upper bound of 30, index 32 reads extra breakpoint
                    // entry 2 and uses its drug number.
                    drugNumber = Globals.s_analysisCurrentDrugAdditionalBreakpoints[theDrugIndex - Information.UBound(Globals.s_analysisCurrentLabDrugs, 1)].DrugNumber;
                }

                // The chosen list is read from 1. Despite its name, usingAllAntibiotics becomes
                // true when the drug is found there.
                int loopTo = Information.UBound(Globals.Analysis.HistogramAntibiotics, 1);
                for (i = 1; i <= loopTo; i++)
                {
                    if (Globals.Analysis.HistogramAntibiotics[i] == drugNumber)
                    {
                        usingAllAntibiotics = true;
                        break;
                    }
                }
            }

            result = usingAllAntibiotics;
            return result;
        }

        /// <summary>
        /// Sets up and starts a file-output isolate listing limited to fixed groups of
        /// drug-resistant organisms. InitializeAnalysis runs first and the settings follow it, so
        /// whatever it assigns to these globals is overwritten below. Each enabled group adds its
        /// organism codes before BeginAnalysis is called with the run flags.
        /// </summary>
        private static void ReadRunSpecialCalnevioModule(ref bool ifKeepAnalysisTempFile, ref bool ifInitializeCheckSameDataset, ref FileNameInfo[] theQuickAnalysisFiles, ref OutputModes theQuickAnalysisOutputChoice, ref AnalysisExportFiles theOutputFileInfo)
        {
            string organismCodes = string.Empty;
            // Cleared before the run so that an earlier cancel does not stop this analysis.
            Globals.CancelAnalysis = false;
            InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);
            ref Analysis argAnalysis = ref Globals.Analysis;
            argAnalysis.Study = AnalysisStudyTypes.IsolateListing;
            argAnalysis.LineListingAndSummary = false;
            argAnalysis.OutputMode = OutputModes.File;
            argAnalysis.ListingSummaryColumnVariable = 1;
            argAnalysis.ProfileSummaryColumnVariable = 1;
            Globals.s_analysisOptions.UseExpertInterpretations = true;
            // ToArray gives the analysis its own array, so later changes to the caller's array do
            // not reach it.
            Globals.s_analysisFiles = theQuickAnalysisFiles.ToArray();
            Globals.s_analysisExportFiles = theOutputFileInfo;

            // add MDROs to organisms for analysis
            _ = theQuickAnalysisOutputChoice;
            // The flags are set on the module-level m_MDROOrganisms, so they remain set after this
            // method returns. With these values every group below is added, and MRSA alone is
            // enough to add the sau code.
            ref var argmDROOrganisms = ref m_MDROOrganisms;
            argmDROOrganisms.IncludeMRSA = true;
            argmDROOrganisms.IncludeMSSA = false;
            argmDROOrganisms.IncludeVRE = true;
            argmDROOrganisms.IncludeMDRkpn = true;
            argmDROOrganisms.IncludeMDRAcinetobacter = true;
            argmDROOrganisms.IncludeCdifficile = true;
            // The non-short-circuit OR evaluates both flags; either one adds the same organism
            // code.
            if (argmDROOrganisms.IncludeMRSA | argmDROOrganisms.IncludeMSSA)
            {
                string localorgCodeSelected = "sau";
                bool localorgAlreadySelected = false;
                // organismCodes gathers the codes across calls, and each call gets its own
                // already-selected flag.
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref localorgCodeSelected, ref organismCodes, ref localorgAlreadySelected);
            }

            if (argmDROOrganisms.IncludeVRE)
            {
                // This group adds three codes, with one call per code.
                string localorgCodeSelected1 = "efa";
                bool localorgAlreadySelected1 = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref localorgCodeSelected1, ref organismCodes, ref localorgAlreadySelected1);
                string localorgCodeSelected2 = "efm";
                bool localorgAlreadySelected2 = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref localorgCodeSelected2, ref organismCodes, ref localorgAlreadySelected2);
                string localorgCodeSelected3 = "ent";
                bool localorgAlreadySelected3 = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref localorgCodeSelected3, ref organismCodes, ref localorgAlreadySelected3);
            }

            if (argmDROOrganisms.IncludeMDRkpn)
            {
                string localorgCodeSelected4 = "kpn";
                bool localorgAlreadySelected4 = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref localorgCodeSelected4, ref organismCodes, ref localorgAlreadySelected4);
            }

            if (argmDROOrganisms.IncludeMDRAcinetobacter)
            {
                string localorgCodeSelected5 = "aba";
                bool localorgAlreadySelected5 = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref localorgCodeSelected5, ref organismCodes, ref localorgAlreadySelected5);
            }

            if (argmDROOrganisms.IncludeCdifficile)
            {
                // This group also adds three codes, with one call per code.
                string localorgCodeSelected6 = "cdf";
                bool localorgAlreadySelected6 = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref localorgCodeSelected6, ref organismCodes, ref localorgAlreadySelected6);
                string localorgCodeSelected7 = "cd+";
                bool localorgAlreadySelected7 = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref localorgCodeSelected7, ref organismCodes, ref localorgAlreadySelected7);
                string localorgCodeSelected8 = "cd-";
                bool localorgAlreadySelected8 = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref localorgCodeSelected8, ref organismCodes, ref localorgAlreadySelected8);
            }

            // BeginAnalysis takes every flag by reference, so each needs a local variable.
            // Statistics are initialised unless batch mode is on.
            int missingResultDDuplicate = 0;
            bool initializeStats = ! Globals.s_batchMode;
            bool customPrint = false;
            bool compareOrganisms = true;
            bool checkNewOutputFileExists = false;
            bool rerunAnalysis = false;
            BeginAnalysis(ref missingResultDDuplicate, ref initializeStats, ref customPrint, ref ifKeepAnalysisTempFile, ref compareOrganisms, ref ifInitializeCheckSameDataset, ref rerunAnalysis);
        }

        /// <summary>
        /// Counts one isolate for the current organism and column according to the one-per-patient
        /// option. It passes the record to ProcessRecord for the first-isolate and EARSNet options.
        /// The by-antibiotic and adjusted options do no counting here and only summarise the
        /// pending episode. Every call ends by starting a new episode window at the current
        /// specimen date. The counters and the per-column patient flags are cleared by
        /// TabulatePreviousOrganismOrSummaryValue.
        /// </summary>
        private static void TallyIsolateOnePerPatient(SQLiteConnection inputConnection, SQLiteDataReader inputReader, Organism currentRecordOrg, int currentColumn, ExpertRule[] expertRulesThisOrganism, int currentSpecimenTypeNumber, DateTime currentSpecimenDate, ref DateTime firstSpecimenDate, ref bool firstEarssBloodTaken, ref bool firstEarssCSFTaken, bool analysisRequiresInterpretations, bool newPatient)
        {
            switch (Globals.s_analysisOptions.OnePerPatientOption)
            {
                case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                    {
                        // FirstIsolate, FirstIsolateWithAbxResults
                        s_thisOrganismRecordCount = s_thisOrganismRecordCount + 1L;
                        Globals.s_numIsolatesByColumn[currentColumn] += 1;
                        // Every isolate is counted, but a patient is counted in a column only once
                        // until the flags are cleared.
                        if (s_patientColumnFlag[currentColumn] == false)
                        {
                            Globals.s_numPatientsByColumn[currentColumn] += 1;
                            s_patientColumnFlag[currentColumn] = true;
                        }

                        ProcessRecord(inputConnection, inputReader, ref expertRulesThisOrganism, currentRecordOrg, analysisRequiresInterpretations, newPatient);
                        break;
                    }
                case AnalysisOptions.OnePerPatientOptions.AverageResultByAbx:
                case AnalysisOptions.OnePerPatientOptions.MostResistantResultByAbx:
                case AnalysisOptions.OnePerPatientOptions.MostSusceptibleResultByAbx:
                case AnalysisOptions.OnePerPatientOptions.OneResultForEachInterpretationByAbx:
                case AnalysisOptions.OnePerPatientOptions.FirstIsolate_Adjusted:
                    {
                        // The pending episode is summarised only once records have been counted
                        // for this organism, because the first record has nothing to close.
                        if (s_thisOrganismRecordCount != 0L)
                        {
                            RisAnalysisRoutines.RisInSummarizeEpisodePhenotype();
                        }

                        break;
                    }
                case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                    {
                        s_thisOrganismRecordCount += 1L;
                        ProcessRecord(inputConnection, inputReader, ref expertRulesThisOrganism, currentRecordOrg, analysisRequiresInterpretations, newPatient);
                        // Both flags are cleared and then only the one for this specimen's type is
                        // set, so at most one of them is true.
                        firstEarssBloodTaken = false;
                        firstEarssCSFTaken = false;
                        switch (currentSpecimenTypeNumber)
                        {
                            case 12: // b, blood
                                {
                                    firstEarssBloodTaken = true;
                                    break;
                                }
                            case 13: // f, csf
                                {
                                    firstEarssCSFTaken = true;
                                    break;
                                }
                        }

                        break;
                    }
            }

            // Counted on every call, whatever the option.
            s_iterationCountOrgSelection += 1L;
            if (Globals.s_analysisOptions.PhenotypeDefinitionUse)
            {
                if (Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                {
                    // A new one-element array lets the next episode collect its phenotypes from
                    // scratch.
                    s_currentEpisodePhenotypes = new string[1];
                }
            }

            // The current specimen becomes the start of the next episode window.
            firstSpecimenDate = currentSpecimenDate;
        }

        /// <summary>
        /// Closes out the previous organism or summary group and resets the per-group state before
        /// the next record is handled. On the first record nothing is written out, but the resets
        /// still run. The column counts, the patient flags and the previous-record values (cleared
        /// through their ref parameters) always start over. The organism record and patient counts
        /// are kept only while organisms are grouped and the group has not changed.
        /// </summary>
        private static void TabulatePreviousOrganismOrSummaryValue(SQLiteConnection inputConnection, bool analyzeBySummaryVariable, DateTime currentSpecimenDate, ref DateTime previousSpecimenDate, string currentSummaryValue1, string currentSummaryValue2, string currentSummaryValue3, bool firstRecord, ref DateTime firstSpecimenDate, string previousRowsOrganism, ref string previousCountryLab, ref string previousPatientID, ref string previousResistancePhenotype, string previousSummaryValue1, string previousSummaryValue2, string previousSummaryValue3, string summaryRowVariable1, string summaryRowVariable2, string summaryRowVariable3)
        {
            if (firstRecord == false)
            {
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.DILImages:
                        {
                            // do nothing
                            break;
                        }

                    case AnalysisStudyTypes.ScatterplotSameTestMethod:
                        {
                            // do nothing
                            break;
                        }

                    case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                        {
                            // do nothing
                            break;
                        }

                    case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                        {
                            // do nothing
                            break;
                        }

                    case AnalysisStudyTypes.MultiFileRisAndDistributions:
                        {
                            // do nothing
                            break;
                        }

                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            ResistanceProfileRoutines.ResistanceProfileOrgTotals(inputConnection, previousRowsOrganism);
                            break;
                        }

                    case AnalysisStudyTypes.RIS:
                    case AnalysisStudyTypes.SusceptibilitySummary:
                        {
                            // These options merge results across an episode, so the last episode
                            // is still unsummarised and must be summarised before output.
                            switch (Globals.s_analysisOptions.OnePerPatientOption)
                            {
                                // FirstIsolate, FirstIsolateWithAbxResults
                                case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                                case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                                case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                                    {
                                        // nothing to do
                                        break;
                                    }
                                default:
                                    {
                                        RisAnalysisRoutines.RisInSummarizeEpisodePhenotype();
                                        if (Globals.s_analysisOptions.PhenotypeDefinitionUse)
                                        {
                                            if (Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype)
                                            {
                                                s_currentEpisodePhenotypes = new string[1];
                                            }
                                        }

                                        firstSpecimenDate = currentSpecimenDate;
                                        break;
                                    }
                            }

                            // Without grouping, every organism change writes out its results and
                            // restarts the statistics. && binds tighter than ||, so this reads as
                            // the RIS test or the summary test.
                            if (Globals.Analysis.Study == AnalysisStudyTypes.RIS && s_groupOrganisms == false && s_groupOrganismCodeIteration == false || Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary && Globals.Analysis.GroupOrganismsUser == false)
                            {
                                RisAnalysisRoutines.RisOut(inputConnection, previousRowsOrganism, ref previousSummaryValue1, ref previousSummaryValue2, ref previousSummaryValue3);
                                bool initializeFlag = false;
                                // Sized from the upper bounds of both drug lists.
                                int numberOfDrugs = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                                RisAnalysisRoutines.InitializeRisStats(ref initializeFlag, ref numberOfDrugs);
                            }
                            else
                            {
                                // With grouping, output happens only when a summary value changes
                                // for a row variable other than the organism, compared after
                                // SmartLowerCase. Example: if variable 1 is the organism and it
                                // changes from X to Y, nothing is written; if variable 2 is a ward
                                // and it changes from A to B, the results are written.
                                if ((modDatabaseTools.SmartLowerCase(currentSummaryValue1) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue1) ?? "") && (summaryRowVariable1 ?? "") != (CommonFields.Microbiology.Organism ?? "") || (modDatabaseTools.SmartLowerCase(currentSummaryValue2) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue2) ?? "") && (summaryRowVariable2 ?? "") != (CommonFields.Microbiology.Organism ?? "") || (modDatabaseTools.SmartLowerCase(currentSummaryValue3) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue3) ?? "") && (summaryRowVariable3 ?? "") != (CommonFields.Microbiology.Organism ?? ""))
                                {
                                    RisAnalysisRoutines.RisOut(inputConnection, previousRowsOrganism, ref previousSummaryValue1, ref previousSummaryValue2, ref previousSummaryValue3);
                                    bool initializeFlag = false;
                                    int numberOfDrugs = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                                    RisAnalysisRoutines.InitializeRisStats(ref initializeFlag, ref numberOfDrugs);
                                }
                            }

                            break;
                        }

                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        {
                            if (analyzeBySummaryVariable == true)
                            {
                                // Summary totals are written only when listing by summary
                                // variable.
                                IsolateListingRoutines.VariableSumInfo(inputConnection, previousSummaryValue1, previousSummaryValue2, previousSummaryValue3);
                            }

                            break;
                        }

                    case AnalysisStudyTypes.BacTrack:
                        {
                            BacTrackRoutines.SaveBactrackDictionaryInfo(previousRowsOrganism);
                            break;
                        }

                    case AnalysisStudyTypes.ClusterAlerts:
                        {
                            // Summary totals are written here only when cluster alerts do not need
                            // profiles and the listing is by summary variable.
                            if (m1_ClusterAlertsNeedsProfiles == false)
                            {
                                if (analyzeBySummaryVariable == true)
                                {
                                    IsolateListingRoutines.VariableSumInfo(inputConnection, previousSummaryValue1, previousSummaryValue2, previousSummaryValue3);
                                }
                            }

                            break;
                        }
                }
            }

            // Fresh arrays with slots 0 to 200 hold the next group's column counts.
            Globals.s_numIsolatesByColumn = new int[201];
            Globals.s_numPatientsByColumn = new int[201];
            s_patientColumnFlag = new bool[201];
            // Clearing the previous patient values makes CheckIfNewPatient treat the next record
            // as a new patient.
            previousCountryLab = string.Empty;
            previousPatientID = string.Empty;
            previousSpecimenDate = DateTime.MinValue;
            previousResistancePhenotype = string.Empty;
            // Decides whether the organism counts restart. Most studies reset them and return
            // here, while those that break fall through to the grouping check at the end.
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ResistanceProfiles:
                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                case AnalysisStudyTypes.BacTrack:
                    {
                        s_thisOrganismRecordCount = 0L;
                        s_thisOrganismPatientCount = 0L;
                        return;
                    }
                case AnalysisStudyTypes.RIS:
                    {
                        // With organism grouping the counts carry over the group; the break
                        // reaches the final check, which then skips the reset as well.
                        if (s_groupOrganisms == false)
                        {
                            s_thisOrganismRecordCount = 0L;
                            s_thisOrganismPatientCount = 0L;
                            return;
                        }

                        break;
                    }
                case AnalysisStudyTypes.SusceptibilitySummary:
                    {
                        if (Globals.Analysis.GroupOrganismsUser == false)
                        {
                            s_thisOrganismRecordCount = 0L;
                            s_thisOrganismPatientCount = 0L;
                            return;
                        }
                        else if ((modDatabaseTools.SmartLowerCase(currentSummaryValue1) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue1) ?? "") && (summaryRowVariable1 ?? "") != (CommonFields.Microbiology.Organism ?? "") || (modDatabaseTools.SmartLowerCase(currentSummaryValue2) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue2) ?? "") && (summaryRowVariable2 ?? "") != (CommonFields.Microbiology.Organism ?? "") || (modDatabaseTools.SmartLowerCase(currentSummaryValue3) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue3) ?? "") && (summaryRowVariable3 ?? "") != (CommonFields.Microbiology.Organism ?? ""))
                        {
                            s_thisOrganismRecordCount = 0L;
                            s_thisOrganismPatientCount = 0L;
                            return;
                        }

                        return;
                    }

                case AnalysisStudyTypes.DILImages:
                case AnalysisStudyTypes.ScatterplotSameTestMethod:
                case AnalysisStudyTypes.ScatterplotDifferentTestMethod:
                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        // These studies fall through to the final grouping check.
                        break;
                    }

                case AnalysisStudyTypes.ClusterAlerts:
                    {
                        s_thisOrganismRecordCount = 0L;
                        s_thisOrganismPatientCount = 0L;
                        return;
                    }
            }

            // Reached only by studies that break out of the switch; the counts carry over while
            // organisms are grouped.
            if (!s_groupOrganisms)
            {
                s_thisOrganismRecordCount = 0L;
                s_thisOrganismPatientCount = 0L;
            }
        }


        /// <summary>
        /// Tells whether the current record starts a new patient compared with the previous one.
        /// Patient IDs are compared without regard to case. The lab value is compared exactly, and
        /// it is ignored when currentCountry is CHL. A blank current ID always counts as a new
        /// patient, so records without an ID are never merged. Example: previous AB12 at lab X and
        /// current ab12 at lab X give false; at lab Y they give true, except for CHL.
        /// </summary>
        private static bool CheckIfNewPatient(string currentCountry, string currentCountryLab, string currentPatientID, string previousCountryLab, string previousPatientID)
        {
            if (currentCountry == "CHL")
            {
                return currentPatientID.NullSafeUpperInvariant() != previousPatientID.NullSafeUpperInvariant()
                    || string.IsNullOrWhiteSpace(currentPatientID);
            }
            else if (currentPatientID.NullSafeUpperInvariant() != previousPatientID.NullSafeUpperInvariant()
                    || (currentCountryLab ?? "") != (previousCountryLab ?? ""))
            {
                return true;
            }

            // The ID and lab match here, so this is the same patient unless the ID is blank.
            return string.IsNullOrWhiteSpace(currentPatientID);
        }
    }
}
