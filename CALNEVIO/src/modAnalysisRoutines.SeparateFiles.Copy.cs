/*
 * Builds SQLite work tables, per-file output and cluster updates for an analysis that reads
 * several data files. ReadDataFilesSeparately drives the run. For each file in
 * Globals.s_analysisFiles, until cancelled, it takes country and lab codes from the file name,
 * reloads records if needed, sets up the study and, when each file is written on its own, creates
 * the MSUSC and MRIS tables. It then analyzes the records and writes RIS output through one
 * connection to the session database. The methods share module-level state (the m1_ and s_ fields,
 * Globals.Analysis and Globals.CancelAnalysis) instead of passing it, so values such as the file
 * iteration number and the output field list set by one call are read by the next.
 * CheckAntibioticCriteria tests one record against a rule's antibiotic criteria,
 * GetSummaryRowSortVariable builds a SQL sort key for a summary row field, and
 * AddSaTScanClustersToSummary writes each detected cluster onto matching summary rows.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using Microsoft.VisualBasic;

using TorroTec;
using static CALNEVIO.modAnalysisRoutines;
using static CALNEVIO.modSatScanRoutines;
using static TorroTec.SQLite_Database;

namespace CALNEVIO
{
    static partial class modAnalysisRoutines
    {
        // SUMMARY: This subroutine is used to determine the summary row variable width and type.
        static string GetSummaryRowSortVariable(int theSummaryRowVariableFieldNum, string theSummaryRowDateInterval, ref string theSummaryRowVariableType, ref string theSummaryRowVariableSort)
        {
            // Looks up the field at theSummaryRowVariableFieldNum in m1_AnalysisLabDataFields and
            // returns its database name, while the two ref outputs receive its type and a sort
            // expression. Age sorts by the age-group column and date of admission by the
            // hospital-day column. Other date fields get a SQLite expression chosen by
            // theSummaryRowDateInterval, and every other field sorts by its own name. An interval
            // code that no case lists leaves the sort expression empty.
            string SummaryRowVariableFieldName, SummaryRowVariableType, SummaryRowVariableSort;

            SummaryRowVariableFieldName = m1_AnalysisLabDataFields[theSummaryRowVariableFieldNum].dbName;
            SummaryRowVariableType = m1_AnalysisLabDataFields[theSummaryRowVariableFieldNum].dbType;
            SummaryRowVariableSort = string.Empty;

            string fieldName = SummaryRowVariableFieldName ?? "";
            if (fieldName == (CommonFields.Origin.Age ?? ""))
            {
                SummaryRowVariableSort = CommonFields.Origin.AgeGroup;
            }
            else if (fieldName == (CommonFields.Location.DateOfAdmission ?? ""))
            {
                SummaryRowVariableSort = CommonFields.Specimen.HospitalDay;
            }
            else
            {
                // A null type is compared as empty text, so only an exact match with
                // FieldTypes.Date_ takes the interval path.
                if ((SummaryRowVariableType ?? "") == (FieldTypes.Date_ ?? ""))
                {
                    // summary row variable is a date, need to break it out into day/week/month/quarter/year currently
                    // Relies on the tableDate being passed in the form of "yyyymmdd"
                    // jump back to beginning of year involved stripping day/month from JULIANDAY #

                    switch (theSummaryRowDateInterval ?? "")
                    {
                        // Day interval: the raw date column is the key, so each distinct date
                        // sorts on its own.
                        case "d":
                            {
                                SummaryRowVariableSort = SummaryRowVariableFieldName;
                                break;
                            }

                        case "w":
                            {
                                // Week of the year: %J gives a Julian day number as text, which
                                // SQLite turns into a number for the subtraction, so the
                                // difference is the days since 1 January of the same year. For the
                                // tenth day of the year the difference is 9, 9 / 7 + 1 is about
                                // 2.29, and CAST to Int truncates it to week 2. The first day of
                                // the year gives week 1.
                                SummaryRowVariableSort = string.Format("CAST(((strftime('%J', [{0}]) - strftime('%J', strftime('%Y-01-01', [{0}]))) / 7) + 1 AS Int)", SummaryRowVariableFieldName);
                                break;
                            }

                        case "m":
                            {
                                // Month key is "yyyy-mm" text. For example, 2021-05-10 gives
                                // "2021-05".
                                SummaryRowVariableSort = string.Format("strftime('%Y-%m', [{0}])", SummaryRowVariableFieldName);
                                break;
                            }

                        case "q":
                            {
                                // Quarter key is the year text followed by the quarter digit, so a
                                // May date in 2021 gives "2021" || "2" = "20212". coalesce turns a
                                // NULL part into '', and a month outside 1 to 12 falls to ELSE ''.
                                SummaryRowVariableSort = string.Format("lower(coalesce(strftime('%Y', [{0}]), '')) || lower(coalesce((CASE WHEN CAST(strftime('%m', [{0}]) AS int) BETWEEN 1 AND 3 THEN 1 WHEN CAST(strftime('%m', [{0}]) AS int) BETWEEN 4 AND 6 THEN 2 WHEN CAST(strftime('%m', [{0}]) AS int) BETWEEN 7 AND 9 THEN 3 WHEN CAST(strftime('%m', [{0}]) AS int) BETWEEN 10 AND 12 THEN 4 ELSE '' END), ''))", SummaryRowVariableFieldName);
                                break;
                            }

                        case "yyyy":
                            {
                                // Year key is the four-digit year text, for example "2021".
                                SummaryRowVariableSort = string.Format("STRFTIME('%Y', [{0}])", SummaryRowVariableFieldName);
                                break;
                            }

                    }
                }
                else
                {
                    // A field that is neither a date nor one of the two special fields sorts by
                    // its own column.
                    SummaryRowVariableSort = SummaryRowVariableFieldName;
                }
            }

            // Both ref outputs are set here after every branch, so callers always get the
            // looked-up type even when the sort expression stayed empty.
            theSummaryRowVariableType = SummaryRowVariableType;
            theSummaryRowVariableSort = SummaryRowVariableSort;

            return SummaryRowVariableFieldName;
        }

        /// <summary>
        /// Decides whether one record satisfies a rule's antibiotic criteria and reports the result
        /// in thisRuleApplies. theDrugCriteria, AntibioticNumbers and theCurrentDrugs are all
        /// walked from index 1, so index 0 is never read. With useOrOperator false every criterion
        /// must be met; with it true one met criterion is enough. When
        /// ifRetrieveImplicatedAntibiotics is set, each met antibiotic is flagged in
        /// returnImplicatedAntibiotics at the index equal to its number.
        /// </summary>
        static void CheckAntibioticCriteria(ref string theCalnevioSection, ref Drug[] theDrugs, ref CurrentDrug[] theCurrentDrugs, ref Criteria[] theDrugCriteria, ref bool useOrOperator, ref bool thisRuleApplies, bool ifRetrieveImplicatedAntibiotics, ref bool[] returnImplicatedAntibiotics, IDataReader inputReader, Dictionary<string, object> recordValues)
        {
            // Flags are marked on a copy, and ToArray makes a new array, so the caller's array is
            // replaced only at the end and an early return leaves it as it was passed. When flags
            // are not wanted the copy stays empty, and a loop that runs to the end replaces
            // returnImplicatedAntibiotics with that empty array.
            bool[] localImplicatedAntibiotics = new bool[0];

            if (ifRetrieveImplicatedAntibiotics)
            {
                localImplicatedAntibiotics = returnImplicatedAntibiotics.ToArray();
            }

            // Starts false, so a rule with no criteria after index 0 never applies.
            thisRuleApplies = false;
            for (int i = 1, loopTo = Information.UBound(theDrugCriteria, 1); i <= loopTo; i++)
            {
                ref Criteria drugCriteria = ref theDrugCriteria[i];
                // An upper bound above 0 means a list of antibiotic numbers, checked one by one
                // from index 1. Otherwise the criterion's single AntibioticNumber is used.
                if (Information.UBound(drugCriteria.AntibioticNumbers, 1) > 0)
                {
                    // Check syndrome antibiotic criteria ------
                    for (int j = 1, loopTo1 = Information.UBound(drugCriteria.AntibioticNumbers, 1); j <= loopTo1; j++)
                    {
                        int tempAntibioticNum = drugCriteria.AntibioticNumbers[j];
                        bool ifCriteriaMet = false;
                        // With -1 the criterion names no single drug. Instead it is met when at
                        // least 3 of the record's current drugs have an interpretation the
                        // comparison type accepts.
                        if (tempAntibioticNum == -1)
                        {
                            int x = 0;
                            for (int k = 1, loopTo2 = Information.UBound(theCurrentDrugs, 1); k <= loopTo2; k++)
                            {
                                ref CurrentDrug currentDrug = ref theCurrentDrugs[k];
                                bool ifCriteriaError = false;
                                // The comparison type comes from criterion i, not from the drug,
                                // so one type is applied to every drug that is counted.
                                var comparisonType = theDrugCriteria[i].AntibioticComparisonType;
                                string interpretation = currentDrug.TestInterpretationExpert ?? "";

                                // A blank interpretation counts only for comparison type 11. For
                                // any other type it is not counted.
                                if (interpretation == "")
                                {
                                    if (comparisonType == 11)
                                    {
                                        x += 1;
                                    }
                                    else
                                        ifCriteriaError = true;
                                }
                                else
                                {
                                    bool? typeMatches = null;
                                    switch (interpretation)
                                    {
                                        case "R?":
                                        case "R":
                                            {
                                                typeMatches = comparisonType == 0 || comparisonType == 3;
                                                break;
                                            }

                                        case "I?":
                                        case "SDD":
                                        case "SDD?":
                                        case "I":
                                            {
                                                typeMatches = comparisonType == 1 || comparisonType == 3;
                                                break;
                                            }

                                        case "S?":
                                        case "S":
                                            {
                                                typeMatches = comparisonType == 2 || comparisonType == 4;
                                                break;
                                            }

                                        case "NS":
                                        case "NS?":
                                            {
                                                typeMatches = comparisonType == 3;
                                                break;
                                            }

                                        case "NR":
                                            {
                                                typeMatches = comparisonType == 4;
                                                break;
                                            }
                                    }

                                    // A null typeMatches, which comes from an unlisted
                                    // interpretation, neither counts nor sets the error flag. Type
                                    // 10 accepts any listed interpretation.
                                    if (typeMatches.HasValue)
                                    {
                                        // not on exclusion list, but we still "pass" to look at other perhaps ORed restrictions
                                        if (typeMatches.Value || comparisonType == 10)
                                        {
                                            x += 1;
                                        }
                                        else
                                            ifCriteriaError = true;
                                    }
                                }

                                // A result that does not fit is skipped, and later drugs are still
                                // counted toward the threshold of 3.
                                if (ifCriteriaError)
                                {
                                    continue;
                                }
                            }

                            // Example: with R, R, S, R under type 0, the S is skipped and the 3 R
                            // results meet the criterion.
                            if (x >= 3)
                            {
                                ifCriteriaMet = true;
                            }
                        }
                        else
                        {
                            var ifCriteriaError = false;
                            // GetAntibioticResult decides ifCriteriaMet for this one antibiotic;
                            // the error flag it sets is not read afterwards.
                            GetAntibioticResult(i, theCalnevioSection, tempAntibioticNum, ref ifCriteriaError, theDrugs, theCurrentDrugs, theDrugCriteria, ref ifCriteriaMet, inputReader, recordValues);
                        }

                        // The antibiotic number is used directly as the flag index, so
                        // localImplicatedAntibiotics must be longer than the largest number used.
                        // -1 is excluded because it names no single drug.
                        if (ifCriteriaMet & tempAntibioticNum > -1 & ifRetrieveImplicatedAntibiotics)
                        {
                            localImplicatedAntibiotics[tempAntibioticNum] = true;
                        }

                        // AND mode: the first unmet antibiotic ends the check with the rule false.
                        // OR mode: a met antibiotic makes the rule true, and the method returns at
                        // once unless implicated antibiotics are still being collected.
                        if (!useOrOperator)
                        {
                            if (!ifCriteriaMet)
                            {
                                thisRuleApplies = false;
                                return;
                            }
                            else if (!thisRuleApplies)
                                thisRuleApplies = true;
                        }
                        else if (ifCriteriaMet)
                        {
                            if (!thisRuleApplies)
                                thisRuleApplies = true;

                            // Returning here skips the copy back at the end, so
                            // returnImplicatedAntibiotics keeps the array the caller passed.
                            if (!ifRetrieveImplicatedAntibiotics)
                                return;
                        }
                    }
                }
                else
                {
                    // A criterion with a single antibiotic gets the same flagging and the same
                    // AND/OR handling as the list branch, applied once.
                    var tempAntibioticNum = theDrugCriteria[i].AntibioticNumber;
                    bool antibioticCriteriaMet = false;
                    bool antibioticCriteriaError = false;
                    GetAntibioticResult(i, theCalnevioSection, tempAntibioticNum, ref antibioticCriteriaError, theDrugs, theCurrentDrugs, theDrugCriteria, ref antibioticCriteriaMet, inputReader, recordValues);

                    if (antibioticCriteriaMet & tempAntibioticNum > -1 & ifRetrieveImplicatedAntibiotics)
                    {
                        localImplicatedAntibiotics[tempAntibioticNum] = true;
                    }

                    if (!useOrOperator)
                    {
                        if (!antibioticCriteriaMet)
                        {
                            thisRuleApplies = false;
                            return;
                        }
                        else if (!thisRuleApplies)
                            thisRuleApplies = true;
                    }
                    else if (antibioticCriteriaMet)
                    {
                        if (!thisRuleApplies)
                            thisRuleApplies = true;

                        if (!ifRetrieveImplicatedAntibiotics)
                            return;
                    }
                }
            }

            // Reached only when no AND criterion failed and OR mode did not stop early; copies the
            // collected flags back to the caller.
            returnImplicatedAntibiotics = localImplicatedAntibiotics.ToArray();
        }

        /// <summary>
        /// Creates the empty result tables in the session SQLite database for the two multi-file
        /// studies: an MSUSC table for the susceptibility summary, and an MRIS table when RIS
        /// output is also wanted. DefineOutputDataFields fills the shared m1_OutputFileFields with
        /// each table's columns, so CreateSQLiteTableDef must follow it at once, because the MRIS
        /// definition overwrites that list.
        /// </summary>
        static void CreateMSuscMRisTempFiles()
        {
            // create recordset for multi susc and multi ris
            string tempFileTableName;
            int profileDrugsTotal = 0;
            int tablePosition = 0;
            int x = 0;
            int y = 0;
            // y is passed as the file iteration to AdjustOutputRecordsetName together with the
            // organism iteration. It stays 1 when files are not written separately and is the
            // current file otherwise, so each separately written file gets its own table names.
            if (!Globals.Analysis.SeparateFileUser)
            {
                y = 1;
            }
            else
            {
                y = m1_AnalysisFileIterationNumber;
            }

            if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileSusceptibilitySummary)
            {
                string tableNameBase = "MSUSC";
                tempFileTableName = AdjustOutputRecordsetName(ref tableNameBase, ref y, ref m1_OrganismIterationNumber);
                s_multiSuscTableName = tempFileTableName;
                tablePosition = 0;
                string reportName = "";
                // For table loads with dates and hospdays we seed the table with blank
                // values but assign a type in the temporary db so the net dataset does not infer
                // it as a string.
                DateTime emptyDate = DateTime.Parse("0001-01-01");
                DateTime emptyHospDay = DateTime.Parse("0001-01-01");

                modReports.DefineOutputDataFields(ref tempFileTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref profileDrugsTotal, ref m1_ProfileDrugsTotalCurrent, ref tablePosition, ref reportName, ref emptyDate, ref emptyHospDay, true);

                // multisusc allows more than 84 antibiotics, we will allow up to 360 so this has to be
                // set afterwards, manually
                s_numAnalysisAntibiotics = profileDrugsTotal;
                s_numAnalysisAntibioticsTruncated = profileDrugsTotal; // MSUSC no longer uses truncated totals

                CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, tempFileTableName, m1_OutputFileFields);
            }

            // && binds tighter than ||, so MRIS is built for a susceptibility summary only when
            // MultiSuscAndRis is set, and always for the RIS-and-distributions study.
            if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileSusceptibilitySummary && Globals.Analysis.MultiSuscAndRis || Globals.Analysis.Study == AnalysisStudyTypes.MultiFileRisAndDistributions)
            {
                string tableNameBase = "MRIS";
                tempFileTableName = AdjustOutputRecordsetName(ref tableNameBase, ref y, ref m1_OrganismIterationNumber);
                s_multiRisTableName = tempFileTableName;
                tablePosition = 0;
                x = 0;
                string reportName = "";
                // For table loads with dates and hospdays we seed the table with blank
                // values but assign a type in the temporary db so the net dataset does not infer
                // it as a string.
                DateTime emptyDate = DateTime.Parse("0001-01-01");
                DateTime emptyHospDay = DateTime.Parse("0001-01-01");

                // x receives this call's drug total and is then ignored, so
                // s_numAnalysisAntibiotics keeps the MSUSC count, or whatever value it had when
                // only MRIS is built.
                modReports.DefineOutputDataFields(ref tempFileTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref x, ref m1_ProfileDrugsTotalCurrent, ref tablePosition, ref reportName, ref emptyDate, ref emptyHospDay, true);

                CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, tempFileTableName, m1_OutputFileFields);
            }
        }

        /// <summary>
        /// Sets s_fileLabCode and s_fileCountryCode for the current file. For the two multi-file
        /// studies both come from the text around the file name's first period; every other study
        /// uses the configured laboratory's codes.
        /// </summary>
        static void GetFileCountryAndLab(string theFileName)
        {
            // InStr is 1-based and returns 0 when the name has no period.
            int firstPeriodLocation = Strings.InStr(theFileName, ".", CompareMethod.Binary);

            switch (Globals.Analysis.Study)
            {
                case AnalysisStudyTypes.MultiFileSusceptibilitySummary:
                case AnalysisStudyTypes.MultiFileRisAndDistributions:
                    {
                        if (firstPeriodLocation > 0)
                        {
                            // The lab code is up to three characters after the period, taken after
                            // trailing spaces are trimmed and passed through
                            // NullSafeUpperInvariant. For "abc.xyz" the period is at 4, so Mid
                            // from 5 gives "xyz", and the country code below is Mid from 1, giving
                            // "abc". Mid returns fewer characters when fewer remain.
                            s_fileLabCode = Strings.Mid(theFileName.TrimEnd(), firstPeriodLocation + 1, 3).NullSafeUpperInvariant();
                        }
                        else
                        {
                            s_fileLabCode = string.Empty;
                        }

                        // The country code is the three characters before the period when the
                        // period is at position 4 or later; otherwise it is cleared.
                        if (firstPeriodLocation >= 4)
                            s_fileCountryCode = Strings.Mid(theFileName, firstPeriodLocation - 3, 3).NullSafeUpperInvariant();
                        else
                            s_fileCountryCode = string.Empty;
                        break;
                    }

                default:
                    {
                        // Other study types take both codes from Globals.Laboratory and ignore the
                        // file name.
                        s_fileCountryCode = Globals.Laboratory.CountryCode;
                        s_fileLabCode = Globals.Laboratory.LaboratoryCode;
                        break;
                    }
            }
        }

        // SUMMARY: Read and write data to targer file for each output file
        static void ReadDataFilesSeparately(int analysisAsciiDataFileHandle, string theOrganismCodeString, ref DataField[] theRawDataFileFields, bool ifSameAnalysisDataSet)
        {
            // Runs the analysis once per entry in Globals.s_analysisFiles from index 1. The module
            // field m1_AnalysisFileNumber is the loop variable, so other routines can read which
            // file is current. With ifSameAnalysisDataSet true no file is reopened: StudyDataTable
            // is not rebuilt, and the per-file organism selection counts from the earlier pass are
            // kept.
            s_iterationCountTotal = 0;
            s_iterationCountOrg = 0;
            s_iterationCountOrgSelection = 0;
            bool analysisDataFileOpen;

            if (!ifSameAnalysisDataSet)
            {
                // Arrays are sized UBound + 1 so the 1-based file number can index them. Organism
                // counts are reset only for a fresh data set, while patient counts are reset on
                // every call.
                s_thisFileCountOrgSelection = new long[Information.UBound(Globals.s_analysisFiles, 1) + 1];
            }

            s_thisFileCountPatientSelection = new long[Information.UBound(Globals.s_analysisFiles, 1) + 1];

            for (m1_AnalysisFileNumber = 1; m1_AnalysisFileNumber <= Information.UBound(Globals.s_analysisFiles, 1); m1_AnalysisFileNumber++)
            {
                m1_AnalysisFileIterationNumber = m1_AnalysisFileNumber;

                // An earlier cancel is cleared only when messages are displayed; otherwise a flag
                // already set is kept.
                if (m1_DisplayMessages)
                {
                    Globals.CancelAnalysis = false;
                }

                s_currentAnalysisFilename = Globals.s_analysisFiles[m1_AnalysisFileNumber];
                GetFileCountryAndLab(s_currentAnalysisFilename.FileName);

                if (!ifSameAnalysisDataSet)
                {
                    // Opens the ASCII data file and determines fields.  Also gets the number of records.
                    string path = Globals.s_analysisFiles[m1_AnalysisFileNumber].FilePath;
                    string filename = s_currentAnalysisFilename.FileName;
                    // If the file fails to open, it is skipped for analysis, but its final totals
                    // are still reported at the end of the iteration.
                    analysisDataFileOpen = AnalysisDataFileOpen(ref theRawDataFileFields, ref analysisAsciiDataFileHandle, ref path, ref filename, ref s_dataFileFormat);

                    if (analysisDataFileOpen)
                    {
                        // Reads records from the file.
                        StudyDataTable = MakeAnalysisWorkRecordset();
                        // Order matters here: the work table is rebuilt first, then the file's
                        // fields are located, then the records for theOrganismCodeString are read.
                        FindDataFileFields(ref theRawDataFileFields);
                        ReadDataRecords(ref theOrganismCodeString);
                    }
                }
                else
                {
                    // Reusing the data set treats the records loaded by the earlier pass as still
                    // present.
                    analysisDataFileOpen = true;
                }

                if (analysisDataFileOpen)
                {
                    // Set up the Analysis Recordset.
                    if (!SetupStudy())
                    {
                        // A failed setup cancels the run and returns at once, so no totals are
                        // reported for this file and later files are not processed.
                        Globals.CancelAnalysis = true;
                        return;
                    }

                    // Separate output: fresh tables are created for each file after SetupStudy,
                    // and the iteration counters are cleared again before analysis.
                    if (Globals.Analysis.SeparateFileUser)
                    {
                        /* We need to know if this analysis is populating a single underlying table
                           or if we're creating tempfiles for each WNT */
                        CreateMSuscMRisTempFiles();

                        // make sure all tables with indices are reset between each organism (but not files) of data
                        s_iterationCountTotal = 0;
                        s_iterationCountOrg = 0;
                        s_iterationCountOrgSelection = 0;
                    }

                    // Execute the selected analysis(es) and show results.
                    AnalyzeTempFile();

                    // A cancel during analysis stops the loop before any output is written for
                    // this file.
                    if (Globals.CancelAnalysis)
                    {
                        break;
                    }
                    
                    string connString;
                    string labCode;
                    // One connection to the session database is opened for each file and disposed
                    // of once that file's output is written.
                    using (var connection = new SQLiteConnection(GetSQLiteConnectionString(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, false)))
                    {
                        connString = string.Empty;
                        labCode = string.Empty;
                        connection.Open();

                        if (Globals.Analysis.SeparateFileUser)
                        {
                            if (Globals.Analysis.Study == AnalysisStudyTypes.MultiFileSusceptibilitySummary || Globals.Analysis.Study == AnalysisStudyTypes.MultiFileRisAndDistributions)
                            {
                                if (s_thisFileCountOrgSelection[m1_AnalysisFileNumber] > 0L)
                                {
                                    // RisOut runs only when this file selected at least one
                                    // organism record. connString is passed for two ref
                                    // parameters, so both refer to the same local.
                                    RisAnalysisRoutines.RisOut(connection, string.Empty, ref connString, ref connString, ref labCode);
                                }
                            }

                            // End this written study file
                            AnalysisOutputRoutines.CloseStudy();
                            // Every separately written study is closed and printed, including
                            // study types that never call RisOut.
                            AnalysisOutputRoutines.PrintStudy();
                        }
                        else
                        {
                            // This part is for the multi-susc and multi-ris to combine the results into a single file
                            if (s_thisFileCountOrgSelection[m1_AnalysisFileNumber] > 0L)
                            {
                                // Combined output: RisOut is called for any study type once the
                                // file has selected records, and the study is not closed here.
                                RisAnalysisRoutines.RisOut(connection, string.Empty, ref connString, ref connString, ref labCode);
                            }
                        }
                    }
                }

                if (Globals.CancelAnalysis)
                {
                    break;
                }

                // Totals are reported for each file with that file's record count, including files
                // that failed to open.
                PrintAnalysisFinalTotals(analyzingData: true, s_iterationCountTotal);
            }
        }

        /// <summary>
        /// Returns the integer stored under the key theItem in a VB Collection, or 0 when the key
        /// is absent, so a stored 0 and a missing key give the same result.
        /// </summary>
        private static int GetTextColumnIndex(Microsoft.VisualBasic.Collection theCollection, string theItem)
        {
            if (theCollection.Contains(theItem))
            {
                return Convert.ToInt32(theCollection[theItem]);
            }
            
            return 0;
        }

        // SUMMARY: Prints the total number of records addeded and the analysis time.
        private static void PrintAnalysisFinalTotals(bool analyzingData, long theIterationCountTotal)
        {
            // Raises ReportCompletion only when a handler is attached; with none attached the call
            // does nothing.
            ReportCompletion?.Invoke(analyzingData, theIterationCountTotal);
        }

        /// <summary>
        /// Creates a ClusterAlertDetails table for the current file and organism and calls
        /// SaTScanCreateFilesAndRun over the data on the connection. It then writes each detected
        /// cluster's details onto the rows of summaryPlusClustersTableName whose organism and
        /// profile or code values match the cluster's location. The WHERE clause and its parameters
        /// are built once from the study type and the three summary row variables, then reused for
        /// every cluster.
        /// </summary>
        private static void AddSaTScanClustersToSummary(SQLiteConnection connection, string summaryPlusClustersTableName)
        {
            SaTScanCluster[] mFileClusters = new SaTScanCluster[0];
            SaTScanSignal[] studyClusters = new SaTScanSignal[0];
            string tableNameBase = "ClusterAlertDetails";
            // The table name comes from AdjustOutputRecordsetName using the current file and
            // organism iterations.
            ClusterAlertsDetailsTableName = AdjustOutputRecordsetName(ref tableNameBase, ref m1_AnalysisFileIterationNumber, ref m1_OrganismIterationNumber);
            int profileDrugsTotal = 0;
            int tablePosition = 0;
            string reportName = "";
            // For table loads with dates and hospdays we seed the table with blank
            // values but assign a type in the temporary db so the net dataset does not infer
            // it as a string.
            DateTime emptyDate = DateTime.Parse("0001-01-01");
            DateTime emptyHospDay = DateTime.Parse("0001-01-01");

            modReports.DefineOutputDataFields(ref ClusterAlertsDetailsTableName, ref m1_AnalysisLabDataFields, ref m1_OutputFileFields, ref m1_OutputFileFieldsOtherInfo, ref m1_SummaryColumnHeadings, ref profileDrugsTotal, ref m1_ProfileDrugsTotalCurrent, ref tablePosition, ref reportName, ref emptyDate, ref emptyHospDay, true);
            CreateSQLiteTableDef(Globals.TemporaryFilesPath + Globals.TempFileCalnevioSessionSQLite, ClusterAlertsDetailsTableName, m1_OutputFileFields);

            // The field list handed to SaTScan leaves out the row index field.
            ClusterAlertsDetailsFields = RemoveRowIndexField(m1_OutputFileFields);
            int fileType = Globals.s_analysisClusterDetectionOptions.GeoFileType;
            // Administrative-area coordinates are included only when the geo file type is 2.
            bool includeAdministrativeAreaCoordinates = fileType == 2;
            Dictionary<string, Dictionary<string, HashSet<string>>> mFileCaseCountsCoordinates = new Dictionary<string, Dictionary<string, HashSet<string>>>();

            // Fills mFileClusters by cluster number and studyClusters by signal from index 1. Both
            // arrays start empty, so if nothing is filled the signal loops below do not run.
            SaTScanCreateFilesAndRun(ref mFileClusters, ref studyClusters, connection, ClusterAlertsDetailsTableName, ClusterAlertsDetailsFields, ref fileType, ref includeAdministrativeAreaCoordinates, ref mFileCaseCountsCoordinates);

            if (Globals.CancelAnalysis == false)
            {
                int loopTo = studyClusters.GetUpperBound(0);
                // Locations are converted back from SaTScan's format before they are split on ':'
                // further down.
                for (int i = 1; i <= loopTo; i++)
                    studyClusters[i].Location = ReverseSaTScanLocationFormatting(studyClusters[i].Location);

                // Despite its name the statement is an UPDATE that writes cluster columns onto
                // existing summary rows; the study-specific WHERE text is appended below.
                string insertSQL = string.Format(@"UPDATE [{0}] SET " +
                    "[REPORTNAME] = @reportName, " +
                    "[MACRONAME] = @macroName, " +
                    "[CLUSTNUM] = @clustNum, " +
                    "[STARTDATE] = @startDate, " +
                    "[ENDDATE] = @endDate, " +
                    "[CLUSTDATES] = @clustDates, " +
                    "[OBSLOC] = @obsLoc, " +
                    "[EXPLOC] = @expLoc, " +
                    "[PVALUE] = @pValue, " +
                    "[REC_INTERV] = @recInt " +
                    "WHERE ", summaryPlusClustersTableName);

                // Maps each parameter name to its position. Parameters are added to the command in
                // this order, and AddParameterByName receives this map when values are set.
                var sqlParamNames = new Dictionary<string, int>() {
                    { "@reportName", 0 },
                    { "@macroName", 1 },
                    { "@clustNum", 2 },
                    { "@startDate", 3 },
                    { "@endDate", 4 },
                    { "@clustDates", 5 },
                    { "@obsLoc", 6 },
                    { "@expLoc", 7 },
                    { "@pValue", 8 },
                    { "@recInt", 9 }
                };

                switch (Globals.Analysis.Study)
                {
                    // Rows are matched by organism, then by each of the three summary row
                    // variables in turn. -1 adds a profile condition in which a blank profile is
                    // compared as @susceptible, any other non-zero value adds [CODEn] = @varn with
                    // n counting only these variables, and 0 adds nothing. At most one variable
                    // may be -1, because a second Add of @susceptible throws on the duplicate key.
                    case AnalysisStudyTypes.ResistanceProfiles:
                        {
                            int i = 1;
                            insertSQL += " [ORGANISMS] = @orgs";
                            sqlParamNames.Add("@orgs", sqlParamNames.Count);
                            if (m1_AnalysisSummaryRowVariable1 == -1)
                            {
                                insertSQL += string.Format(" AND (CASE TRIM([{0}]) WHEN '' THEN @susceptible ELSE [{0}] END) = @profile", CommonFields.ResistanceProfiles.Profile);
                                sqlParamNames.Add("@susceptible", sqlParamNames.Count);
                                sqlParamNames.Add("@profile", sqlParamNames.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable1 != 0)
                            {
                                insertSQL += string.Format(" AND [CODE{0}] = @var{0}", i);
                                sqlParamNames.Add(string.Format("@var{0}", i), sqlParamNames.Count);
                                i++;
                            }
                            if (m1_AnalysisSummaryRowVariable2 == -1)
                            {
                                insertSQL += string.Format(" AND (CASE TRIM([{0}]) WHEN '' THEN @susceptible ELSE [{0}] END) = @profile", CommonFields.ResistanceProfiles.Profile);
                                sqlParamNames.Add("@susceptible", sqlParamNames.Count);
                                sqlParamNames.Add("@profile", sqlParamNames.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable2 != 0)
                            {
                                insertSQL += string.Format(" AND [CODE{0}] = @var{0}", i);
                                sqlParamNames.Add(string.Format("@var{0}", i), sqlParamNames.Count);
                                i++;
                            }
                            if (m1_AnalysisSummaryRowVariable3 == -1)
                            {
                                insertSQL += string.Format(" AND (CASE TRIM([{0}]) WHEN '' THEN @susceptible ELSE [{0}] END) = @profile", CommonFields.ResistanceProfiles.Profile);
                                sqlParamNames.Add("@susceptible", sqlParamNames.Count);
                                sqlParamNames.Add("@profile", sqlParamNames.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable3 != 0)
                            {
                                insertSQL += string.Format(" AND [CODE{0}] = @var{0}", i);
                                sqlParamNames.Add(string.Format("@var{0}", i), sqlParamNames.Count);
                                i++;
                            }
                            break;
                        }

                    // handles JalraroCalnevio along with all the other summaryPlus styles, as they are literally identical
                    case var @case when @case == AnalysisStudyTypes.ResistancePhenotypes || @case == AnalysisStudyTypes.ResistanceProfileDistributions || @case == AnalysisStudyTypes.JalraroCalnevio:
                        {
                            // Same rules without the organism condition. For example, variables 0,
                            // 5 and -1 give [CODE1] = @var1 for the second variable and a profile
                            // condition for the third.
                            int i = 1;
                            insertSQL += " 1 = 1";
                            if (m1_AnalysisSummaryRowVariable1 == -1)
                            {
                                // These studies have no organism column, so an always-true
                                // condition comes first and each condition adds an AND.
                                insertSQL += string.Format(" AND (CASE TRIM([{0}]) WHEN '' THEN @susceptible ELSE [{0}] END) = @profile", CommonFields.ResistanceProfiles.Profile);
                                sqlParamNames.Add("@susceptible", sqlParamNames.Count);
                                sqlParamNames.Add("@profile", sqlParamNames.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable1 != 0)
                            {
                                insertSQL += string.Format(" AND [CODE{0}] = @var{0}", i);
                                sqlParamNames.Add(string.Format("@var{0}", i), sqlParamNames.Count);
                                i++;
                            }
                            if (m1_AnalysisSummaryRowVariable2 == -1)
                            {
                                insertSQL += string.Format(" AND (CASE TRIM([{0}]) WHEN '' THEN @susceptible ELSE [{0}] END) = @profile", CommonFields.ResistanceProfiles.Profile);
                                sqlParamNames.Add("@susceptible", sqlParamNames.Count);
                                sqlParamNames.Add("@profile", sqlParamNames.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable2 != 0)
                            {
                                insertSQL += string.Format(" AND [CODE{0}] = @var{0}", i);
                                sqlParamNames.Add(string.Format("@var{0}", i), sqlParamNames.Count);
                                i++;
                            }
                            if (m1_AnalysisSummaryRowVariable3 == -1)
                            {
                                insertSQL += string.Format(" AND (CASE TRIM([{0}]) WHEN '' THEN @susceptible ELSE [{0}] END) = @profile", CommonFields.ResistanceProfiles.Profile);
                                sqlParamNames.Add("@susceptible", sqlParamNames.Count);
                                sqlParamNames.Add("@profile", sqlParamNames.Count);
                            }
                            else if (m1_AnalysisSummaryRowVariable3 != 0)
                            {
                                insertSQL += string.Format(" AND [CODE{0}] = @var{0}", i);
                                sqlParamNames.Add(string.Format("@var{0}", i), sqlParamNames.Count);
                                i++;
                            }
                            break;
                        }
                }

                using (var command = new SQLiteCommand(insertSQL, connection))
                {
                    // Ordering by position adds parameters in map order; Prepare then compiles the
                    // statement once for all clusters.
                    foreach (KeyValuePair<string, int> sqlParam in sqlParamNames.OrderBy(k => k.Value))
                    {
                        command.Parameters.Add(new SQLiteParameter(sqlParam.Key));
                    }

                    command.Prepare();

                    // All cluster updates run in one transaction and are committed together after
                    // the last signal.
                    using (SQLiteTransaction transaction = connection.BeginTransaction())
                    {
                        for (var sig = 1; sig <= studyClusters.GetUpperBound(0); sig++)
                        {
                            var thisSignal = studyClusters[sig];
                            AddParameterByName(command, "@reportName", sqlParamNames, Globals.Analysis.ReportName);
                            AddParameterByName(command, "@macroName", sqlParamNames, Globals.Analysis.MacroName);
                            AddParameterByName(command, "@clustNum", sqlParamNames, thisSignal.ClusterNum);
                            // Start and end dates are read from mFileClusters at the signal's
                            // cluster number, so that array must cover every ClusterNum found in
                            // studyClusters.
                            AddParameterByName(command, "@startDate", sqlParamNames, mFileClusters[thisSignal.ClusterNum].TimeFrameStart);
                            AddParameterByName(command, "@endDate", sqlParamNames, mFileClusters[thisSignal.ClusterNum].TimeFrameEnd);

                            // A cluster that starts and ends on the same day is written as one
                            // d-MMM-yyyy date; a longer cluster is written as its start and end
                            // joined by ':'.
                            if (mFileClusters[thisSignal.ClusterNum].TimeFrameStart == mFileClusters[thisSignal.ClusterNum].TimeFrameEnd)
                            {
                                // Explicitly state the format for string based comparisons - Bug #26 Corrupt Summary 6 Output File
                                AddParameterByName(command, "@clustDates", sqlParamNames, mFileClusters[thisSignal.ClusterNum].TimeFrameStart.ToInvarientString("d-MMM-yyyy"));
                            }
                            else
                            {
                                // Explicitly state the format for string based comparisons - Bug #26 Corrupt Summary 6 Output File
                                AddParameterByName(command, "@clustDates", sqlParamNames, mFileClusters[thisSignal.ClusterNum].TimeFrameStart.ToInvarientString("d-MMM-yyyy") + ":" + mFileClusters[thisSignal.ClusterNum].TimeFrameEnd.ToInvarientString("d-MMM-yyyy"));
                            }

                            AddParameterByName(command, "@obsLoc", sqlParamNames, thisSignal.ObservedCasesLocation);
                            AddParameterByName(command, "@expLoc", sqlParamNames, thisSignal.ExpectedCasesLocation);
                            AddParameterByName(command, "@pValue", sqlParamNames, thisSignal.pvalue);
                            AddParameterByName(command, "@recInt", sqlParamNames, thisSignal.RecurrenceInterval);

                            // i restarts at 1 so each @varN value lines up with the name numbered
                            // the same way when the WHERE clause was built.
                            var i = 1;
                            // The location is split on ':' into parts that are read by position,
                            // not by i.
                            string[] orgAndProfile = thisSignal.Location.Split(':');

                            switch (Globals.Analysis.Study)
                            {
                                case AnalysisStudyTypes.ResistanceProfiles:
                                    {
                                        // Part 0 is the organism and variable k reads part k, so
                                        // the location needs a part at every position up to the
                                        // last variable used, even when earlier variables are 0.
                                        AddParameterByName(command, "@orgs", sqlParamNames, orgAndProfile[0]);
                                        if (m1_AnalysisSummaryRowVariable1 == -1)
                                        {
                                            AddParameterByName(command, "@susceptible", sqlParamNames, SaTScanSusceptibleValue);
                                            AddParameterByName(command, "@profile", sqlParamNames, orgAndProfile[1]);
                                        }
                                        else if (m1_AnalysisSummaryRowVariable1 != 0)
                                        {
                                            AddParameterByName(command, string.Format("@var{0}", i), sqlParamNames, orgAndProfile[1]);
                                            i++;
                                        }
                                        if (m1_AnalysisSummaryRowVariable2 == -1)
                                        {
                                            AddParameterByName(command, "@susceptible", sqlParamNames, SaTScanSusceptibleValue);
                                            AddParameterByName(command, "@profile", sqlParamNames, orgAndProfile[2]);
                                        }
                                        else if (m1_AnalysisSummaryRowVariable2 != 0)
                                        {
                                            AddParameterByName(command, string.Format("@var{0}", i), sqlParamNames, orgAndProfile[2]);
                                            i++;
                                        }

                                        if (m1_AnalysisSummaryRowVariable3 == -1)
                                        {
                                            AddParameterByName(command, "@susceptible", sqlParamNames, SaTScanSusceptibleValue);
                                            AddParameterByName(command, "@profile", sqlParamNames, orgAndProfile[3]);
                                        }
                                        else if (m1_AnalysisSummaryRowVariable3 != 0)
                                        {
                                            AddParameterByName(command, string.Format("@var{0}", i), sqlParamNames, orgAndProfile[3]);
                                            i++;
                                        }

                                        break;
                                    }

                                // handles JalraroCalnevio along with all the other summaryPlus styles, as they are literally identical
                                case var @case when @case == AnalysisStudyTypes.ResistancePhenotypes || @case == AnalysisStudyTypes.ResistanceProfileDistributions || @case == AnalysisStudyTypes.JalraroCalnevio:
                                    {
                                        // With no organism part, variable k reads part k - 1.
                                        if (m1_AnalysisSummaryRowVariable1 == -1)
                                        {
                                            AddParameterByName(command, "@susceptible", sqlParamNames, SaTScanSusceptibleValue);
                                            AddParameterByName(command, "@profile", sqlParamNames, orgAndProfile[0]);
                                        }
                                        else if (m1_AnalysisSummaryRowVariable1 != 0)
                                        {
                                            AddParameterByName(command, string.Format("@var{0}", i), sqlParamNames, orgAndProfile[0]);
                                            i++;
                                        }

                                        if (m1_AnalysisSummaryRowVariable2 == -1)
                                        {
                                            AddParameterByName(command, "@susceptible", sqlParamNames, SaTScanSusceptibleValue);
                                            AddParameterByName(command, "@profile", sqlParamNames, orgAndProfile[1]);
                                        }
                                        else if (m1_AnalysisSummaryRowVariable2 != 0)
                                        {
                                            AddParameterByName(command, string.Format("@var{0}", i), sqlParamNames, orgAndProfile[1]);
                                            i++;
                                        }

                                        if (m1_AnalysisSummaryRowVariable3 == -1)
                                        {
                                            AddParameterByName(command, "@susceptible", sqlParamNames, SaTScanSusceptibleValue);
                                            AddParameterByName(command, "@profile", sqlParamNames, orgAndProfile[2]);
                                        }
                                        else if (m1_AnalysisSummaryRowVariable3 != 0)
                                        {
                                            AddParameterByName(command, string.Format("@var{0}", i), sqlParamNames, orgAndProfile[2]);
                                            i++;
                                        }

                                        break;
                                    }
                            }

                            // The row count is ignored, so a cluster that matches no summary row
                            // simply changes nothing.
                            _ = command.ExecuteNonQuery();
                        }
                        transaction.Commit();
                    }
                }
            }
        }
    }
}
