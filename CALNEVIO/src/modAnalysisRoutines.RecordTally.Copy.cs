/*
 * Filters records against user criteria and keeps the running counts for analysis runs. A record's
 * value for each criterion comes from an open data reader, from a dictionary of record values, or
 * from on-screen data entry fields, and is then tested as text, age, length of stay, date or
 * tab-delimited token. The lookup sets and wildcard patterns for each criterion are built on first
 * use and stored on the Criteria structs passed by ref, so later records reuse them. The tallying
 * methods share module-level counters and per-column arrays: each record is counted under the
 * active one-per-patient option, and a finished organism or summary group is flushed before those
 * counters are reset for the next one. A separate routine sets fixed options and organism codes
 * and then starts an isolate-listing run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

using System.Data.SQLite;

using TorroTec;


namespace CALNEVIO
{
    #pragma warning disable 108
    static partial class modAnalysisRoutines
    #pragma warning restore 108
    {
        /// <summary>
        /// Sets ifMeetsTextAndDateCriteria by testing the record against criteria 1..UBound in
        /// order; index 0 is skipped. In AND mode the loop stops at the first criterion that fails,
        /// and in OR mode at the first that passes. The last evaluated criterion decides the
        /// outcome. If there are no criteria, the incoming value is returned unchanged.
        /// </summary>
        private static void CheckTextAndDateCriteriaAgainstReader(
          string theCalnevioSection,
          bool ifPrintFromScreen,
          Criteria[] theCriteria,
          bool theOrCriteria,
          DataField[] theDataFields,
          DataFieldOtherInfo[] theDataFieldValues,
          System.Data.IDataReader reader,
          Dictionary<string, object> recordValues,
          ref bool ifMeetsTextAndDateCriteria,
          float theAgeStartValue,
          float theAgeEndValue)
        {
            bool ifCriteriaMet;

            // Declared outside the loop, so these keep their values between criteria; each found
            // criterion sets them again before use.
            string criteria_VariableDbName = string.Empty;
            string criteria_VariableType = string.Empty;
            // Set only on the length-of-stay path (VariableFieldNumber == -1). It is read only by
            // the LOS_HOSP case, which only that path can reach.
            int los = default;
            string currentValue;

            // The caller's value is the starting result, so an empty criteria array leaves it as
            // it was.
            ifCriteriaMet = ifMeetsTextAndDateCriteria;
            
            
            int loopTo = Information.UBound(theCriteria, 1);
            for (int criteriaIndex = 1; criteriaIndex <= loopTo; criteriaIndex++)
            {
                currentValue = string.Empty;
                bool criteriaMet = false;
                bool ifValueNotTested = false;
                // Taken by ref so that the lookup set and patterns built below are stored on the
                // array element itself and reused for later records.
                ref var argc = ref theCriteria[criteriaIndex];
                if (!argc.CriteriaFoundInFile)
                {
                    // The criterion is not in the file, so it counts as failed. ifValueNotTested
                    // stays false, so the loop goes on and a later criterion's outcome can replace
                    // this false.
                    ifCriteriaMet = false;
                }
                else
                {
                    // VariableFieldNumber -1 marks the length-of-stay criterion. Its value is
                    // derived from two dates instead of being read from a field.
                    if (argc.VariableFieldNumber == -1)
                    {
                        if (reader is object)
                        {
                            // The reader is preferred when one is open; the recordValues
                            // dictionary is used only when reader is null.
                            if (Information.IsDate(reader[CommonFields.Location.DateOfAdmission]) && Information.IsDate(reader[CommonFields.Specimen.SpecimenDate]))
                            {
                                // The count is inclusive: the day difference plus one. For
                                // example, admission on the 1st and specimen on the 3rd gives 2 +
                                // 1 = 3 days.
                                los = (int)(DateAndTime.DateDiff(DateInterval.Day, Conversions.ToDate(reader[CommonFields.Location.DateOfAdmission]), Conversions.ToDate(reader[CommonFields.Specimen.SpecimenDate]), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1);
                                currentValue = Conversions.ToString(los);
                            }
                            else
                            {
                                // Missing or invalid dates give -1 and an empty value, so the
                                // empty-text branch below decides the criterion and the range
                                // check is never reached.
                                los = -1;
                                currentValue = string.Empty;
                            }
                        }
                        else if (Information.IsDate(recordValues[CommonFields.Location.DateOfAdmission]) && Information.IsDate(recordValues[CommonFields.Specimen.SpecimenDate]))
                        {
                            los = (int)(DateAndTime.DateDiff(DateInterval.Day, Conversions.ToDate(recordValues[CommonFields.Location.DateOfAdmission]), Conversions.ToDate(recordValues[CommonFields.Specimen.SpecimenDate]), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1);
                            currentValue = Conversions.ToString(los);
                        }
                        else
                        {
                            los = -1;
                            currentValue = string.Empty;
                        }

                        // The criterion is treated as Text under the name LOS_HOSP, which sends it
                        // to the numeric range case further down.
                        criteria_VariableDbName = "LOS_HOSP";
                        criteria_VariableType = FieldTypes.Text;
                    }
                    else
                    {
                        criteria_VariableType = theDataFields[argc.VariableFieldNumber].dbType;
                        criteria_VariableDbName = theDataFields[argc.VariableFieldNumber].dbName;
                        // For a section other than these two, currentValue stays empty and the
                        // criterion is judged as a blank value.
                        switch (theCalnevioSection ?? "")
                        {
                            case "DATA ENTRY":
                                {
                                    // When printing from the entry screen, values come from the
                                    // form's field state instead of the database. Text fields use
                                    // CurrentText, and date fields use CurrentDate formatted in
                                    // the current culture.
                                    if (ifPrintFromScreen)
                                    {
                                        switch (criteria_VariableType ?? "")
                                        {
                                            case object _ when criteria_VariableType == (FieldTypes.Text ?? ""):
                                                {
                                                    currentValue = theDataFieldValues[argc.VariableFieldNumber].CurrentText;
                                                    break;
                                                }

                                            case object _ when criteria_VariableType == (FieldTypes.Date_ ?? ""):
                                                {
                                                    currentValue = theDataFieldValues[argc.VariableFieldNumber].CurrentDate.ToString();
                                                    break;
                                                }
                                        }
                                    }
                                    else
                                    {
                                        currentValue = GetDataValueFromReader(ref theCriteria[criteriaIndex], criteria_VariableDbName, criteria_VariableType, theDataFields, reader, recordValues);
                                    }

                                    break;
                                }

                            case "DATA ANALYSIS":
                                {
                                    currentValue = GetDataValueFromReader(ref theCriteria[criteriaIndex], criteria_VariableDbName, criteria_VariableType, theDataFields, reader, recordValues);

                                    break;
                                }
                        }
                    }

                    // The lookup is built once per criterion. Plain keys go into a
                    // case-insensitive set, and keys with an asterisk become anchored regexes.
                    if ((criteria_VariableType ?? "") == (FieldTypes.Text ?? "") && (argc.TextValueLookup is null))
                    {
                        argc.TextValueLookup = new HashSet<string>(StringComparer.InvariantCultureIgnoreCase);
                        argc.TextValueLookupPatterns = new List<System.Text.RegularExpressions.Regex>();

                        if (!string.IsNullOrEmpty(argc.TextValues))
                        {

                            // TextValues is tab-delimited, and blank entries are dropped. The
                            // blank-value placeholder maps to an empty string, so "match empty"
                            // can be found in the set. Other keys are upper-cased, although the
                            // set ignores case anyway.
                            foreach (var key in argc.TextValues.Split('\t').Where(v => !string.IsNullOrWhiteSpace(v)).Select(key => ((key ?? "") == (MacroAnalyses.BlankValuePlaceholder ?? "")) ? string.Empty : key.ToUpperInvariant()))
                            {
                                if (ContainsAsterisk(key))
                                {
                                    // The wildcard key becomes an anchored pattern, for example
                                    // E*COLI becomes ^E.*COLI$. Backslashes are escaped first so
                                    // that the backslashes added by later replacements are not
                                    // escaped a second time.
                                    string pattern = "^" + Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(key, @"\", @"\\"), ".", @"\."), "*", ".*"), "(", @"\("), ")", @"\)"), "[", @"\["), "]", @"\]") + "$";
                                    argc.TextValueLookupPatterns.Add(new Regex(pattern, RegexOptions.IgnoreCase | RegexOptions.Compiled));
                                }
                                else
                                {
                                    argc.TextValueLookup.Add(key);
                                }
                            }
                        }
                    }

                    // An empty text value is settled here, which keeps the age case below from
                    // calling Last() on an empty string.
                    if ((criteria_VariableType ?? "") == (FieldTypes.Text ?? "") && string.IsNullOrEmpty(currentValue))
                    {
                        // A NOT_TESTED token in the tab-delimited list accepts records with no
                        // value. The check needs tabs on both sides of the token.
                        if (!string.IsNullOrWhiteSpace(argc.TextValues) && argc.TextValues.Contains("\tNOT_TESTED\t"))
                        {
                            criteriaMet = true;
                        }
                        else if (string.IsNullOrWhiteSpace(currentValue) && argc.TextValueLookup.Contains(string.Empty))
                        {
                            criteriaMet = true;
                        }
                    }
                    else
                    {
                        switch (criteria_VariableType ?? "")
                        {
                            case object _ when criteria_VariableType == (FieldTypes.Text ?? ""):
                                {
                                    switch (criteria_VariableDbName ?? "")
                                    {
                                        case object _ when criteria_VariableDbName == (CommonFields.Origin.Age ?? ""):
                                            {
                                                // Val reads the leading number and ignores a
                                                // trailing unit letter. A value with no unit letter
                                                // is taken as years.
                                                int ageVal = (int)Math.Round(Conversion.Val(currentValue));
                                                float ageInYears = ageVal;
                                                var lastChar = currentValue.Last();
                                                // The unit suffix converts the age to years. For
                                                // example, "18m" gives 18 / 12 = 1.5, "3w" gives 3 /
                                                // 52, and "30d" gives 30 / 365.
                                                switch ((String_Ext.NullSafeLowerInvariant(lastChar.ToString()) ?? ""))
                                                {
                                                    case "m":
                                                        {
                                                            ageInYears = (float)(ageVal / 12.0d); break;
                                                        }

                                                    case "d":
                                                        {
                                                            ageInYears = (float)(ageVal / 365.0d); break;
                                                        }

                                                    case "w":
                                                        {
                                                            ageInYears = (float)(ageVal / 52.0d); break;
                                                        }
                                                }

                                                // Age is compared with the method's own age bounds,
                                                // inclusive at both ends, not with the criterion's
                                                // text ranges.
                                                criteriaMet = ageInYears >= theAgeStartValue && ageInYears <= theAgeEndValue;
                                                break;
                                            }

                                        case "LOS_HOSP":
                                            {
                                                // Inclusive numeric range taken from the criterion's
                                                // text bounds. For example, a start of "2" and an
                                                // end of "7" accept stays of 2 through 7 days.
                                                if (los >= Conversion.Val(argc.StartTextRange) && los <= Conversion.Val(argc.EndTextRange))
                                                {
                                                    criteriaMet = true;
                                                }

                                                break;
                                            }

                                        default:
                                            {
                                                // An exact match against the case-insensitive set is
                                                // tried first. The regex patterns are scanned only
                                                // on a miss, stopping at the first one that matches.
                                                criteriaMet = argc.TextValueLookup.Contains(currentValue);

                                                if (!criteriaMet)
                                                {
                                                    foreach (var rgx in argc.TextValueLookupPatterns)
                                                    {
                                                        criteriaMet = rgx.IsMatch(currentValue);
                                                        if (criteriaMet)
                                                            break;
                                                    }
                                                }

                                                break;
                                            }
                                    }

                                    break;
                                }

                            case object _ when criteria_VariableType == (FieldTypes.Date_ ?? ""):
                                {
                                    // Values read from the database arrive as yyyy/MM/dd. The
                                    // range is inclusive, and a value that does not parse fails
                                    // the criterion.
                                    if (DateTime.TryParse(currentValue, out var cellValue) && cellValue >= argc.StartDate && cellValue <= argc.EndDate)
                                    {
                                        criteriaMet = true;
                                    }

                                    break;
                                }

                            default:
                                {
                                    // Other field types are matched as whole tab-delimited tokens,
                                    // ignoring case. For example, "r" becomes "\tR\t", which is
                                    // found in "\tS\tR\t" but not in "\tRR\t".
                                    string findText = String_Ext.NullSafeUpperInvariant(string.Format("{0}{1}{0}", "\t", currentValue));
                                    criteriaMet = String_Ext.NullSafeUpperInvariant(argc.TextValues).Contains(findText);
                                    break;
                                }
                        }
                    }
                    
                    // AND mode. ExcludeIsolate inverts the outcome: a match on an excluding
                    // criterion fails, and a non-match passes.
                    if (!theOrCriteria)
                    {
                        if (criteriaMet)
                        {
                            // Conditions MUST all be met
                            if (argc.ExcludeIsolate)
                            {
                                ifCriteriaMet = false;
                            }
                            else
                            {
                                ifCriteriaMet = true;
                            }
                        }
                        else if (argc.ExcludeIsolate)
                        {
                            ifCriteriaMet = true;
                        }
                        else
                        {
                            ifCriteriaMet = false;
                        }

                        // Under AND, the first failure stops the loop, because no later criterion
                        // can make the record pass.
                        if (!ifCriteriaMet)
                            ifValueNotTested = true;
                    }
                    else
                    {
                        // At least one condition MUST be met
                        if (criteriaMet)
                        {
                            if (argc.ExcludeIsolate)
                            {
                                ifCriteriaMet = false;
                            }
                            else
                            {
                                ifCriteriaMet = true;
                            }
                        }
                        else if (!argc.ExcludeIsolate)
                        {
                            ifCriteriaMet = false;
                        }
                        else
                        {
                            ifCriteriaMet = true;
                        }

                        // Under OR, the first success stops the loop. Despite its name,
                        // ifValueNotTested is only the loop-exit flag.
                        if (ifCriteriaMet)
                            ifValueNotTested = true;
                    }
                }

                if (ifValueNotTested)
                    break;
            }

            // The result is written back through ref only after the loop, so the caller sees the
            // outcome of the last criterion evaluated.
            ifMeetsTextAndDateCriteria = ifCriteriaMet;
        }

        /// <summary>
        /// Returns the criterion field's value as a trimmed string, or an empty string when it is
        /// missing. It reads from the reader when one is open and otherwise from recordValues,
        /// keyed by the field's dbName.
        /// </summary>
        private static string GetDataValueFromReader(ref Criteria selectedCriteria, string fieldName, string fieldType, DataField[] theDataFields, System.Data.IDataReader reader, Dictionary<string, object> recordValues)
        {
            string currentValue = string.Empty;
            switch (fieldType ?? "")
            {
                case object _ when fieldType == (FieldTypes.Text ?? ""):
                    {
                        switch (fieldName ?? "")
                        {
                            // The specimen type is resolved through its number field. The number
                            // is mapped through s_specimenTypeNumberListPositions to an entry in
                            // s_specimens, and that entry's SpecimenCode is returned.
                            case object _ when fieldName == (CommonFields.Specimen.SpecimenType ?? ""):
                                {
                                    string specimenTypeNumberString = GetDataFieldText(s_labFieldsFieldNumber.SpecimenTypeNumber, reader, recordValues);

                                    switch (specimenTypeNumberString ?? "")
                                    {
                                        // Number "20" is mapped through list position 19 - 1
                                        // instead of position 20.
                                        case object _ when specimenTypeNumberString == "20":
                                            {
                                                {
                                                    currentValue = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[19 - 1]].SpecimenCode;
                                                    break;
                                                }
                                            }

                                        // Number "90" uses the raw text stored in the specimen
                                        // type field itself, with no list lookup.
                                        case object _ when specimenTypeNumberString == "90":
                                            {
                                                if (reader is object)
                                                    currentValue = DatabaseHelper.NullSafeString(reader[theDataFields[selectedCriteria.VariableFieldNumber].dbName]);
                                                else
                                                    currentValue = DatabaseHelper.NullSafeString(recordValues[theDataFields[selectedCriteria.VariableFieldNumber].dbName]);
                                                break;
                                            }

                                        default:
                                            {
                                                // A number that does not parse, or is beyond the
                                                // upper bound of the position list, leaves the value
                                                // empty.
                                                if (int.TryParse(specimenTypeNumberString, out var ssn) && (ssn <= Information.UBound(Globals.s_specimenTypeNumberListPositions, 1)))
                                                {
                                                    currentValue = Globals.s_specimens[Globals.s_specimenTypeNumberListPositions[ssn]].SpecimenCode;
                                                }

                                                break;
                                            }
                                    }

                                    break;
                                }

                            default:
                                {                                    
                                    currentValue = DatabaseHelper.NullSafeString(reader is object ? reader[theDataFields[selectedCriteria.VariableFieldNumber].dbName] : recordValues[theDataFields[selectedCriteria.VariableFieldNumber].dbName]);
                                    break;
                                }
                        }

                        break;
                    }

                case object _ when fieldType == (FieldTypes.Date_ ?? ""):
                    {
                        var rValue = reader is object ? reader[theDataFields[selectedCriteria.VariableFieldNumber].dbName] : recordValues[theDataFields[selectedCriteria.VariableFieldNumber].dbName];
                        // A value that is not a date, or that is DateTime.MinValue after
                        // conversion, yields an empty string. This empty string is what the caller
                        // treats as a blank value.
                        if (Information.IsDate(rValue))
                        {
                            DateTime dtVal = DatabaseHelper.NullSafeDate(rValue);
                            if (dtVal != DateTime.MinValue)
                            {
                                // The invariant yyyy/MM/dd format can be read back reliably by
                                // DateTime.TryParse in the date comparison of the criteria check.
                                currentValue = dtVal.ToInvarientString("yyyy/MM/dd");
                            }
                        }

                        break;
                    }
            }

            if (string.IsNullOrEmpty(currentValue))
            {
                return string.Empty;
            }
            else
            {
                return currentValue.Trim();
            }
        }

        /// <summary>
        /// Indexes up to the upper bound of the lab drug array refer to lab drugs. Higher indexes
        /// refer to additional breakpoints, offset by that bound. The drug number is then looked up
        /// among the user's histogram antibiotics.
        /// </summary>
        private static bool IfAntibioticSelectedByUser(ref int theDrugIndex)
        {
            int drugNumToAdd;
            bool ifAntibioticSelected;

            // With AllAntibiotics set, every index counts as selected and no lookup is done.
            if (Globals.Analysis.AllAntibiotics)
            {
                ifAntibioticSelected = true;
            }
            else
            {
                ifAntibioticSelected = false;
                if (theDrugIndex <= Information.UBound(Globals.s_analysisCurrentLabDrugs, 1))
                {
                    drugNumToAdd = theDrugIndex;
                }
                else
                {
                    // For example, if the lab drug array's upper bound is 30, index 32 reads the
                    // DrugNumber of additional breakpoint 2.
                    drugNumToAdd = Globals.s_analysisCurrentDrugAdditionalBreakpoints[theDrugIndex - Information.UBound(Globals.s_analysisCurrentLabDrugs, 1)].DrugNumber;
                }

                int loopTo = Conversions.ToInteger(Information.UBound(Globals.Analysis.HistogramAntibiotics, 1));
                // A linear search from index 1. It stops at the first histogram entry equal to the
                // drug number.
                for (int histogramAntibioticIndex = 1; histogramAntibioticIndex <= loopTo; histogramAntibioticIndex++)
                {
                    if (Globals.Analysis.HistogramAntibiotics[histogramAntibioticIndex] == drugNumToAdd)
                    {
                        ifAntibioticSelected = true;
                        break;
                    }
                }
            }

            return ifAntibioticSelected;
        }

        /// <summary>
        /// Sets up and starts an isolate-listing run to file over the given files, using a fixed
        /// set of organism flags. The ref flags for keeping the temp file and initializing the
        /// same-dataset check are passed straight through to BeginAnalysis.
        /// </summary>
        private static void ReadRunSpecialCalnevioModule(ref bool ifKeepAnalysisTempFile, ref bool ifInitializeCheckSameDataset, ref FileNameInfo[] theQuickAnalysisFiles, ref OutputModes theQuickAnalysisOutputChoice, ref AnalysisExportFiles theOutputFileInfo)
        {
            string addedOrganisms = string.Empty;

            Globals.CancelAnalysis = false;

            // Runs before the fixed settings below, so that those settings are the values in place
            // when BeginAnalysis starts.
            InitializeAnalysis(ref Globals.Analysis, ref Globals.s_analysisOptions, ref Globals.s_analysisAlerts, ref Globals.s_analysisExportFiles, ref Globals.s_analysisClusterDetectionOptions);

            ref Analysis argc = ref Globals.Analysis;
            argc.Study = AnalysisStudyTypes.IsolateListing;
            argc.LineListingAndSummary = false;
            argc.OutputMode = OutputModes.File;
            argc.ListingSummaryColumnVariable = 1;
            argc.ProfileSummaryColumnVariable = 1;
            Globals.s_analysisOptions.UseExpertInterpretations = true;

            // ToArray gives the globals their own array, so later changes to the caller's array do
            // not reach the run.
            Globals.s_analysisFiles = theQuickAnalysisFiles.ToArray();

            Globals.s_analysisExportFiles = theOutputFileInfo;
            _ = theQuickAnalysisOutputChoice;

            // The organism flags are set on the module-level m_MDROOrganisms struct by ref, so
            // they stay in effect after this method returns.
            ref NHSN_MDRO argThisOrganismCodes = ref m_MDROOrganisms;
            argThisOrganismCodes.IncludeMRSA = true;
            argThisOrganismCodes.IncludeMSSA = false;
            argThisOrganismCodes.IncludeVRE = true;
            argThisOrganismCodes.IncludeMDRkpn = true;
            argThisOrganismCodes.IncludeMDRAcinetobacter = true;
            argThisOrganismCodes.IncludeCdifficile = true;

            // The combined test means "sau" is added whenever IncludeMRSA is set, even though
            // IncludeMSSA is false.
            if (argThisOrganismCodes.IncludeMRSA || argThisOrganismCodes.IncludeMSSA)
            {
                string theOrgCode = "sau";
                // A fresh false is passed for each call because AddOrganismToAnalysisList takes it
                // by ref. addedOrganisms is also passed by ref and carries across all the calls.
                bool ifAddedInAab = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref theOrgCode, ref addedOrganisms, ref ifAddedInAab);
            }

            if (argThisOrganismCodes.IncludeVRE)
            {
                string theOrgCode = "efa";
                bool ifAddedInAab = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref theOrgCode, ref addedOrganisms, ref ifAddedInAab);
                theOrgCode = "efm";
                ifAddedInAab = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref theOrgCode, ref addedOrganisms, ref ifAddedInAab);
                theOrgCode = "ent";
                ifAddedInAab = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref theOrgCode, ref addedOrganisms, ref ifAddedInAab);
            }

            if (argThisOrganismCodes.IncludeMDRkpn)
            {
                string theOrgCode = "kpn";
                bool ifAddedInAab = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref theOrgCode, ref addedOrganisms, ref ifAddedInAab);
            }

            if (argThisOrganismCodes.IncludeMDRAcinetobacter)
            {
                string theOrgCode = "aba";
                bool ifAddedInAab = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref theOrgCode, ref addedOrganisms, ref ifAddedInAab);
            }

            if (argThisOrganismCodes.IncludeCdifficile)
            {
                string theOrgCode = "cdf";
                bool ifAddedInAab = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref theOrgCode, ref addedOrganisms, ref ifAddedInAab);
                theOrgCode = "cd+";
                ifAddedInAab = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref theOrgCode, ref addedOrganisms, ref ifAddedInAab);
                theOrgCode = "cd-";
                ifAddedInAab = false;
                AddOrganismToAnalysisList(ref Globals.s_analysisOrganisms, ref theOrgCode, ref addedOrganisms, ref ifAddedInAab);
            }

            int theActiveMainIndex = 0;
            // Logging is enabled only outside batch mode.
            bool ifLogging = Globals.s_batchMode == false;
            bool setAnalysisParametersOverride = false;
            bool ifRunExpertInRIS = true;
            bool ifShowCancelMessage = false;
            BeginAnalysis(ref theActiveMainIndex, ref ifLogging, ref setAnalysisParametersOverride, ref ifKeepAnalysisTempFile, ref ifRunExpertInRIS, ref ifInitializeCheckSameDataset, ref ifShowCancelMessage, default, "");
        }

        /// <summary>
        /// Counts one record for the active one-per-patient option. It then marks the current
        /// specimen date as the start of the next episode, which later records are compared
        /// against.
        /// </summary>
        private static void TallyIsolateOnePerPatient(System.Data.SQLite.SQLiteConnection inputConnection, System.Data.SQLite.SQLiteDataReader inputReader, Organism currentRecordOrg, int currentColumn, ExpertRule[] expertRulesThisOrganism, int currentSpecimenTypeNumber, DateTime currentSpecimenDate, ref DateTime firstSpecimenDate, ref bool firstEarssBloodTaken, ref bool firstEarssCSFTaken, bool analysisRequiresInterpretations, bool newPatient)
        {
            switch (Globals.s_analysisOptions.OnePerPatientOption)
            {
                case AnalysisOptions.OnePerPatientOptions.FirstIsolate:
                case AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults:
                    {
                        // The first-isolate options count the record at once. s_patientColumnFlag
                        // lets each column count a patient only once until
                        // TabulatePreviousOrganismOrSummaryValue clears the flags.
                        s_thisOrganismRecordCount += 1L;
                        Globals.s_numIsolatesByColumn[currentColumn] += 1;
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
                        // The episode-based options summarize the previous episode only when
                        // something has already been counted for this organism; with a count of
                        // zero there is nothing to summarize.
                        if (s_thisOrganismRecordCount != 0L)
                        {
                            modAnalysisRoutines.RisAnalysisRoutines.RisInSummarizeEpisodePhenotype();
                        }
                        break;
                    }

                case AnalysisOptions.OnePerPatientOptions.EARSNetRules:
                    {
                        s_thisOrganismRecordCount += 1L;
                        ProcessRecord(inputConnection, inputReader, ref expertRulesThisOrganism, currentRecordOrg, analysisRequiresInterpretations, newPatient);
                        // Both specimen flags are cleared and then set again from this record's
                        // specimen type number, 12 or 13. Any other number leaves both false.
                        firstEarssBloodTaken = false;
                        firstEarssCSFTaken = false;
                        switch (currentSpecimenTypeNumber)
                        {
                            case 12:
                                {
                                    firstEarssBloodTaken = true;
                                    break;
                                }

                            case 13:
                                {
                                    firstEarssCSFTaken = true;
                                    break;
                                }
                        }

                        break;
                    }
            }

            s_iterationCountOrgSelection += 1L;

            // When duplicates are judged by time interval or phenotype, the phenotype list is
            // reset so the new episode starts empty.
            if (Globals.s_analysisOptions.PhenotypeDefinitionUse == true && Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype) { s_currentEpisodePhenotypes = new string[1]; }
            firstSpecimenDate = currentSpecimenDate;
        }

        /// <summary>
        /// Called when the organism or summary group changes. Unless this is the first record, it
        /// writes out the totals of the group just finished for the current study type. It then
        /// resets the per-column counts, the tracking of the previous row, and (depending on
        /// grouping) the per-organism counters.
        /// </summary>
        private static void TabulatePreviousOrganismOrSummaryValue(
        System.Data.SQLite.SQLiteConnection inputConnection, bool analyzeBySummaryVariable,
        DateTime currentSpecimenDate, ref DateTime previousSpecimenDate,
        string currentSummaryValue1, string currentSummaryValue2, string currentSummaryValue3,
        bool firstRecord, ref DateTime firstSpecimenDate,
        string previousRowsOrganism, ref string previousCountryLab, ref string previousPatientID, ref string previousResistancePhenotype,
        string previousSummaryValue1, string previousSummaryValue2, string previousSummaryValue3,
        string summaryRowVariable1, string summaryRowVariable2, string summaryRowVariable3)
        {
            if (firstRecord == false)
            {
                switch (Globals.Analysis.Study)
                {
                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            modAnalysisRoutines.ResistanceProfileRoutines.ResistanceProfileOrgTotals(inputConnection, previousRowsOrganism);
                            break;
                        }

                    case AnalysisStudyTypes.RIS:
                    case AnalysisStudyTypes.SusceptibilitySummary:
                        {
                            // The first-isolate and EARSNet options already process each record in
                            // TallyIsolateOnePerPatient, so they leave no pending episode to
                            // summarize here.
                            if (Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.FirstIsolate | Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.FirstIsolateWithAbxResults | Globals.s_analysisOptions.OnePerPatientOption == AnalysisOptions.OnePerPatientOptions.EARSNetRules)
                            {
                            }
                            else
                            {
                                modAnalysisRoutines.RisAnalysisRoutines.RisInSummarizeEpisodePhenotype();  // summarize profile
                                if (Globals.s_analysisOptions.PhenotypeDefinitionUse == true && Globals.s_analysisOptions.AnalysisDuplicateUnit == AnalysisOptions.AnalysisDuplicateUnitModes.ByTimeIntervalOrPhenotype) { s_currentEpisodePhenotypes = new string[1]; }
                                firstSpecimenDate = currentSpecimenDate;
                            }

                            // This file is processed without sorting by summary variables
                            if (Globals.Analysis.Study == AnalysisStudyTypes.RIS && s_groupOrganisms == false && s_groupOrganismCodeIteration == false || Globals.Analysis.Study == AnalysisStudyTypes.SusceptibilitySummary && Globals.Analysis.GroupOrganismsUser == false)
                            {
                                // Without organism grouping, statistics are written and reset at
                                // every group change. InitializeRisStats is given the combined
                                // size of the lab drugs and the additional breakpoints.
                                modAnalysisRoutines.RisAnalysisRoutines.RisOut(inputConnection, previousRowsOrganism, ref previousSummaryValue1, ref previousSummaryValue2, ref previousSummaryValue3);

                                bool ifDrugStatsInitialized = false;
                                int tempNumDrugs = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                                modAnalysisRoutines.RisAnalysisRoutines.InitializeRisStats(ref ifDrugStatsInitialized, ref tempNumDrugs);
                            }
                            else if ((modDatabaseTools.SmartLowerCase(currentSummaryValue1) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue1) ?? "") && (summaryRowVariable1 ?? "") != (CommonFields.Microbiology.Organism ?? "") || (modDatabaseTools.SmartLowerCase(currentSummaryValue2) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue2) ?? "") && (summaryRowVariable2 ?? "") != (CommonFields.Microbiology.Organism ?? "") || (modDatabaseTools.SmartLowerCase(currentSummaryValue3) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue3) ?? "") && (summaryRowVariable3 ?? "") != (CommonFields.Microbiology.Organism ?? ""))
                            {
                                modAnalysisRoutines.RisAnalysisRoutines.RisOut(inputConnection, previousRowsOrganism, ref previousSummaryValue1, ref previousSummaryValue2, ref previousSummaryValue3);

                                bool ifDrugStatsInitialized = false;
                                int tempNumDrugs = Information.UBound(Globals.s_analysisCurrentLabDrugs, 1) + Information.UBound(Globals.s_analysisCurrentDrugAdditionalBreakpoints, 1);
                                modAnalysisRoutines.RisAnalysisRoutines.InitializeRisStats(ref ifDrugStatsInitialized, ref tempNumDrugs);
                            }

                            break;
                        }

                    case AnalysisStudyTypes.IsolateListing:
                    case AnalysisStudyTypes.IsolateListingSummary:
                        {
                            if (analyzeBySummaryVariable)
                                modAnalysisRoutines.IsolateListingRoutines.VariableSumInfo(inputConnection, previousSummaryValue1, previousSummaryValue2, previousSummaryValue3);
                            break;
                        }

                    case AnalysisStudyTypes.BacTrack:
                        {
                            modAnalysisRoutines.BacTrackRoutines.SaveBactrackDictionaryInfo(previousRowsOrganism);
                            break;
                        }

                    default:
                        {
                            if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                            {
                                if (m1_ClusterAlertsNeedsProfiles == false)
                                {
                                    if (analyzeBySummaryVariable)
                                        modAnalysisRoutines.IsolateListingRoutines.VariableSumInfo(inputConnection, previousSummaryValue1, previousSummaryValue2, previousSummaryValue3);
                                }
                            }

                            break;
                        }
                }
            }

            // 201 entries cover column indexes 0 to 200. Fresh arrays mean the next group starts
            // from zero isolates and patients, with no patient flags set.
            Globals.s_numIsolatesByColumn = new int[201];
            Globals.s_numPatientsByColumn = new int[201];

            s_patientColumnFlag = new bool[201];

            // Clearing the previous patient and lab makes the next record count as a new patient.
            previousCountryLab = string.Empty;
            previousPatientID = string.Empty;
            previousSpecimenDate = DateTime.MinValue;
            previousResistancePhenotype = string.Empty;
            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.ResistanceProfiles:
                case AnalysisStudyTypes.IsolateListing:
                case AnalysisStudyTypes.IsolateListingSummary:
                case AnalysisStudyTypes.BacTrack:
                    {
                        break;
                    }

                case AnalysisStudyTypes.RIS:
                    {
                        // With organism grouping, the organism counters carry over into the next
                        // group and are not reset.
                        if (s_groupOrganisms == false)
                        {
                            s_thisOrganismRecordCount = 0L;
                            s_thisOrganismPatientCount = 0L;
                        }

                        break;
                    }

                case AnalysisStudyTypes.SusceptibilitySummary:
                    {
                        // Added 6/28/07 to make sure SusceptibilitySummary resets values when not grouping by organism
                        if (Globals.Analysis.GroupOrganismsUser == false)
                        {
                            s_thisOrganismRecordCount = 0L;
                            s_thisOrganismPatientCount = 0L;
                        }
                        else if ((modDatabaseTools.SmartLowerCase(currentSummaryValue1) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue1) ?? "") && (summaryRowVariable1 ?? "") != (CommonFields.Microbiology.Organism ?? "") || (modDatabaseTools.SmartLowerCase(currentSummaryValue2) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue2) ?? "") && (summaryRowVariable2 ?? "") != (CommonFields.Microbiology.Organism ?? "") || (modDatabaseTools.SmartLowerCase(currentSummaryValue3) ?? "") != (modDatabaseTools.SmartLowerCase(previousSummaryValue3) ?? "") && (summaryRowVariable3 ?? "") != (CommonFields.Microbiology.Organism ?? ""))
                        {
                            s_thisOrganismRecordCount = 0L;
                            s_thisOrganismPatientCount = 0L;
                        }

                        break;
                    }

                default:
                    {
                        if (Globals.Analysis.Study == AnalysisStudyTypes.ClusterAlerts)
                        {
                            s_thisOrganismRecordCount = 0L;
                            s_thisOrganismPatientCount = 0L;
                        }
                        else if (s_groupOrganisms == false)
                        {
                            s_thisOrganismRecordCount = 0L;
                            s_thisOrganismPatientCount = 0L;
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// Returns true when the record starts a new patient. Patient IDs are compared
        /// case-insensitively, for example "ab12" and "AB12" are the same patient. A blank current
        /// ID always counts as a new patient, so each record without an ID is counted on its own.
        /// </summary>
        private static bool CheckIfNewPatient(string currentCountry, string currentCountryLab, string currentPatientID, string previousCountryLab, string previousPatientID)
        {
            // For the country "CHL" only the patient ID is compared. A change of lab does not
            // start a new patient.
            if (currentCountry == "CHL")
            {
                return (currentPatientID.NullSafeUpperInvariant() ?? "") != (previousPatientID.NullSafeUpperInvariant() ?? "") || string.IsNullOrWhiteSpace(currentPatientID);
            }
            else if ((currentPatientID.NullSafeUpperInvariant() ?? "") != (previousPatientID.NullSafeUpperInvariant() ?? "") || (currentCountryLab ?? "") != (previousCountryLab ?? ""))
            {
                return true;
            }
            else
            {
                return string.IsNullOrWhiteSpace(currentPatientID);
            }
        }
    }
}
